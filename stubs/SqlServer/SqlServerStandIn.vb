' STAND-IN for SQL Server, which cannot be had here: a console program that listens on
' 127.0.0.1 and speaks the part of TDS 7.4 that the managed SqlClient uses for plain SQL batches
' (pre-login without encryption, login7 and its loginack, SQL batches answered with column
' metadata, rows and a done token, or an error token). It hands each batch to a SQLite database
' file, after turning the T-SQL these callers use into SQLite's.
' Usage: mono SqlServerStandIn.exe <port> <database file>
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Module SqlServerStandIn
    Private sDatabaseFile As String

    Sub Main(ByVal args() As String)
        sDatabaseFile = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & args(0) & ", database " & sDatabaseFile)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using db As New SqliteConnection("Data Source=" & sDatabaseFile)
            db.Open()
            Dim stream As NetworkStream = client.GetStream()
            Dim type As Byte
            Dim message() As Byte = ReadMessage(stream, type)
            Do While message IsNot Nothing
                ' Only pre-login, login, SQL batch and attention messages get an answer. Any other
                ' type is read and left unanswered, so the client waits. This includes the RPC
                ' request that SqlClient sends for a command with parameters, which SQL Server
                ' answers.
                Select Case type
                    Case &H12 ' pre-login
                        Send(stream, PreLoginAnswer())
                    Case &H10 ' login7
                        ' Every login succeeds and the login message is never read, so the user,
                        ' password and requested database are ignored; SQL Server checks them and
                        ' refuses a bad login.
                        Send(stream, LoginAnswer())
                    Case &H1 ' SQL batch: ALL_HEADERS, then the text in UTF-16
                        Dim skip As Integer = BitConverter.ToInt32(message, 0)
                        Send(stream, RunBatch(db, Encoding.Unicode.GetString(message, skip, message.Length - skip)))
                    Case &H6 ' attention
                        Send(stream, Done(&H20, 0))
                End Select
                message = ReadMessage(stream, type)
            Loop
        End Using
        client.Close()
    End Sub

    ''' <summary>Reads the packets of one message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByVal stream As Stream, ByRef type As Byte) As Byte()
        Dim body As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadAll(stream, header) Then Return Nothing
            type = header(0)
            Dim data((header(2) * 256 + header(3)) - 9) As Byte
            If Not ReadAll(stream, data) Then Return Nothing
            body.Write(data, 0, data.Length)
        Loop Until (header(1) And 1) = 1
        Return body.ToArray()
    End Function

    Private Function ReadAll(ByVal stream As Stream, ByVal buffer() As Byte) As Boolean
        Dim got As Integer = 0
        Do While got < buffer.Length
            Dim n As Integer = stream.Read(buffer, got, buffer.Length - got)
            If n = 0 Then Return False
            got += n
        Loop
        Return True
    End Function

    ''' <summary>Sends a tabular result in packets of at most 4096 bytes.</summary>
    Private Sub Send(ByVal stream As Stream, ByVal payload() As Byte)
        Dim offset As Integer = 0
        Dim id As Byte = 1
        Do
            Dim size As Integer = Math.Min(4088, payload.Length - offset)
            Dim last As Boolean = offset + size = payload.Length
            stream.Write({&H4, If(last, 1, 0), CByte((size + 8) >> 8), CByte((size + 8) And 255), 0, 0, id, 0}, 0, 8)
            stream.Write(payload, offset, size)
            offset += size
            id = CByte((id + 1) And 255)
        Loop Until offset = payload.Length
        stream.Flush()
    End Sub

    Private Function PreLoginAnswer() As Byte()
        ' Options: VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS; then their data.
        Dim lengths() As Integer = {6, 1, 1, 4, 1}
        Dim data() As Byte = {15, 0, 7, 208, 0, 0, 2, 0, 0, 0, 0, 0, 0}
        Dim o As New MemoryStream
        Dim offset As Integer = lengths.Length * 5 + 1
        For i As Integer = 0 To lengths.Length - 1
            o.Write({CByte(i), CByte(offset >> 8), CByte(offset And 255), 0, CByte(lengths(i))}, 0, 5)
            offset += lengths(i)
        Next
        o.WriteByte(&HFF)
        o.Write(data, 0, data.Length)
        Return o.ToArray()
    End Function

    Private Function LoginAnswer() As Byte()
        Dim o As New MemoryStream, w As New BinaryWriter(o)
        EnvChange(w, 1, "StandIn", "master")
        EnvChange(w, 4, "4096", "4096")
        Dim ack As New MemoryStream, a As New BinaryWriter(ack)
        a.Write(CByte(1))
        a.Write(New Byte() {&H74, 0, 0, 4})
        BVarChar(a, "SqlServerStandIn")
        a.Write(New Byte() {15, 0, 0, 0})
        w.Write(CByte(&HAD))
        w.Write(CUShort(ack.Length))
        w.Write(ack.ToArray())
        w.Write(Done(0, 0))
        Return o.ToArray()
    End Function

    Private Sub EnvChange(ByVal w As BinaryWriter, ByVal type As Byte, ByVal newValue As String, ByVal oldValue As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + 2 * (newValue.Length + oldValue.Length)))
        w.Write(type)
        BVarChar(w, newValue)
        BVarChar(w, oldValue)
    End Sub

    Private Sub BVarChar(ByVal w As BinaryWriter, ByVal s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Function Done(ByVal status As UShort, ByVal rowCount As Long) As Byte()
        Dim o As New MemoryStream, w As New BinaryWriter(o)
        w.Write(CByte(&HFD))
        w.Write(status)
        w.Write(CUShort(&HC1))
        w.Write(rowCount)
        Return o.ToArray()
    End Function

    ''' <summary>Turns the T-SQL these callers use into SQLite's.</summary>
    Private Function ToSqlite(ByVal sql As String) As String
        Const opts As RegexOptions = RegexOptions.IgnoreCase
        sql = Regex.Replace(sql, "\bTOP\s*\(\s*100\s*\)\s*PERCENT\b", "", opts)
        Dim top As Match = Regex.Match(sql, "\bTOP\s*(?:\(\s*(\d+)\s*\)|(\d+))", opts)
        If top.Success Then sql = sql.Remove(top.Index, top.Length).TrimEnd(" "c, ";"c) & " LIMIT " & top.Groups(1).Value & top.Groups(2).Value
        sql = Regex.Replace(sql, "\bdbo\.", "", opts)
        sql = Regex.Replace(sql, "\bisnull\s*\(", "ifnull(", opts)
        Return Regex.Replace(sql, "\bCONVERT\s*\(\s*DATETIME\s*,\s*('[^']*')\s*,\s*102\s*\)", "$1", opts)
    End Function

    Private Function RunBatch(ByVal db As SqliteConnection, ByVal sql As String) As Byte()
        Dim o As New MemoryStream, w As New BinaryWriter(o)
        Try
            Using cmd As New SqliteCommand(ToSqlite(sql), db), r As SqliteDataReader = cmd.ExecuteReader()
                If r.FieldCount = 0 Then
                    r.Close()
                    w.Write(Done(&H10, r.RecordsAffected))
                Else
                    Dim rows As New List(Of Object())
                    Do While r.Read()
                        Dim values(r.FieldCount - 1) As Object
                        r.GetValues(values)
                        rows.Add(values)
                    Loop
                    WriteResult(w, r, rows)
                    w.Write(Done(&H10, rows.Count))
                End If
            End Using
        Catch ex As Exception
            Dim e As New MemoryStream, x As New BinaryWriter(e)
            Dim text As String = ex.Message.Replace(vbCr, " ").Replace(vbLf, " ")
            ' Every failure is sent with this one number, state 1 and class 16, and with SQLite's
            ' own message text. SQL Server gives each error its own number and wording.
            x.Write(50000)
            x.Write(CByte(1))
            x.Write(CByte(16))
            x.Write(CUShort(text.Length))
            x.Write(Encoding.Unicode.GetBytes(text))
            BVarChar(x, "SqlServerStandIn")
            BVarChar(x, "")
            x.Write(1)
            w.Write(CByte(&HAA))
            w.Write(CUShort(e.Length))
            w.Write(e.ToArray())
            w.Write(Done(&H2, 0))
        End Try
        Return o.ToArray()
    End Function

    ''' <summary>
    ''' Column metadata and rows: whole numbers as bigint, other numbers as float, dates as
    ''' datetime, anything else as nvarchar, each column typed by the values it holds.
    ''' </summary>
    Private Sub WriteResult(ByVal w As BinaryWriter, ByVal r As SqliteDataReader, ByVal rows As List(Of Object()))
        Dim kinds(r.FieldCount - 1) As Char
        w.Write(CByte(&H81))
        w.Write(CUShort(r.FieldCount))
        For c As Integer = 0 To r.FieldCount - 1
            Dim values = rows.Select(Function(v) v(c)).Where(Function(v) Not IsDBNull(v)).ToList()
            ' Column types come from the values read, not from the schema. A column that is all
            ' NULL, or has no rows, is sent as nvarchar, where SQL Server reports each column's
            ' declared type.
            If values.Count > 0 AndAlso values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer) Then
                kinds(c) = "I"c
            ElseIf values.Count > 0 AndAlso values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal) Then
                kinds(c) = "F"c
            ElseIf values.Count > 0 AndAlso values.All(Function(v) TypeOf v Is Date) Then
                kinds(c) = "D"c
            Else
                kinds(c) = "S"c
            End If
            w.Write(0)
            w.Write(CUShort(1))
            Select Case kinds(c)
                Case "I"c : w.Write(New Byte() {&H26, 8})
                Case "F"c : w.Write(New Byte() {&H6D, 8})
                Case "D"c : w.Write(New Byte() {&H6F, 8})
                Case Else
                    w.Write(CByte(&HE7))
                    w.Write(CUShort(8000))
                    w.Write(New Byte() {&H9, &H4, &HD0, &H0, &H34})
            End Select
            BVarChar(w, r.GetName(c))
        Next
        For Each values() As Object In rows
            w.Write(CByte(&HD1))
            For c As Integer = 0 To values.Length - 1
                If IsDBNull(values(c)) Then
                    If kinds(c) = "S"c Then w.Write(CUShort(&HFFFF)) Else w.Write(CByte(0))
                    Continue For
                End If
                Select Case kinds(c)
                    Case "I"c
                        w.Write(CByte(8))
                        w.Write(CLng(values(c)))
                    Case "F"c
                        w.Write(CByte(8))
                        w.Write(CDbl(values(c)))
                    Case "D"c
                        Dim d As Date = values(c)
                        w.Write(CByte(8))
                        w.Write(CInt((d.Date - #1/1/1900#).TotalDays))
                        w.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                    Case Else
                        Dim b() As Byte = Encoding.Unicode.GetBytes(Convert.ToString(values(c), Globalization.CultureInfo.InvariantCulture))
                        w.Write(CUShort(b.Length))
                        w.Write(b)
                End Select
            Next
        Next
    End Sub
End Module
