' Edits the backup schedule and the list of database names stored in the BackupTime and DBList
' tables. On load it reads the first BackupTime row into three time pickers and fills a one-column
' grid from DBList. Database names are picked from a lookup dialog fed by sp_helpdb. The Update
' button rewrites both tables from what is on screen and closes the form. All database work goes
' through the Connection module's single shared connection.
Imports Microsoft.Win32
Public Class ChangeTime

    Private Sub ChangeTime_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This is the grid's only column, and later code reaches it by index 0; as it is
        ' read-only, names arrive through the lookup dialog rather than by typing.
        Connection.AddGridCol(grd, "DBName", "DB Name", 180, True, DataGridViewColumnSortMode.Automatic, True, False, DataGridViewContentAlignment.MiddleCenter)
        Connection.Grid_Standered_Setting(Me, grd, Connection.GridRowStyleColor.Reports)
        ' Columns must exist before GetDBList writes into column 0.
        GetBackupTime()
        GetDBList()
    End Sub
    ''' <summary>
    ''' Only the first BackupTime row is used; if the table is empty the pickers keep whatever
    ''' values they already had.
    ''' </summary>
    Private Sub GetBackupTime()
        Connection.openConnection()
        Dim ds As DataSet
        Dim sqlTxt As String
        sqlTxt = "Select * from BackupTime"
        ds = Connection.Return_DataSet(sqlTxt)
        If ds.Tables(0).Rows.Count > 0 Then
            dtpFirst.Value = ds.Tables(0).Rows(0).Item("FirstTime")
            DtpSecond.Value = ds.Tables(0).Rows(0).Item("SecondTime")
            DtpThird.Value = ds.Tables(0).Rows(0).Item("ThirdTime")
        End If
        Connection.CloseConnection()
    End Sub
    ''' <summary>
    ''' The grid is cleared first so reloading does not duplicate names; each Rows.Add gives the row
    ''' that index i then fills.
    ''' </summary>
    Private Sub GetDBList()
        Connection.openConnection()
        Dim ds As DataSet
        Dim sqlTxt As String
        sqlTxt = "Select * from DBList"
        ds = Connection.Return_DataSet(sqlTxt)
        grd.Rows.Clear()
        For i = 0 To ds.Tables(0).Rows.Count - 1
            grd.Rows.Add()
            grd.Item(0, i).Value = ds.Tables(0).Rows(i).Item("DBName")
        Next

        Connection.CloseConnection()
    End Sub
    ''' <summary>
    ''' Each statement runs through its own Execute call with no enclosing transaction, and Execute
    ''' reports errors in a message box instead of throwing, so later statements still run. Times
    ''' are stored as 24-hour text, e.g. a picker at 2:05 PM becomes '14:05:00'.
    ''' </summary>
    Private Sub cmdUpdate_Click(sender As Object, e As EventArgs) Handles cmdUpdate.Click
        Dim sql As String
        sql = "Delete from BackupTime"
        Execute(sql)
        sql = "Insert into BackupTime (FirstTime , SecondTime, ThirdTime) " & _
               " Values ('" & Format(dtpFirst.Value, "HH:mm:ss") & "' , '" & Format(DtpSecond.Value, "HH:mm:ss") & "' , '" & Format(DtpThird.Value, "HH:mm:ss") & "')"
        Execute(sql)

        sql = "Delete from DBList"
        Execute(sql)

        For i = 0 To grd.Rows.Count - 1
            ' With late binding a cell value of Nothing compares equal to "", so both untouched
            ' and blanked rows are skipped.
            If grd.Item(0, i).Value <> "" Then
                Dim vCommand As New SqlClient.SqlCommand("Insert into DBList (DBName) Values (@DBName)")
                vCommand.Parameters.AddWithValue("@DBName", grd.Item(0, i).Value)
                Execute(vCommand)
            End If

        Next
        Me.Close()
    End Sub

    Private Sub grd_KeyDown(sender As Object, e As KeyEventArgs) Handles grd.KeyDown
        Try

            Dim xList As frmListofValues
            ' Delete drops the current row only from the grid; DBList changes only when Update is
            ' pressed.
            If e.KeyCode = Keys.Delete Then
                grd.Rows.RemoveAt(grd.CurrentRow.Index)
            ElseIf e.Control And e.KeyCode = Keys.S Or e.Control And e.KeyCode = Keys.P Or e.Control And e.KeyCode = Keys.D Or e.Control And e.KeyCode = Keys.N Or e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.Escape Or e.KeyCode = Keys.ControlKey Or e.KeyCode = Keys.Tab Or e.KeyCode = Keys.ShiftKey Or e.KeyCode = Keys.Home Then

            ElseIf grd.CurrentCell.ColumnIndex = 0 Then
                ' Keys that fall into the empty branch above keep their normal behaviour. Any
                ' other key in column 0 opens the lookup with the key's name as the starting
                ' search text, e.g. pressing A seeds "A".
                xList = frmListofValues
                xList.AddListOfValuesForm("sp_helpdb", "dbID", "Name", "", "Name", True, False, True)
                xList.txtSearch.Clear()
                xList.txtSearch.Text = e.KeyCode.ToString
                xList.ShowDialog()
                xList.Close()
                ' The chosen name is read from the module-level ListOfValueItem after the dialog
                ' closes.
                grd.Item(0, grd.CurrentRow.Index).Value = Connection.ListOfValueItem
                xList = Nothing
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmdAddRow_Click(sender As Object, e As EventArgs) Handles cmdAddRow.Click
        grd.Rows.Add()
    End Sub
    Private Sub lblStartup_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblStartup.LinkClicked
        ' The value name is the product name, so repeated clicks overwrite one Run entry rather
        ' than adding more.
        Dim rkApp As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
        ' Add the value in the registry so that the application runs at startup
        rkApp.SetValue(Application.ProductName, Application.ExecutablePath)
        ' Close the key
        rkApp.Close()

    End Sub
End Class
