' Stand-in for Microsoft SQL Server, which can't be had here. It listens on 127.0.0.1 on the port
' given first on its command line and serves the SQLite database file given second through
' Mono.Data.Sqlite. It speaks just the TDS that System.Data.SqlClient under Mono sends to log in
' and to run a parameterised statement through sp_executesql; the SQL goes to SQLite as it is.
Module Server
    Dim dbfile As String
    ' SQL_Latin1_General_CP1_CI_AS
    ReadOnly collation() As Byte = {9, 4, &HD0, 0, &H34}

    Sub Main(ByVal args() As String)
        dbfile = args(1)
        ' The listener accepts only local connections, unlike SQL Server, which can also listen on
        ' other interfaces, and only the TDS messages handled in Serve are understood.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Listening on 127.0.0.1," & args(0))
        Do
            ' Pooled connections stay open, so each one is served on its own thread.
            Dim worker As New Threading.Thread(AddressOf Serve)
            worker.Start(listener.AcceptTcpClient().GetStream())
        Loop
    End Sub

    Sub Serve(ByVal stream As Object)
        Dim reader As New IO.BinaryReader(stream)
        Dim packetSize As Integer = 4096
        Try
            Do
                Dim type As Integer
                Dim message() As Byte = ReadMessage(reader, type)
                If message Is Nothing Then Exit Do
                Dim reply As New IO.MemoryStream
                Dim w As New IO.BinaryWriter(reply)
                ' Any message type other than these three, such as a plain SQL batch, gets an
                ' empty reply here, unlike SQL Server, which runs the batch.
                Select Case type
                    Case &H12
                        ' PRELOGIN: version 11, encryption not supported
                        w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 11, 0, 0, 0, 0, 0, 2})
                    Case &H10
                        ' LOGIN7: any login is taken
                        packetSize = BitConverter.ToInt32(message, 8)
                        Dim name As String = "SqlServer stand-in"
                        w.Write(CByte(&HAD))
                        w.Write(CUShort(10 + 2 * name.Length))
                        w.Write(New Byte() {1, &H74, 0, 0, 4})
                        WriteText(w, name, False)
                        w.Write(New Byte() {11, 0, 0, 0})
                        ' The database named at login is echoed back without being checked, unlike
                        ' SQL Server, which rejects a login to a database that does not exist.
                        EnvChange(w, 1, Text.Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, 68), 2 * BitConverter.ToUInt16(message, 70)))
                        EnvChange(w, 4, packetSize.ToString())
                        w.Write(New Byte() {&HE3, 8, 0, 7, 5})
                        w.Write(collation)
                        w.Write(CByte(0))
                        WriteDone(w, 0, 0)
                    Case 3
                        Execute(message, w)
                End Select
                Send(stream, packetSize, reply.ToArray())
            Loop
        Catch ex As IO.IOException
        End Try
    End Sub

    Function ReadMessage(ByVal reader As IO.BinaryReader, ByRef type As Integer) As Byte()
        Dim message As New IO.MemoryStream
        Dim header() As Byte
        Do
            header = reader.ReadBytes(8)
            If header.Length < 8 Then Return Nothing
            type = header(0)
            Dim body() As Byte = reader.ReadBytes(header(2) * 256 + header(3) - 8)
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Sub Send(ByVal stream As IO.Stream, ByVal packetSize As Integer, ByVal payload() As Byte)
        Dim offset As Integer = 0
        Do
            Dim n As Integer = Math.Min(packetSize - 8, payload.Length - offset)
            Dim last As Integer = If(offset + n = payload.Length, 1, 0)
            stream.Write(New Byte() {4, last, (n + 8) >> 8, (n + 8) And 255, 0, 0, 1, 0}, 0, 8)
            stream.Write(payload, offset, n)
            offset += n
        Loop While offset < payload.Length
    End Sub

    ' RPC sp_executesql: the statement, the parameter list, then the parameters, all NVARCHAR.
    Sub Execute(ByVal rpc() As Byte, ByVal w As IO.BinaryWriter)
        Dim r As New IO.BinaryReader(New IO.MemoryStream(rpc))
        ' Skip ALL_HEADERS, the procedure id and the option flags.
        r.BaseStream.Position = r.ReadInt32() + 6
        Dim names As New List(Of String)
        Dim values As New List(Of String)
        While r.BaseStream.Position < rpc.Length
            names.Add(Text.Encoding.Unicode.GetString(r.ReadBytes(2 * r.ReadByte())))
            ' status, type, maximum length and collation
            r.ReadBytes(9)
            values.Add(Text.Encoding.Unicode.GetString(r.ReadBytes(r.ReadUInt16())))
        End While
        Dim rows As New List(Of Object())
        Dim columns() As String
        Try
            Using connection As New SqliteConnection("Data Source=" & dbfile)
                connection.Open()
                Dim command As New SqliteCommand(values(0), connection)
                For i = 2 To values.Count - 1
                    command.Parameters.AddWithValue(names(i), values(i))
                Next
                Dim reader As SqliteDataReader = command.ExecuteReader()
                ReDim columns(reader.FieldCount - 1)
                For i = 0 To columns.Length - 1
                    columns(i) = reader.GetName(i)
                Next
                While reader.Read()
                    Dim row(columns.Length - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                End While
            End Using
        Catch ex As SqliteException
            ' ERROR, class 16, with SQLite's message
            w.Write(CByte(&HAA))
            w.Write(CUShort(14 + 2 * ex.Message.Length))
            ' Every failure is reported as error number 50000, unlike SQL Server, which gives each
            ' kind of error its own number.
            w.Write(50000)
            w.Write(New Byte() {1, 16})
            WriteText(w, ex.Message, True)
            w.Write(New Byte() {0, 0})
            w.Write(1)
            WriteDone(w, 2, 0)
            Exit Sub
        End Try

        ' COLMETADATA: each column is typed from its first value that is not NULL.
        Dim types(columns.Length - 1) As Byte
        w.Write(CByte(&H81))
        w.Write(CUShort(columns.Length))
        For i = 0 To columns.Length - 1
            types(i) = &HE7
            For Each row In rows
                If Not IsDBNull(row(i)) Then
                    If TypeOf row(i) Is Long OrElse TypeOf row(i) Is Integer Then
                        types(i) = &H26
                    ElseIf TypeOf row(i) Is DateTime Then
                        types(i) = &H6F
                    ElseIf TypeOf row(i) Is Byte() Then
                        types(i) = &HA5
                    End If
                    Exit For
                End If
            Next
            w.Write(0)
            w.Write(CUShort(1))
            w.Write(types(i))
            Select Case types(i)
                Case &H26, &H6F
                    ' bigint, datetime
                    w.Write(CByte(8))
                Case Else
                    ' nvarchar(max), varbinary(max)
                    w.Write(UShort.MaxValue)
                    If types(i) = &HE7 Then w.Write(collation)
            End Select
            WriteText(w, columns(i), False)
        Next

        For Each row In rows
            w.Write(CByte(&HD1))
            For i = 0 To columns.Length - 1
                If IsDBNull(row(i)) Then
                    ' a zero length for bigint and datetime, the PLP NULL for the others
                    If types(i) = &H26 OrElse types(i) = &H6F Then w.Write(CByte(0)) Else w.Write(ULong.MaxValue)
                ElseIf types(i) = &H26 Then
                    w.Write(CByte(8))
                    w.Write(Convert.ToInt64(row(i)))
                ElseIf types(i) = &H6F Then
                    ' days since 1900 and three hundredths of a second since midnight
                    Dim time As DateTime = row(i)
                    w.Write(CByte(8))
                    w.Write((time.Date - #1/1/1900#).Days)
                    w.Write(CInt(time.TimeOfDay.Ticks * 3 \ 100000))
                Else
                    ' PLP: the whole length, one chunk, the terminator
                    Dim bytes() As Byte = If(types(i) = &HA5, row(i), Text.Encoding.Unicode.GetBytes(Convert.ToString(row(i))))
                    w.Write(CLng(bytes.Length))
                    If bytes.Length > 0 Then
                        w.Write(bytes.Length)
                        w.Write(bytes)
                    End If
                    w.Write(0)
                End If
            Next
        Next
        WriteDone(w, &H10, rows.Count)
    End Sub

    Sub WriteText(ByVal w As IO.BinaryWriter, ByVal value As String, ByVal wide As Boolean)
        If wide Then w.Write(CUShort(value.Length)) Else w.Write(CByte(value.Length))
        w.Write(Text.Encoding.Unicode.GetBytes(value))
    End Sub

    Sub EnvChange(ByVal w As IO.BinaryWriter, ByVal type As Byte, ByVal value As String)
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + 2 * value.Length))
        w.Write(type)
        WriteText(w, value, False)
        w.Write(CByte(0))
    End Sub

    Sub WriteDone(ByVal w As IO.BinaryWriter, ByVal status As UShort, ByVal count As Long)
        w.Write(CByte(&HFD))
        w.Write(status)
        w.Write(CUShort(&HC1))
        w.Write(count)
    End Sub
End Module
