<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangeTime
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChangeTime))
        Me.dtpFirst = New System.Windows.Forms.DateTimePicker()
        Me.DtpSecond = New System.Windows.Forms.DateTimePicker()
        Me.DtpThird = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.grd = New System.Windows.Forms.DataGridView()
        Me.cmdAddRow = New System.Windows.Forms.Button()
        Me.lblStartup = New System.Windows.Forms.LinkLabel()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpFirst
        '
        Me.dtpFirst.CustomFormat = "HH:mm"
        Me.dtpFirst.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpFirst.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFirst.Location = New System.Drawing.Point(102, 1)
        Me.dtpFirst.Name = "dtpFirst"
        Me.dtpFirst.ShowUpDown = True
        Me.dtpFirst.Size = New System.Drawing.Size(58, 24)
        Me.dtpFirst.TabIndex = 0
        '
        'DtpSecond
        '
        Me.DtpSecond.CustomFormat = "HH:mm"
        Me.DtpSecond.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtpSecond.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpSecond.Location = New System.Drawing.Point(102, 28)
        Me.DtpSecond.Name = "DtpSecond"
        Me.DtpSecond.ShowUpDown = True
        Me.DtpSecond.Size = New System.Drawing.Size(58, 24)
        Me.DtpSecond.TabIndex = 1
        '
        'DtpThird
        '
        Me.DtpThird.CustomFormat = "HH:mm"
        Me.DtpThird.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtpThird.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpThird.Location = New System.Drawing.Point(102, 53)
        Me.DtpThird.Name = "DtpThird"
        Me.DtpThird.ShowUpDown = True
        Me.DtpThird.Size = New System.Drawing.Size(58, 24)
        Me.DtpThird.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(1, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "1. First Time"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(1, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(93, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "2. Second Time"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(1, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "3. Third Time"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdate.Location = New System.Drawing.Point(102, 79)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(58, 23)
        Me.cmdUpdate.TabIndex = 6
        Me.cmdUpdate.Text = "Update"
        Me.cmdUpdate.UseVisualStyleBackColor = True
        '
        'grd
        '
        Me.grd.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.grd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grd.GridColor = System.Drawing.Color.LightCoral
        Me.grd.Location = New System.Drawing.Point(166, 1)
        Me.grd.Name = "grd"
        Me.grd.ReadOnly = True
        Me.grd.Size = New System.Drawing.Size(219, 206)
        Me.grd.TabIndex = 7
        '
        'cmdAddRow
        '
        Me.cmdAddRow.Font = New System.Drawing.Font("Open Sans", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddRow.Location = New System.Drawing.Point(102, 184)
        Me.cmdAddRow.Name = "cmdAddRow"
        Me.cmdAddRow.Size = New System.Drawing.Size(58, 23)
        Me.cmdAddRow.TabIndex = 8
        Me.cmdAddRow.Text = "Row +"
        Me.cmdAddRow.UseVisualStyleBackColor = True
        '
        'lblStartup
        '
        Me.lblStartup.AutoSize = True
        Me.lblStartup.Location = New System.Drawing.Point(12, 189)
        Me.lblStartup.Name = "lblStartup"
        Me.lblStartup.Size = New System.Drawing.Size(75, 13)
        Me.lblStartup.TabIndex = 9
        Me.lblStartup.TabStop = True
        Me.lblStartup.Text = "Add In Startup"
        '
        'ChangeTime
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(386, 208)
        Me.Controls.Add(Me.lblStartup)
        Me.Controls.Add(Me.cmdAddRow)
        Me.Controls.Add(Me.grd)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DtpThird)
        Me.Controls.Add(Me.DtpSecond)
        Me.Controls.Add(Me.dtpFirst)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ChangeTime"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ChangeTime"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtpFirst As System.Windows.Forms.DateTimePicker
    Friend WithEvents DtpSecond As System.Windows.Forms.DateTimePicker
    Friend WithEvents DtpThird As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents grd As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAddRow As System.Windows.Forms.Button
    Friend WithEvents lblStartup As System.Windows.Forms.LinkLabel
End Class
