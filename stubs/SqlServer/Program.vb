' Stand-in for Microsoft SQL Server, which can't be had here. It listens on 127.0.0.1:1433, speaks the
' part of TDS that Mono's System.Data.SqlClient uses (prelogin, login, SQL batches and sp_executesql
' RPCs with their parameters) and hands every statement to an in-memory SQLite database.
' Usage: dotnet SqlServer.dll script.sql... (the scripts run at start, in order).
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Microsoft.Data.Sqlite

Module Program
    ''' <summary>
    ''' Every client shares this one in-memory connection, and the SyncLock in Execute runs a single
    ''' statement at a time. SQL Server, by contrast, keeps each session separate and runs sessions
    ''' concurrently.
    ''' </summary>
    Private ReadOnly db As New SqliteConnection("Data Source=:memory:")

    Sub Main(args As String())
        db.Open()
        For Each strFile In args
            Using cmd = db.CreateCommand()
                cmd.CommandText = File.ReadAllText(strFile)
                cmd.ExecuteNonQuery()
            End Using
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, 1433)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:1433")
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Thread(Sub() Serve(client)) With {.IsBackground = True}.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim s = client.GetStream()
            Try
                Do
                    Dim type As Byte
                    Dim m = ReadMessage(s, type)
                    Select Case type
                        Case &H12 ' PRELOGIN: version, and encryption not supported
                            Send(s, New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, 255, 16, 0, 16, 0, 0, 0, 2})
                        Case &H10 ' LOGIN7: credentials are not checked
                            Send(s, Tokens(Sub(w)
                                               w.Write(CByte(&HAD)) : w.Write(CUShort(10 + 2 * "SqlServer".Length)) : w.Write(New Byte() {1, &H74, 0, 0, 4})
                                               WriteText(w, "SqlServer", False) : w.Write(New Byte() {16, 0, 0, 0})
                                               w.Write(New Byte() {&HE3, 8, 0, 7, 5, 9, 4, &HD0, 0, &H34, 0})
                                               WriteDone(w, 0, 0)
                                           End Sub))
                        Case &H1 ' SQL batch
                            Dim h = BitConverter.ToInt32(m, 0)
                            Send(s, Execute(Encoding.Unicode.GetString(m, h, m.Length - h), New List(Of SqliteParameter)))
                        Case &H3 ' RPC: sp_executesql
                            Send(s, Rpc(m))
                        Case &H6 ' ATTENTION
                            Send(s, Tokens(Sub(w) WriteDone(w, &H20, 0)))
                    End Select
                Loop
            Catch ex As Exception
                ' the client has gone, or sent what this stand-in does not speak
            End Try
        End Using
    End Sub

    Private Function ReadMessage(s As Stream, ByRef type As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim h(7) As Byte
        Do
            s.ReadExactly(h)
            type = h(0)
            Dim body(h(2) * 256 + h(3) - 9) As Byte
            s.ReadExactly(body)
            ms.Write(body)
        Loop Until (h(1) And 1) = 1
        Return ms.ToArray()
    End Function

    Private Sub Send(s As Stream, data As Byte())
        Dim pos = 0, id = 1, last = False
        Do
            Dim n = Math.Min(4088, data.Length - pos)
            last = (pos + n = data.Length)
            s.Write(New Byte() {4, If(last, 1, 0), (n + 8) >> 8, (n + 8) And 255, 0, 0, id And 255, 0})
            s.Write(data, pos, n)
            pos += n : id += 1
        Loop Until last
    End Sub

    Private Function Tokens(write As Action(Of BinaryWriter)) As Byte()
        Dim ms As New MemoryStream
        write(New BinaryWriter(ms, Encoding.Unicode))
        Return ms.ToArray()
    End Function

    Private Sub WriteDone(w As BinaryWriter, status As Integer, count As Long)
        w.Write(CByte(&HFD)) : w.Write(CUShort(status)) : w.Write(CUShort(&HC1)) : w.Write(count)
    End Sub

    Private Sub WriteText(w As BinaryWriter, text As String, wide As Boolean)
        Dim b = Encoding.Unicode.GetBytes(text)
        If wide Then w.Write(CUShort(b.Length \ 2)) Else w.Write(CByte(b.Length \ 2))
        w.Write(b)
    End Sub

    ' The statement is the first parameter of sp_executesql, its declarations the second, then the values.
    Private Function Rpc(m As Byte()) As Byte()
        Dim rd As New BinaryReader(New MemoryStream(m))
        ' The procedure name or id is skipped, so every RPC is run as sp_executesql. SQL Server
        ' would run whichever procedure the RPC names.
        rd.BaseStream.Position = BitConverter.ToInt32(m, 0) + 6 ' headers, FFFF, proc id, option flags
        Dim sql As String = Nothing
        Dim pars As New List(Of SqliteParameter)
        Dim i = 0
        While rd.BaseStream.Position < m.Length
            Dim name = Encoding.Unicode.GetString(rd.ReadBytes(rd.ReadByte() * 2))
            rd.ReadByte()
            Dim value = ReadValue(rd)
            If i = 0 Then sql = value Else If i > 1 Then pars.Add(New SqliteParameter(name, value))
            i += 1
        End While
        Return Execute(sql, pars)
    End Function

    Private Function ReadValue(rd As BinaryReader) As Object
        Select Case rd.ReadByte()
            Case &H26 ' INTN
                rd.ReadByte()
                Select Case rd.ReadByte()
                    Case 0 : Return DBNull.Value
                    Case 1 : Return rd.ReadByte()
                    Case 2 : Return rd.ReadInt16()
                    Case 4 : Return rd.ReadInt32()
                    Case Else : Return rd.ReadInt64()
                End Select
            Case &HE7 ' NVARCHAR: max length, collation, length
                rd.ReadBytes(7)
                Dim n As Integer = rd.ReadUInt16()
                If n = &HFFFF Then Return DBNull.Value
                Return Encoding.Unicode.GetString(rd.ReadBytes(n))
            Case &H63 ' NTEXT: max length, collation, length
                rd.ReadBytes(9)
                Dim n = rd.ReadInt32()
                If n = -1 Then Return DBNull.Value
                Return Encoding.Unicode.GetString(rd.ReadBytes(n))
        End Select
        ' Only integer, nvarchar and ntext parameters are read. Any other type throws out to
        ' Serve, which closes the connection, whereas SQL Server accepts every parameter type.
        Throw New NotSupportedException("parameter type")
    End Function

    ' Runs the statement; the result set's columns are typed from their values: integer, float or text.
    Private Function Execute(sql As String, pars As List(Of SqliteParameter)) As Byte()
        Try
            SyncLock db
                Using cmd = db.CreateCommand()
                    cmd.CommandText = sql
                    cmd.Parameters.AddRange(pars)
                    Using r = cmd.ExecuteReader()
                        Dim rows As New List(Of Object())
                        While r.Read()
                            Dim v(r.FieldCount - 1) As Object
                            r.GetValues(v)
                            rows.Add(v)
                        End While
                        Return Tokens(Sub(w)
                                          If r.FieldCount > 0 Then WriteRows(w, r, rows)
                                          WriteDone(w, &H10, If(r.FieldCount > 0, rows.Count, Math.Max(r.RecordsAffected, 0)))
                                      End Sub)
                    End Using
                End Using
            End SyncLock
        Catch ex As Exception
            Return Tokens(Sub(w)
                              Dim b As New BinaryWriter(New MemoryStream, Encoding.Unicode)
                              ' Every failure is reported as error number 50000 with severity 16,
                              ' whereas SQL Server sends the number of the actual error.
                              b.Write(50000) : b.Write(CByte(1)) : b.Write(CByte(16))
                              WriteText(b, ex.Message, True) : WriteText(b, "SqlServer", False) : b.Write(CByte(0)) : b.Write(0)
                              Dim e = CType(b.BaseStream, MemoryStream).ToArray()
                              w.Write(CByte(&HAA)) : w.Write(CUShort(e.Length)) : w.Write(e)
                              WriteDone(w, 2, 0)
                          End Sub)
        End Try
    End Function

    Private Sub WriteRows(w As BinaryWriter, r As SqliteDataReader, rows As List(Of Object()))
        Dim kinds(r.FieldCount - 1) As Char
        w.Write(CByte(&H81)) : w.Write(CUShort(r.FieldCount))
        For c = 0 To r.FieldCount - 1
            Dim col = c
            Dim vals = rows.Select(Function(v) v(col)).Where(Function(x) Not TypeOf x Is DBNull).ToList()
            kinds(c) = If(vals.Count = 0, "s"c, If(vals.All(Function(x) TypeOf x Is Long), "i"c, If(vals.All(Function(x) TypeOf x Is Long OrElse TypeOf x Is Double), "f"c, "s"c)))
            w.Write(0) : w.Write(CUShort(9))
            Select Case kinds(c)
                Case "i"c : w.Write(New Byte() {&H26, 8})
                Case "f"c : w.Write(New Byte() {&H6D, 8})
                Case Else : w.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
            End Select
            WriteText(w, r.GetName(c), False)
        Next
        For Each v In rows
            w.Write(CByte(&HD1))
            For c = 0 To v.Length - 1
                If TypeOf v(c) Is DBNull Then
                    If kinds(c) = "s"c Then w.Write(CUShort(&HFFFF)) Else w.Write(CByte(0))
                ElseIf kinds(c) = "s"c Then
                    Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v(c), CultureInfo.InvariantCulture))
                    w.Write(CUShort(b.Length)) : w.Write(b)
                Else
                    w.Write(CByte(8))
                    If kinds(c) = "i"c Then w.Write(CLng(v(c))) Else w.Write(CDbl(v(c)))
                End If
            Next
        Next
    End Sub
End Module
