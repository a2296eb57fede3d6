Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' Test set-up against the SQL Server stand-in: its data folder comes from STANDIN_DATA, and the
''' server from the first line of Elririo.txt beside the runner, as the program reads it.
''' </summary>
Module Harness
    Public ReadOnly DataFolder As String = Environment.GetEnvironmentVariable("STANDIN_DATA")
    Private UserDatabasesMade As Boolean

    ''' <summary>
    ''' Makes the user databases Sales and Stock once, points the program's Connection at the server
    ''' and sets master's BackupTime and DBList.
    ''' </summary>
    Public Sub Setup(times As String(), ParamArray databases As String())
        If Not UserDatabasesMade Then
            Sqlite(Path.Combine(DataFolder, "Sales.db"), "create table Orders (Id integer, Item text); insert into Orders values (1, 'pen'), (2, 'ink');")
            Sqlite(Path.Combine(DataFolder, "Stock.db"), "create table Items (Name text); insert into Items values ('bolt');")
            UserDatabasesMade = True
        End If
        Dim server As String = File.ReadAllLines(Path.Combine(Application.StartupPath, "Elririo.txt"))(0)
        Connection.ConectingString = "Data Source=" & server & ";Initial Catalog=Master;User ID=SA;Password=YOUR_SQL_PASSWORD"
        Run("Delete from BackupTime")
        Run("Insert into BackupTime (FirstTime, SecondTime, ThirdTime) Values (@a, @b, @c)", times)
        Run("Delete from DBList")
        For Each name In databases
            Run("Insert into DBList (DBName) Values (@a)", name)
        Next
    End Sub

    ''' <summary>Runs a statement on master with its values as parameters @a, @b, ...</summary>
    Public Sub Run(sql As String, ParamArray values As Object())
        Using conn As New SqlConnection(Connection.ConectingString), command As New SqlCommand(sql, conn)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@" & ChrW(AscW("a"c) + i), values(i))
            Next
            conn.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Query(sql As String) As DataTable
        Connection.openConnection()
        Dim table As DataTable = Connection.Return_DataSet(sql).Tables(0)
        Connection.CloseConnection()
        Return table
    End Function

    ''' <summary>Runs SQL on a SQLite file with Debian's sqlite3 and returns what it prints.</summary>
    Public Function Sqlite(file As String, sql As String) As String
        Dim info As New ProcessStartInfo("sqlite3", """" & file & """ """ & sql & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>Lets the message loop run until the condition holds, ten seconds at most.</summary>
    Public Sub Pump(condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(10)
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(condition(), "condition not met in time")
    End Sub

    ''' <summary>Runs the action from the message loop, e.g. inside a modal dialog, once the form it looks for is open.</summary>
    Public Sub WhenShown(action As Action)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Try
                                       action()
                                       timer.Stop()
                                   Catch ex As InvalidOperationException
                                       ' Not open yet: try again on the next tick.
                                   End Try
                               End Sub
        timer.Start()
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().First()
    End Function

    ''' <summary>Closes the open message box and returns its text and caption.</summary>
    Public Function CloseMessageBox() As String
        Dim box As Form = Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "MessageBoxForm")
        Dim texts = box.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box)))
        box.Close()
        Return String.Join("|", texts)
    End Function

    ''' <summary>Calls a non-public method, such as a control's OnKeyDown, as a user's input would.</summary>
    Public Sub Raise(target As Object, method As String, ParamArray args As Object())
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(target, args)
    End Sub

    Public Sub Click(link As LinkLabel)
        Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
    End Sub

    ''' <summary>Waits, when a minute is about to turn, so that a slot set to this minute still matches.</summary>
    Public Function ThisMinute() As String
        If Now.Second >= 50 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
        Return Now.ToString("HH:mm")
    End Function
End Module
