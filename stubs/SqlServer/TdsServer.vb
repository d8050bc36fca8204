''' <summary>
''' Stands in for SQL Server: listens on 127.0.0.1 and answers the TDS that System.Data.SqlClient sends
''' (PRELOGIN without encryption, LOGIN7, SQL batches, RPC calls of stored procedures and
''' sp_executesql, attention), one SQLite connection per client. Requests run one at a time.
''' </summary>
Public Class TdsServer
    Implements IDisposable

    Private Const PacketSize As Integer = 4096
    Private ReadOnly _listener As TcpListener
    Private ReadOnly _dbFile As String
    Private ReadOnly _lock As New Object
    Private ReadOnly _clients As New List(Of TcpClient)

    ''' <summary>Port 0 takes a free port; Port tells which.</summary>
    Public Sub New(Port As Integer, DBFile As String)
        _dbFile = DBFile
        Using db As New Database(DBFile)
        End Using
        ' In this stub the listener binds to the loopback address only, so clients on other
        ' machines cannot connect, unlike SQL Server, which can accept remote connections.
        _listener = New TcpListener(IPAddress.Loopback, Port)
        _listener.Start()
        Dim t As New Thread(AddressOf AcceptClients) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub AcceptClients()
        Do
            Dim client As TcpClient
            Try
                client = _listener.AcceptTcpClient()
            Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
                Exit Do
            End Try
            SyncLock _clients
                _clients.Add(client)
            End SyncLock
            Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Serve(Client As TcpClient)
        Try
            Using db As New Database(_dbFile), stream As NetworkStream = Client.GetStream()
                Dim type As Byte
                Dim message As Byte() = ReadMessage(stream, type)
                While message IsNot Nothing
                    Dim reply As Byte()
                    ' One lock shared by every client thread makes requests run one at a time
                    ' across all connections in this stub, whereas SQL Server runs separate
                    ' sessions concurrently.
                    SyncLock _lock
                        Select Case type
                            Case &H12 : reply = PreLogin()
                            ' Login in this stub reads only the database name from LOGIN7 and
                            ' accepts any user name and password, unlike SQL Server, which rejects
                            ' a failed login.
                            Case &H10 : reply = Login(message)
                            Case &H1 : reply = Batch(db, message)
                            Case &H3 : reply = Rpc(db, message)
                            Case Else ' Attention: the request that it cancels was answered already.
                                reply = Token(Sub(w) Done(w, &HFD, &H20, 0))
                        End Select
                    End SyncLock
                    Send(stream, reply)
                    message = ReadMessage(stream, type)
                End While
            End Using
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
        Finally
            Client.Close()
        End Try
    End Sub

