' Holds one shared SQL Server connection plus helpers to run statements and read DataSets through
' it, and to set up DataGridView columns and styling. IsConectionOpen records whether conn is
' open, and openConnection and CloseConnection check only that flag. Execute opens the connection
' if needed, runs one statement and always closes it afterwards. The string overload of
' Return_DataSet uses conn as well, so conn must have been created by openConnection first.
Imports System.Data.SqlClient

Module Connection
    ''' <summary>
    ''' Must stay in step with conn's real state, because openConnection and CloseConnection trust
    ''' this flag rather than conn.State.
    ''' </summary>
    Public IsConectionOpen As Boolean
    Public conn As SqlConnection
    Public SqlConn As SqlConnection
    Public Conn_Another_Server As SqlConnection
    Public cmd As SqlCommand
    Public Trans As SqlTransaction
    '================ General Public Variables ============================
    Public ConectingString As String
    Public SERVER_NAME As String
    Public SERVER_SQL_USER_NAME As String
    Public SERVER_SQL_USER_PASS As String
    ''' <summary>
    ''' ChangeTime reads this after the lookup dialog closes to fill the selected grid cell.
    ''' </summary>
    Public ListOfValueItem As String
    Public ListOfValueItemID As Integer
    '======================================================================
    Public Sub openConnection()


        ' A new SqlConnection is built on every open. ClearPool discards pooled connections for
        ' this connection string, so each open starts a fresh physical connection.
        If IsConectionOpen = False Then
            conn = New SqlClient.SqlConnection()
            conn.ConnectionString = ConectingString
            SqlClient.SqlConnection.ClearPool(conn)
            conn.Open()
            IsConectionOpen = True
        End If

    End Sub
    ''' <summary>
    ''' Does nothing when the flag says the connection is already closed.
    ''' </summary>
    Public Sub CloseConnection()
        If IsConectionOpen = True Then
            conn.Close()
            IsConectionOpen = False
        End If

    End Sub
    ''' <summary>
    ''' This always closes the shared connection, even one the caller opened earlier. On any error
    ''' it jumps to L0, closes the connection and shows the error in a message box titled with
    ''' Err.Number. The caller gets no exception and carries on.
    ''' </summary>
    Public Sub Execute(vString As String)
        On Error GoTo L0
        openConnection()
        Dim vCommand As New SqlClient.SqlCommand

        vCommand.CommandText = vString
        vCommand.CommandType = CommandType.Text
        vCommand.Connection = conn
        vCommand.ExecuteNonQuery()
        CloseConnection()
        Exit Sub

L0:

        CloseConnection()
        MsgBox(Err.Description, vbCritical, Err.Number)
    End Sub
    ''' <summary>
    ''' Forces the caller's command to text type and onto the shared conn, replacing any connection
    ''' it already had. Errors are handled as in the string overload.
    ''' </summary>
    Public Sub Execute(vCommand As SqlCommand)
        On Error GoTo L0
        openConnection()
        vCommand.CommandType = CommandType.Text
        vCommand.Connection = conn
        vCommand.ExecuteNonQuery()
        CloseConnection()
        Exit Sub

L0:

        CloseConnection()
        MsgBox(Err.Description, vbCritical, Err.Number)
    End Sub
    ''' <summary>
    ''' Fill opens a closed connection itself and closes it again. It still needs the conn object,
    ''' which exists only after openConnection has run once.
    ''' </summary>
    Public Function Return_DataSet(sql As String) As DataSet
        Dim ds As New DataSet
        Dim da As New SqlClient.SqlDataAdapter(sql, conn)
        da.Fill(ds)
        Return ds
    End Function
    ''' <summary>
    ''' Runs on whatever connection the command already carries, not on conn.
    ''' </summary>
    Public Function Return_DataSet(cmd As SqlCommand) As DataSet
        Dim ds As New DataSet
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        da.Fill(ds)
        Return ds
    End Function
    Public Enum GridRowStyleColor
        Panels = 1
        Master = 2
        Reports = 3
        Funky = 4
        Others = 5

    End Enum
    ''' <summary>
    ''' Builds a checkbox, image or text column. Only the text branch applies vVisible, vAlignment
    ''' and vColumnStyle. Underline also turns the text blue, Bold sets only the font, and other
    ''' styles leave the font unchanged.
    ''' </summary>
    Public Sub AddGridCol(vgrd As DataGridView, vColName As String, vColHadder As String, vcolWidth As Long, vReadOnly As Boolean, vSortMode As DataGridViewColumnSortMode,
                        vVisible As Boolean, vCheckBox As Boolean, Optional vAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.BottomLeft,
                        Optional vColumnStyle As FontStyle = Drawing.FontStyle.Regular, Optional isPictureColumn As Boolean = False, Optional vImage As Image = Nothing)

        If vCheckBox = True Then
            Dim NewCheckBoxColumn As New DataGridViewCheckBoxColumn()
            NewCheckBoxColumn.Width = vcolWidth
            NewCheckBoxColumn.ReadOnly = vReadOnly
            NewCheckBoxColumn.SortMode = vSortMode
            NewCheckBoxColumn.HeaderText = vColHadder
            NewCheckBoxColumn.Name = vColName
            vgrd.Columns.Add(NewCheckBoxColumn)

        Else
            If isPictureColumn Then
                Dim NewImageColumn As New DataGridViewImageColumn()
                NewImageColumn.Width = vcolWidth
                NewImageColumn.ReadOnly = vReadOnly
                NewImageColumn.SortMode = vSortMode
                NewImageColumn.HeaderText = vColHadder
                NewImageColumn.Name = vColName
                NewImageColumn.Image = vImage
                NewImageColumn.DefaultCellStyle.SelectionBackColor = Color.White
                vgrd.Columns.Add(NewImageColumn)
            Else
                ' This overload creates a text box column, and the lines below find it again by
                ' vColName.
                vgrd.Columns.Add(vColName, vColHadder)
                vgrd.Columns(vColName).Width = vcolWidth
                vgrd.Columns(vColName).ReadOnly = vReadOnly
                vgrd.Columns(vColName).SortMode = vSortMode
                vgrd.Columns(vColName).Visible = vVisible
                vgrd.Columns(vColName).DefaultCellStyle.Alignment = vAlignment
                If vColumnStyle = Drawing.FontStyle.Underline Then
                    vgrd.Columns(vColName).DefaultCellStyle.ForeColor = Color.Blue
                    vgrd.Columns(vColName).DefaultCellStyle.Font = New Font("Open Sans", 9, Drawing.FontStyle.Underline)
                ElseIf vColumnStyle = Drawing.FontStyle.Bold Then
                    vgrd.Columns(vColName).DefaultCellStyle.Font = New Font("Open Sans", 9, Drawing.FontStyle.Bold)
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' A Style value outside the five members leaves AlternatingColor as Color.Empty.
    ''' </summary>
    Public Sub Grid_Standered_Setting(vform As Form, vgrd As DataGridView, Style As GridRowStyleColor)
        Dim AlternatingColor As Color

        If Style = GridRowStyleColor.Master Then
            AlternatingColor = Color.LemonChiffon

        ElseIf Style = GridRowStyleColor.Panels Then
            AlternatingColor = Color.FromArgb(184, 231, 246)

        ElseIf Style = GridRowStyleColor.Reports Then
            AlternatingColor = Color.MistyRose

        ElseIf Style = GridRowStyleColor.Funky Then
            AlternatingColor = Color.FromArgb(156, 232, 207)

        ElseIf Style = GridRowStyleColor.Others Then
            AlternatingColor = Color.PowderBlue
        End If

        vgrd.Font = New Font("Open Sans", 8.5, FontStyle.Regular)
        vgrd.RowHeadersVisible = False
        vgrd.CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
        vgrd.DefaultCellStyle.BackColor = Color.Yellow
        vgrd.DefaultCellStyle.Font = New Font("Open Sans", 8.5, FontStyle.Regular)
        vgrd.AutoGenerateColumns = False
        vgrd.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
        ' Rows 0, 2, 4 and so on get the chosen colour and rows 1, 3, 5 get WhiteSmoke. Row styles
        ' take precedence over the yellow grid default, so yellow appears only on even rows when
        ' AlternatingColor is Color.Empty.
        vgrd.RowsDefaultCellStyle.BackColor = AlternatingColor
        vgrd.AlternatingRowsDefaultCellStyle.BackColor = Color.WhiteSmoke
        vgrd.RowTemplate.Height = 20
    End Sub
End Module
