' Stand-in for Microsoft SQL Server, which these machines cannot have. It speaks TDS 7.4 on loopback
' as SqlClient does (no TLS), keeps each database as a SQLite file <name>.db in its data folder and
' hands SQL to SQLite. BACKUP DATABASE and sp_helpdb, which SQLite lacks, are done here.
' Usage: SqlServer <data folder> [port, 1433 by default]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

Module Program
    Public DataFolder As String
    Public ReadOnly Gate As New Object

    Sub Main(args As String())
        DataFolder = Path.GetFullPath(If(args.Length > 0, args(0), "data"))
        Directory.CreateDirectory(DataFolder)
        Dim port As Integer = If(args.Length > 1, Integer.Parse(args(1)), 1433)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & port & ", databases in " & DataFolder)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Call New Session(client).Run()) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ''' <summary>The file of a database, its name matched case-insensitively; Nothing if absent.</summary>
    Public Function FindDatabase(name As String) As String
        For Each file In Directory.GetFiles(DataFolder, "*.db")
            If String.Equals(Path.GetFileNameWithoutExtension(file), name, StringComparison.OrdinalIgnoreCase) Then Return file
        Next
        Return Nothing
    End Function

    Public Function OpenDatabase(file As String) As SqliteConnection
        Dim db As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = file, .Pooling = False}.ToString())
        db.Open()
        Return db
    End Function
End Module

Public Class ServerError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

''' <summary>One client connection: PRELOGIN, LOGIN7, then SQL batches and RPC requests until it closes.</summary>
Public Class Session
    Private Shared ReadOnly BackupCommand As New Regex("^\s*BACKUP\s+DATABASE\s+\[((?:[^\]]|\]\])+)\]\s+TO\s+DISK\s*=\s*'((?:[^']|'')*)'\s*;?\s*$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly HelpDbCommand As New Regex("^\s*(EXEC(UTE)?\s+)?sp_helpdb\s*;?\s*$", RegexOptions.IgnoreCase)
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private Db As SqliteConnection
    Private Output As New MemoryStream
    Private W As New BinaryWriter(Output)

    Public Sub New(client As TcpClient)
        Me.Client = client
        Net = client.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim message As Byte() = ReadMessage(type)
                If message Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(message) Then Exit Do
                    Case &H1 : Batch(message)
                    Case &H3 : Rpc(message)
                End Select
                Flush()
            Loop
        Catch ex As IOException
        Finally
            If Db IsNot Nothing Then Db.Dispose()
            Client.Close()
        End Try
    End Sub

    ' Packets are read until the one marked end of message; their payloads form the message.
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadExactly(header) Then Return Nothing
            type = header(0)
            Dim payload((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadExactly(payload) Then Return Nothing
            message.Write(payload, 0, payload.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadExactly(buffer As Byte()) As Boolean
        Dim got As Integer = 0
        While got < buffer.Length
            Dim n As Integer = Net.Read(buffer, got, buffer.Length - got)
            If n = 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ' Sends what the tokens wrote as tabular result packets of at most 4096 bytes.
    Private Sub Flush()
        Dim data As Byte() = Output.ToArray()
        Dim offset As Integer = 0, packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(4088, data.Length - offset)
            Dim last As Boolean = offset + size = data.Length
            Dim header As Byte() = {&H4, If(last, CByte(1), CByte(0)), CByte((size + 8) >> 8), CByte((size + 8) And &HFF), 0, &H34, packetId, 0}
            Net.Write(header, 0, 8)
            Net.Write(data, offset, size)
            offset += size
            packetId = CByte((packetId + 1) Mod 256)
        Loop Until offset >= data.Length
        Output = New MemoryStream
        W = New BinaryWriter(Output)
    End Sub

    Private Sub PreLogin()
        ' Options VERSION, ENCRYPTION (not supported, so no TLS), INSTOPT, THREADID, MARS; then their data.
        Dim options As Byte()() = {New Byte() {16, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            W.Write(CByte(i)) : W.Write(CByte(offset >> 8)) : W.Write(CByte(offset And &HFF))
            W.Write(CByte(0)) : W.Write(CByte(options(i).Length))
            offset += options(i).Length
        Next
        W.Write(CByte(&HFF))
        For Each optionData In options
            W.Write(optionData)
        Next
    End Sub

    Private Function Login(message As Byte()) As Boolean
        ' Only the database name is read from LOGIN7, and the user name and password are never
        ' checked, so any login succeeds. SQL Server authenticates the login and refuses a wrong
        ' password.
        Dim name As String = Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), BitConverter.ToUInt16(message, 70) * 2)
        If name = "" Then name = "master"
        Dim file As String
        SyncLock Gate
            file = FindDatabase(name)
            If file Is Nothing AndAlso String.Equals(name, "master", StringComparison.OrdinalIgnoreCase) Then
                file = Path.Combine(DataFolder, "master.db")
                Using master = OpenDatabase(file), schema = master.CreateCommand()
                    schema.CommandText = IO.File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Schema.sql"))
                    schema.ExecuteNonQuery()
                End Using
            End If
        End SyncLock
        If file Is Nothing Then
            ErrorToken(4060, "Cannot open database """ & name & """ requested by the login. The login failed.")
            Done(&HFD, 2, 0, 0)
            Flush()
            Return False
        End If
        Db = OpenDatabase(file)
        EnvChange(1, VarChar(Path.GetFileNameWithoutExtension(file)), VarChar("master"))
        EnvChange(7, Prefixed(Collation), New Byte() {0})
        EnvChange(4, VarChar("4096"), VarChar("4096"))
        Dim ack As New MemoryStream
        ack.WriteByte(1)
        ack.Write({&H74, 0, 0, &H4}, 0, 4)
        Dim product As Byte() = VarChar("SQL Server stand-in")
        ack.Write(product, 0, product.Length)
        ack.Write({16, 0, 7, &HD0}, 0, 4)
        Token(&HAD, ack.ToArray())
        Done(&HFD, 0, 0, 0)
        Return True
    End Function

    Private Sub Batch(message As Byte())
        Dim headers As Integer = BitConverter.ToInt32(message, 0)
        Execute(Encoding.Unicode.GetString(message, headers, message.Length - headers), New Dictionary(Of String, Object), False)
    End Sub

    ' An RPC request: sp_executesql (by its id 10 or its name) with the statement, its parameter
    ' declarations and the parameters' values.
    Private Sub Rpc(message As Byte())
        Dim pos As Integer = BitConverter.ToInt32(message, 0)
        Dim nameLength As Integer = BitConverter.ToUInt16(message, pos)
        pos += 2
        If nameLength = &HFFFF Then pos += 2 Else pos += nameLength * 2
        pos += 2
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While pos < message.Length
            Dim paramName As String = Encoding.Unicode.GetString(message, pos + 1, message(pos) * 2)
            pos += 1 + message(pos) * 2 + 1
            values.Add(New KeyValuePair(Of String, Object)(paramName, ReadValue(message, pos)))
        End While
        Dim parameters As New Dictionary(Of String, Object)
        ' The procedure name is skipped, so every RPC runs as sp_executesql whatever it names, and
        ' the parameter declarations in the second value are ignored. SQL Server runs the
        ' procedure that is named.
        For i As Integer = 2 To values.Count - 1
            parameters(values(i).Key) = values(i).Value
        Next
        Execute(CStr(values(0).Value), parameters, True)
    End Sub

    ' Reads one parameter's TYPE_INFO and value: the Unicode string and integer types SqlClient sends.
    Private Shared Function ReadValue(message As Byte(), ByRef pos As Integer) As Object
        Dim type As Byte = message(pos)
        pos += 1
        Select Case type
            Case &HE7, &HEF
                pos += 2 + 5
                Dim length As Integer = BitConverter.ToUInt16(message, pos)
                pos += 2
                If length = &HFFFF Then Return Nothing
                pos += length
                Return Encoding.Unicode.GetString(message, pos - length, length)
            Case &H26
                Dim size As Integer = message(pos + 1)
                pos += 2 + size
                Select Case size
                    Case 0 : Return Nothing
                    Case 1 : Return CLng(message(pos - 1))
                    Case 2 : Return CLng(BitConverter.ToInt16(message, pos - 2))
                    Case 4 : Return CLng(BitConverter.ToInt32(message, pos - 4))
                    Case Else : Return BitConverter.ToInt64(message, pos - 8)
                End Select
            Case Else
                ' Any other parameter type throws IOException, which Run catches and then closes
                ' the connection without sending an error token. SQL Server accepts every
                ' parameter type.
                Throw New IOException("parameter type " & type & " is not supported")
        End Select
    End Function

    Private Sub Execute(sql As String, parameters As Dictionary(Of String, Object), rpc As Boolean)
        Dim status As Integer = 0
        Dim count As Long = -1
        ' Gate makes statements from all sessions run one at a time, where SQL Server runs
        ' different sessions' statements concurrently.
        SyncLock Gate
            Try
                Dim backup As Match = BackupCommand.Match(sql)
                If backup.Success Then
                    Dim name As String = backup.Groups(1).Value.Replace("]]", "]")
                    Dim file As String = FindDatabase(name)
                    If file Is Nothing Then Throw New ServerError(911, "Database '" & name & "' does not exist. Make sure that the name is entered correctly.")
                    ' The copy is a plain SQLite database file at the target path, with
                    ' backslashes turned into slashes. SQL Server writes its own backup media
                    ' format instead.
                    Dim target As String = backup.Groups(2).Value.Replace("''", "'").Replace("\"c, "/"c)
                    Using source = OpenDatabase(file), copy = OpenDatabase(target)
                        source.BackupDatabase(copy)
                    End Using
                ElseIf HelpDbCommand.IsMatch(sql) Then
                    ' Only name and dbid are returned, while SQL Server's sp_helpdb also gives
                    ' size, owner, creation date, status and compatibility level. Here master is 1
                    ' and the others count up from 2 in name order, but SQL Server gives 2 to 4 to
                    ' tempdb, model and msdb.
                    Dim names = Directory.GetFiles(DataFolder, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase).ToList()
                    Dim rows As New List(Of Object())
                    Dim nextId As Long = 2
                    For Each name In names
                        Dim isMaster As Boolean = String.Equals(name, "master", StringComparison.OrdinalIgnoreCase)
                        rows.Add(New Object() {name, If(isMaster, 1L, nextId)})
                        If Not isMaster Then nextId += 1
                    Next
                    Result({"name", "dbid"}, {"nvarchar", "int"}, rows)
                Else
                    Using command = Db.CreateCommand()
                        command.CommandText = sql
                        For Each p In parameters
                            command.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
                        Next
                        Using reader = command.ExecuteReader()
                            Do
                                If reader.FieldCount > 0 Then
                                    Dim names(reader.FieldCount - 1) As String, types(reader.FieldCount - 1) As String
                                    For i As Integer = 0 To reader.FieldCount - 1
                                        names(i) = reader.GetName(i)
                                        Try
                                            types(i) = reader.GetDataTypeName(i)
                                        Catch ex As InvalidOperationException
                                            types(i) = ""
                                        End Try
                                    Next
                                    Dim rows As New List(Of Object())
                                    While reader.Read()
                                        Dim row(reader.FieldCount - 1) As Object
                                        reader.GetValues(row)
                                        rows.Add(row)
                                    End While
                                    Result(names, types, rows)
                                End If
                            Loop While reader.NextResult()
                            If reader.RecordsAffected >= 0 Then count = reader.RecordsAffected
                        End Using
                    End Using
                End If
            Catch ex As Exception
                ' Errors from SQLite go out as number 50000 with SQLite's own message, not with
                ' SQL Server's error numbers and wording.
                ErrorToken(If(TypeOf ex Is ServerError, DirectCast(ex, ServerError).Number, 50000), ex.Message)
                status = 2
            End Try
        End SyncLock
        If count >= 0 Then status = status Or &H10
        If rpc Then
            W.Write(CByte(&H79)) : W.Write(0)
            Done(&HFE, status, 0, Math.Max(count, 0))
        Else
            Done(&HFD, status, 0, Math.Max(count, 0))
        End If
    End Sub

    ' COLMETADATA and ROW tokens for one result set. A column declared date or time goes out as
    ' datetime, integers as int, everything else as nvarchar.
    Private Sub Result(names As String(), declared As String(), rows As List(Of Object()))
        Dim kinds(names.Length - 1) As Char
        For i As Integer = 0 To names.Length - 1
            Dim t As String = declared(i).ToUpperInvariant()
            Dim column As Integer = i
            ' Every column goes out as datetime, int or nvarchar, whatever its declared type, so
            ' decimal, bit and other values arrive as text. SQL Server sends each column's own
            ' type.
            If t.Contains("DATE") OrElse t.Contains("TIME") Then
                kinds(i) = "D"c
            ElseIf t.Contains("INT") OrElse (t = "" AndAlso rows.Count > 0 AndAlso rows.All(Function(r) TypeOf r(column) Is Long OrElse r(column) Is DBNull.Value)) Then
                kinds(i) = "I"c
            Else
                kinds(i) = "S"c
            End If
        Next
        W.Write(CByte(&H81)) : W.Write(CUShort(names.Length))
        For i As Integer = 0 To names.Length - 1
            W.Write(0) : W.Write(CUShort(1))
            Select Case kinds(i)
                Case "D"c : W.Write(CByte(&H6F)) : W.Write(CByte(8))
                Case "I"c : W.Write(CByte(&H26)) : W.Write(CByte(4))
                Case Else : W.Write(CByte(&HE7)) : W.Write(CUShort(8000)) : W.Write(Collation)
            End Select
            W.Write(VarChar(names(i)))
        Next
        For Each row In rows
            W.Write(CByte(&HD1))
            For i As Integer = 0 To names.Length - 1
                Dim value As Object = row(i)
                If value Is Nothing OrElse value Is DBNull.Value Then
                    If kinds(i) = "S"c Then W.Write(UShort.MaxValue) Else W.Write(CByte(0))
                    Continue For
                End If
                Select Case kinds(i)
                    Case "D"c
                        Dim d As Date = ToDate(value)
                        W.Write(CByte(8))
                        W.Write(CInt((d.Date - New Date(1900, 1, 1)).TotalDays))
                        W.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                    Case "I"c
                        W.Write(CByte(4)) : W.Write(Convert.ToInt32(value))
                    Case Else
                        Dim text As Byte() = Encoding.Unicode.GetBytes(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                        W.Write(CUShort(text.Length)) : W.Write(text)
                End Select
            Next
        Next
        Done(&HFD, &H11, &HC1, rows.Count)
    End Sub

    ' A time alone, such as '14:05:00', is stored by SQL Server as that time on 1900-01-01.
    Private Shared Function ToDate(value As Object) As Date
        Dim text As String = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        Dim time As TimeSpan
        If TimeSpan.TryParseExact(text, {"h\:mm\:ss\.FFFFFFF", "h\:mm\:ss", "h\:mm"}, Globalization.CultureInfo.InvariantCulture, time) Then
            Return New Date(1900, 1, 1).Add(time)
        End If
        Return Date.Parse(text, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub ErrorToken(number As Integer, text As String)
        Dim body As New MemoryStream, b As New BinaryWriter(body)
        b.Write(number) : b.Write(CByte(1)) : b.Write(CByte(16))
        b.Write(CUShort(text.Length)) : b.Write(Encoding.Unicode.GetBytes(text))
        b.Write(VarChar("")) : b.Write(VarChar("")) : b.Write(1)
        Token(&HAA, body.ToArray())
    End Sub

    Private Sub EnvChange(type As Byte, newValue As Byte(), oldValue As Byte())
        Token(&HE3, New Byte() {type}.Concat(newValue).Concat(oldValue).ToArray())
    End Sub

    Private Sub Token(type As Byte, body As Byte())
        W.Write(type) : W.Write(CUShort(body.Length)) : W.Write(body)
    End Sub

    Private Sub Done(token As Byte, status As Integer, command As Integer, count As Long)
        W.Write(token) : W.Write(CUShort(status)) : W.Write(CUShort(command)) : W.Write(count)
    End Sub

    Private Shared Function VarChar(text As String) As Byte()
        Return Prefixed(Encoding.Unicode.GetBytes(text), text.Length)
    End Function

    Private Shared Function Prefixed(data As Byte(), Optional length As Integer = -1) As Byte()
        Return New Byte() {CByte(If(length < 0, data.Length, length))}.Concat(data).ToArray()
    End Function
End Class