#Region "Packets"
    Private Shared Function ReadExactly(Stream As Stream, Count As Integer) As Byte()
        Dim buffer(Count - 1) As Byte
        Dim read As Integer = 0
        While read < Count
            Dim n As Integer = Stream.Read(buffer, read, Count - read)
            If n = 0 Then Return Nothing
            read += n
        End While
        Return buffer
    End Function

    ''' <summary>A whole message, its packets joined; Nothing when the client has gone.</summary>
    Private Shared Function ReadMessage(Stream As Stream, ByRef Type As Byte) As Byte()
        Using ms As New MemoryStream
            Do
                Dim header As Byte() = ReadExactly(Stream, 8)
                If header Is Nothing Then Return Nothing
                Type = header(0)
                Dim body As Byte() = ReadExactly(Stream, header(2) * 256 + header(3) - 8)
                If body Is Nothing Then Return Nothing
                ms.Write(body)
                If (header(1) And 1) = 1 Then Return ms.ToArray()
            Loop
        End Using
    End Function

    Private Shared Sub Send(Stream As Stream, Data As Byte())
        Dim offset As Integer = 0
        Dim packet As Integer = 1
        Do
            Dim n As Integer = Math.Min(PacketSize - 8, Data.Length - offset)
            Dim last As Boolean = offset + n >= Data.Length
            Stream.Write({&H4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(packet And 255), 0})
            Stream.Write(Data, offset, n)
            offset += n
            packet += 1
            If last Then Exit Do
        Loop
        Stream.Flush()
    End Sub
#End Region

#Region "Tokens"
    Private Shared Function Token(Write As Action(Of BinaryWriter)) As Byte()
        Using ms As New MemoryStream, w As New BinaryWriter(ms, Encoding.Unicode)
            Write(w)
            w.Flush()
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>A token whose body is preceded by its length in two bytes.</summary>
    Private Shared Sub WithLength(w As BinaryWriter, TokenType As Byte, Write As Action(Of BinaryWriter))
        Dim body As Byte() = Token(Write)
        w.Write(TokenType)
        w.Write(CUShort(body.Length))
        w.Write(body)
    End Sub

    Private Shared Sub BVarChar(w As BinaryWriter, Text As String)
        w.Write(CByte(Text.Length))
        w.Write(Encoding.Unicode.GetBytes(Text))
    End Sub

    Private Shared Sub Done(w As BinaryWriter, TokenType As Byte, Status As Integer, Count As Long)
        w.Write(TokenType)
        w.Write(CUShort(Status))
        w.Write(CUShort(0))
        w.Write(Count)
    End Sub

    ''' <summary>An ERROR token, so that the caller gets a SqlException, and the DONE that ends the request.</summary>
    Private Shared Function Failure(Message As String, DoneType As Byte) As Byte()
        Return Token(Sub(w)
                         ' Every failure carries error number 50000, state 1 and severity 16 in
                         ' this stub, whatever went wrong, unlike SQL Server, which reports each
                         ' error's own number.
                         WithLength(w, &HAA, Sub(e)
                                                 e.Write(50000)
                                                 e.Write(CByte(1))
                                                 e.Write(CByte(16))
                                                 e.Write(CUShort(Message.Length))
                                                 e.Write(Encoding.Unicode.GetBytes(Message))
                                                 BVarChar(e, "SqlServer")
                                                 BVarChar(e, String.Empty)
                                                 e.Write(1)
                                             End Sub)
                         Done(w, DoneType, &H2, 0)
                     End Sub)
    End Function

    Private Shared Sub Result(w As BinaryWriter, rs As Database.ResultSet, DoneType As Byte)
        w.Write(CByte(&H81))
        w.Write(CUShort(rs.Names.Count))
        For i As Integer = 0 To rs.Names.Count - 1
            w.Write(0UI)
            w.Write(CUShort(&H9))
            rs.Types(i).WriteInfo(w)
            BVarChar(w, rs.Names(i))
        Next
        For Each row As Object() In rs.Rows
            w.Write(CByte(&HD1))
            For i As Integer = 0 To row.Length - 1
                rs.Types(i).WriteValue(w, row(i))
            Next
        Next
        Done(w, DoneType, &H11, rs.Rows.Count)
    End Sub
#End Region

