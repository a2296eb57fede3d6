Public Class AutoBackup

    Dim FirstTime As Date
    Dim SecondTime As Date
    Dim ThirdTime As Date
    ' When Timer1 last looked for a due slot; it starts a minute back, so a slot in the start
    ' minute still runs.
    Dim LastCheck As Date = Date.Now.AddMinutes(-1)
    Private Enum Cols
        sno
        DBName
        Progress
    End Enum

    Private Sub AutoBackup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            lblStartTime.Text = "App Start Time  : " & Format(Date.Now, "HH:mm:ss")
            If System.IO.File.Exists(Application.StartupPath & "\" & "Elririo.txt") Then
                Using TxtFile As New System.IO.StreamReader(Application.StartupPath & "\" & "Elririo.txt")
                    ' Only the first line is used. If the file is missing, SERVER_NAME keeps
                    ' whatever it already held.
                    SERVER_NAME = TxtFile.ReadLine()
                End Using
            End If
            SERVER_SQL_USER_NAME = "SA"
            SERVER_SQL_USER_PASS = "YOUR_SQL_PASSWORD"
            ' This connects to master, where BackupTime and DBList are read.
            ConectingString = "Data Source=" & SERVER_NAME & ";Initial Catalog=Master;User ID=" & SERVER_SQL_USER_NAME & ";Password=" & SERVER_SQL_USER_PASS
            AddGridCol(Grd, Cols.sno.ToString, "SNo", 50, True, DataGridViewColumnSortMode.NotSortable, True, False, DataGridViewContentAlignment.MiddleCenter, FontStyle.Regular, False, Nothing)
            AddGridCol(Grd, Cols.DBName.ToString, "DB Name", 250, True, DataGridViewColumnSortMode.Automatic, True, False, DataGridViewContentAlignment.BottomLeft, FontStyle.Regular, False, Nothing)
            AddGridCol(Grd, Cols.Progress.ToString, "Progress", 160, True, DataGridViewColumnSortMode.Automatic, True, False, DataGridViewContentAlignment.BottomLeft, FontStyle.Regular, False, Nothing)
            Call Grid_Standered_Setting(Me, Grd, Connection.GridRowStyleColor.Funky)
            GetBackupTime()
            Call ShowDataBase()
            ' The timers start only once the times and list are loaded; Timer1_Tick parses the
            ' labels.
            Timer1.Enabled = True
            Timer2.Enabled = True
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub GetBackupTime()
        Call openConnection()
        Dim sql As String = "Select * from BackupTime"
        Dim Ds As DataSet = Return_DataSet(sql)
        ' Only the first row is read. On an empty table the three times keep their previous
        ' values.
        If Ds.Tables(0).Rows.Count > 0 Then
            FirstTime = Format(Ds.Tables(0).Rows(0)("FirstTime"), "HH:mm")
            SecondTime = Format(Ds.Tables(0).Rows(0)("SecondTime"), "HH:mm")
            ThirdTime = Format(Ds.Tables(0).Rows(0)("ThirdTime"), "HH:mm")
        End If
        ' Timer1_Tick parses these label texts, so they must hold a parsable time.
        lblFirstTime.Text = FirstTime
        lblSecondTime.Text = SecondTime
        lblThirdTime.Text = ThirdTime
        Call CloseConnection()
    End Sub
    Private Sub ShowDataBase()
        openConnection()
        Dim sql As String = "Select * from DBList"
        Dim Ds As DataSet = Return_DataSet(sql)
        ' The grid is rebuilt on every reload, with serial numbers starting at 1.
        Grd.Rows.Clear()
        For i As Integer = 0 To Ds.Tables(0).Rows.Count - 1
            Grd.Rows.Add()
            Grd.Item(Cols.sno, i).Value = i + 1
            Grd.Item(Cols.DBName, i).Value = Ds.Tables(0).Rows(i)("DBName")

        Next
        Call CloseConnection()
    End Sub
    Private Sub StartBackup(vLasTime As String)
        Dim DTFrom As Date = Now
        Dim CmdString As String = ""
        Dim vBackupFolder As String = ""
        ' The stamp runs from day to hundredths of a second, so repeated runs write new files
        ' rather than reusing a name.
        Dim ByDate As String = DTFrom.ToString("dd-MM-yyyy-HH-mm-ss-ff")
        For i As Integer = 0 To Grd.Rows.Count - 1
            Dim vDBNAme As String = Grd.Item(Cols.DBName, i).Value
            ' Each database gets its own folder under BACKUP beside the executable, created on
            ' first use.
            vBackupFolder = Application.StartupPath & "\BACKUP\" & vDBNAme
            If (Not System.IO.Directory.Exists(vBackupFolder)) Then
                System.IO.Directory.CreateDirectory(vBackupFolder)
            End If
            If vBackupFolder <> "" Then
                Grd.Item(Cols.Progress, i).Value = "Starting Backup..."
                Application.DoEvents()
                ' Doubling ] keeps the name inside its brackets, so a]b becomes [a]]b]. Doubling '
                ' keeps the path inside the quoted literal.
                CmdString = "BACKUP DATABASE [" & Replace(vDBNAme, "]", "]]") & "] TO DISK = '" & Replace(vBackupFolder & "\" & vDBNAme & "-" & ByDate, "'", "''") & "'"
                Execute(CmdString)
                Grd.Item(Cols.Progress, i).Value = "Backup Complete at " & vLasTime
                Application.DoEvents()
            End If
        Next
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Timer1 ticks every 60 seconds; a slot runs on the first tick at or after its minute, so a
        ' late tick still runs it. Only one slot runs per tick, so if two slots share a minute, only
        ' the earlier branch fires.
        Dim vNow As Date = Date.Now
        If IsDue(lblFirstTime, vNow) Then
            StartBackup(Format(CDate(lblFirstTime.Text), "HH:mm"))
            lblFirstTime.BackColor = Color.Green
        ElseIf IsDue(lblSecondTime, vNow) Then
            StartBackup(Format(CDate(lblSecondTime.Text), "HH:mm"))
            lblSecondTime.BackColor = Color.Green
        ElseIf IsDue(lblThirdTime, vNow) Then
            StartBackup(Format(CDate(lblThirdTime.Text), "HH:mm"))
            lblThirdTime.BackColor = Color.Green
            ' The third slot ends the run: the timer stops and the form closes. Slots whose minute
            ' had passed at start time are not run.
            Timer1.Enabled = False
            Me.Close()
        Else
            LastCheck = vNow
        End If
    End Sub
    ''' <summary>
    ''' A slot is due when its minute today falls after the last check and not after vNow. The
    ''' check then goes on from that minute, so a second slot missed by the same delay runs on the
    ''' next tick, and a slot sharing the minute does not.
    ''' </summary>
    Private Function IsDue(vSlot As Label, vNow As Date) As Boolean
        Dim vAt As Date = vNow.Date.Add(CDate(vSlot.Text).TimeOfDay)
        If LastCheck < vAt And vAt <= vNow Then
            LastCheck = vAt
            Return True
        End If
        Return False
    End Function

    Private Sub lblChangeSetup_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblChangeSetup.LinkClicked
        Dim F As ChangeTime = My.Forms.ChangeTime
        F.ShowDialog()
        Call GetBackupTime()
        Call ShowDataBase()
        ' The timers are re-enabled after the dialog.
        Timer1.Enabled = True
        Timer2.Enabled = True
        F = Nothing
    End Sub
    Private Sub AutoBackup_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' Minimizing hides the form and leaves only the tray icon.
            If WindowState = FormWindowState.Minimized Then
                Me.Visible = False
                NotifyIcon1.Visible = True
                NotifyIcon1.ShowBalloonTip(1, "Elririo AutoBackup", "Running Minimized", ToolTipIcon.Info)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Try
            Me.Visible = True
            Me.WindowState = FormWindowState.Normal
            NotifyIcon1.Visible = False

        Catch ex As Exception
            MsgBox(ex.Message)


        End Try
    End Sub

    Private Sub OPENToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OPENToolStripMenuItem.Click
        Try
            Me.Visible = True
            Me.WindowState = FormWindowState.Normal
            NotifyIcon1.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub EXITToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EXITToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The times and database list reload every 30 minutes, so table changes apply without a
    ''' restart.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Try
            Call GetBackupTime()
            Call ShowDataBase()
        Catch ex As Exception

        End Try
    End Sub

End Class