#Region "Messages"
    Private Shared Function PreLogin() As Byte()
        ' VERSION, ENCRYPTION (not supported, so no TLS), INSTOPT, MARS.
        Return {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                16, 0, 0, 0, 0, 0, 2, 0, 0}
    End Function

    Private Shared Function Login(Message As Byte()) As Byte()
        Dim database As String = Encoding.Unicode.GetString(Message, BitConverter.ToUInt16(Message, 68), 2 * BitConverter.ToUInt16(Message, 70))
        Return Token(Sub(w)
                         WithLength(w, &HE3, Sub(e)
                                                 e.Write(CByte(1))
                                                 BVarChar(e, database)
                                                 BVarChar(e, database)
                                             End Sub)
                         WithLength(w, &HE3, Sub(e)
                                                 e.Write(CByte(7))
                                                 e.Write(CByte(5))
                                                 e.Write(TdsType.Collation)
                                                 e.Write(CByte(0))
                                             End Sub)
                         ' The packet size is fixed at 4096 in this stub whatever size LOGIN7 asks
                         ' for, whereas SQL Server takes the size the client requests.
                         WithLength(w, &HE3, Sub(e)
                                                 e.Write(CByte(4))
                                                 BVarChar(e, PacketSize.ToString())
                                                 BVarChar(e, PacketSize.ToString())
                                             End Sub)
                         WithLength(w, &HAD, Sub(e)
                                                 e.Write(CByte(1))
                                                 e.Write(New Byte() {&H74, 0, 0, 4})
                                                 BVarChar(e, "SqlServer")
                                                 e.Write(New Byte() {16, 0, 0, 0})
                                             End Sub)
                         Done(w, &HFD, 0, 0)
                     End Sub)
    End Function

    ''' <summary>Skips ALL_HEADERS, whose first four bytes give its length.</summary>
    Private Shared Function AfterHeaders(Message As Byte()) As Integer
        Return BitConverter.ToInt32(Message, 0)
    End Function

    Private Shared Function Batch(db As Database, Message As Byte()) As Byte()
        Dim start As Integer = AfterHeaders(Message)
        Dim sql As String = Encoding.Unicode.GetString(Message, start, Message.Length - start)
        Try
            Dim affected As Integer
            Dim results As List(Of Database.ResultSet) = db.Run(sql, {}, affected)
            Return Token(Sub(w)
                             For Each rs In results
                                 Result(w, rs, &HFD)
                             Next
                             Done(w, &HFD, &H10, affected)
                         End Sub)
        Catch ex As Exception
            Return Failure(ex.Message, &HFD)
        End Try
    End Function

    Private Class Parameter
        Public Name As String
        Public IsOutput As Boolean
        Public Type As TdsType
        Public Value As Object
    End Class

    Private Shared Function Rpc(db As Database, Message As Byte()) As Byte()
        Dim params As New List(Of Parameter)
        Dim name As String
        Using r As New BinaryReader(New MemoryStream(Message), Encoding.Unicode)
            r.BaseStream.Position = AfterHeaders(Message)
            Dim length As UShort = r.ReadUInt16()
            ' Of the procedure ids that replace a name, this stub knows only 10 (sp_executesql),
            ' and any other id leaves the name empty so that ProcedureBody fails, whereas SQL
            ' Server also serves ids such as those of sp_prepare and sp_execute.
            If length = &HFFFF Then
                name = If(r.ReadUInt16() = 10, "sp_executesql", String.Empty)
            Else
                name = Encoding.Unicode.GetString(r.ReadBytes(2 * length))
            End If
            r.ReadUInt16()
            While r.BaseStream.Position < Message.Length
                Dim p As New Parameter With {.Name = Encoding.Unicode.GetString(r.ReadBytes(2 * r.ReadByte()))}
                p.IsOutput = (r.ReadByte() And 1) = 1
                p.Type = TdsType.ReadInfo(r)
                p.Value = p.Type.ReadValue(r)
                params.Add(p)
            End While
        End Using

        Try
            Dim sql As String
            Dim bound As IEnumerable(Of Parameter) = params
            If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                sql = CStr(params(0).Value)
                bound = params.Skip(2)
            Else
                sql = db.ProcedureBody(name)
            End If
            Dim affected As Integer
            Dim results As List(Of Database.ResultSet) = db.Run(sql, bound.Select(Function(p) New KeyValuePair(Of String, Object)(p.Name, p.Value)), affected)
            Return Token(Sub(w)
                             For Each rs In results
                                 ' A result whose columns are all named @parameter sets those output parameters.
                                 If rs.Names.All(Function(n) n.StartsWith("@")) Then
                                     For i As Integer = 0 To rs.Names.Count - 1
                                         Dim column As String = rs.Names(i)
                                         Dim p As Parameter = params.Find(Function(x) x.Name.Equals(column, StringComparison.OrdinalIgnoreCase))
                                         If p IsNot Nothing AndAlso rs.Rows.Count > 0 Then p.Value = rs.Rows(0)(i)
                                     Next
                                 Else
                                     Result(w, rs, &HFF)
                                 End If
                             Next
                             ' The return status is always written as 0 here, so a caller reading
                             ' the procedure's return value gets 0, unlike SQL Server, which
                             ' returns the value of the procedure's RETURN statement.
                             w.Write(CByte(&H79))
                             w.Write(0)
                             For i As Integer = 0 To params.Count - 1
                                 If Not params(i).IsOutput Then Continue For
                                 w.Write(CByte(&HAC))
                                 w.Write(CUShort(i))
                                 BVarChar(w, params(i).Name)
                                 w.Write(CByte(1))
                                 w.Write(0UI)
                                 w.Write(CUShort(1))
                                 params(i).Type.WriteInfo(w)
                                 params(i).Type.WriteValue(w, params(i).Value)
                             Next
                             Done(w, &HFE, &H10, affected)
                         End Sub)
        Catch ex As Exception
            Return Failure(ex.Message, &HFE)
        End Try
    End Function
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Stop()
        SyncLock _clients
            For Each c As TcpClient In _clients
                c.Close()
            Next
        End SyncLock
    End Sub

End Class
