' TDS protocol side of the stand-in: packets, PRELOGIN, LOGIN7, SQL batch, RPC and the tokens sent
' back. See MS-TDS. Mono 6.8's SqlClient (reference source + managed SNI) speaks TDS 7.4.
Imports System.Net.Sockets

' A SQL Server error to send as an ERROR token.
Public Class SqlError
    Inherits Exception
    Public ReadOnly Number As Integer, Severity As Byte
    Public Sub New(number As Integer, message As String, Optional severity As Byte = 16)
        MyBase.New(message)
        Me.Number = number : Me.Severity = severity
    End Sub
End Class

' Builds the token stream of one response (little-endian, strings UTF-16).
Public Class TokenWriter
    Public ReadOnly Buf As New MemoryStream()
    Private ReadOnly w As New BinaryWriter(Buf, Encoding.Unicode)
    ''' <summary>
    ''' The collation is fixed here, whereas a real SQL Server reports the collation of the database
    ''' and of each column.
    ''' </summary>
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34} ' SQL_Latin1_General_CP1_CI_AS
    Public DoneToken As Byte = &HFD   ' DONE in a batch, DONEINPROC inside a procedure
    Public LastDone As Long = -1

    Public Sub B(v As Byte)
        w.Write(v)
    End Sub
    Public Sub U16(v As Integer)
        w.Write(CUShort(v))
    End Sub
    Public Sub I32(v As Integer)
        w.Write(v)
    End Sub
    Public Sub I64(v As Long)
        w.Write(v)
    End Sub
    Public Sub Bytes(v As Byte())
        w.Write(v)
    End Sub
    Public Sub BVarchar(s As String)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub UsVarchar(s As String)
        U16(s.Length)
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        Dim body = 3 + 2 * (newValue.Length + oldValue.Length)
        B(&HE3) : U16(body) : B(type) : BVarchar(newValue) : BVarchar(oldValue)
    End Sub

    Public Sub EnvCollation()
        B(&HE3) : U16(3 + Collation.Length) : B(7) : B(CByte(Collation.Length)) : Bytes(Collation) : B(0)
    End Sub

    Public Sub Message(token As Byte, number As Integer, state As Byte, severity As Byte, text As String, Optional proc As String = "")
        Dim server = "SQLSTANDIN"
        B(token)
        U16(4 + 1 + 1 + 2 + 2 * text.Length + 1 + 2 * server.Length + 1 + 2 * proc.Length + 4)
        ' The server name is fixed and the line number is always 1, whereas a real SQL Server
        ' sends its own instance name and the batch line where the message arose.
        I32(number) : B(state) : B(severity) : UsVarchar(text) : BVarchar(server) : BVarchar(proc) : I32(1)
    End Sub

    Public Sub [Error](e As SqlError, Optional proc As String = "")
        Message(&HAA, e.Number, 1, e.Severity, e.Message, proc)
    End Sub

    ' status: 0x01 more, 0x02 error, 0x10 count valid, 0x20 attention
    Public Sub Done(status As Integer, curCmd As Integer, count As Long, Optional token As Byte = 0)
        If token = 0 Then token = DoneToken : LastDone = Buf.Position
        B(token) : U16(status) : U16(curCmd) : I64(count)
    End Sub

    ' Clear DONE_MORE on the last statement DONE of the response.
    Public Sub FinishStatements()
        If LastDone < 0 Then Return
        Dim pos = Buf.Position
        Buf.Position = LastDone + 1
        Dim st = Buf.ReadByte()
        Buf.Position = LastDone + 1
        Buf.WriteByte(CByte(st And Not 1))
        Buf.Position = pos
    End Sub

    ' Column types: "bigint", "datetime", "nvarchar".
    Public Sub ColMetadata(names As IList(Of String), types As IList(Of String))
        B(&H81) : U16(names.Count)
        For i = 0 To names.Count - 1
            I32(0) : U16(1) ' user type, flags: nullable
            Select Case types(i)
                Case "bigint" : B(&H26) : B(8)
                Case "datetime" : B(&H6F) : B(8)
                Case Else : B(&HE7) : U16(8000) : Bytes(Collation)
            End Select
            BVarchar(names(i))
        Next
    End Sub

    Public Sub Row(values As IList(Of Object), types As IList(Of String))
        B(&HD1)
        For i = 0 To values.Count - 1
            Dim v = values(i)
            Select Case types(i)
                Case "bigint"
                    If v Is Nothing Then B(0) Else B(8) : I64(CLng(v))
                Case "datetime"
                    If v Is Nothing Then
                        B(0)
                    Else
                        Dim d = CDate(v)
                        B(8) : I32(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                        I32(CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)))
                    End If
                Case Else
                    If v Is Nothing Then
                        U16(&HFFFF)
                    Else
                        Dim s = CStr(v)
                        If s.Length > 4000 Then s = s.Substring(0, 4000)
                        U16(2 * s.Length) : w.Write(Encoding.Unicode.GetBytes(s))
                    End If
            End Select
        Next
    End Sub
End Class

Public Class Session
    Private ReadOnly client As TcpClient
    Private ReadOnly net As NetworkStream
    Private ReadOnly spid As Integer
    Private packetSize As Integer = 4096
    Public LoginName As String = ""
    Public LoginDb As String = "master"
    Public CurrentDb As String = "master"

    Public Sub New(c As TcpClient, spid As Integer)
        client = c : net = c.GetStream() : Me.spid = spid
    End Sub

    Public Sub Run()
        Try
            Dim type As Byte, status As Byte
            Do
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                ' Only the current database is reset here, whereas a real SQL Server's
                ' RESETCONNECTION also resets the rest of the session state, such as SET options
                ' and temporary tables.
                If (status And &H8) <> 0 Then CurrentDb = LoginDb ' RESETCONNECTION (pooled connection reused)
                Select Case type
                    Case &H12 : Send(PreloginResponse())
                    Case &H10 : If Not Login(msg) Then Exit Do
                    Case &H1 : Send(Batch(msg))
                    Case &H3 : Send(Rpc(msg))
                    Case &H6
                        Dim t As New TokenWriter() : t.Done(&H20, 0, 0, &HFD) : Send(t)
                    Case Else
                        Dim t As New TokenWriter()
                        ' Every other request type, such as bulk load or transaction manager
                        ' requests, gets error 40000 here, while a real SQL Server handles them.
                        t.Error(New SqlError(40000, "Request type " & type & " is not supported by the stand-in."))
                        t.Done(2, 0, 0, &HFD) : Send(t)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("spid {0}: {1}", spid, ex)
        Finally
            client.Close()
        End Try
    End Sub

    ' ---- packets ----
    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim r = net.Read(b, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return b
    End Function

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream(), first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim len = (CInt(h(2)) << 8) Or h(3)
            If len < 8 Then Return Nothing
            Dim body = ReadExact(len - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Sub Send(t As TokenWriter)
        Dim data = t.Buf.ToArray(), pos = 0, id = 1
        Do
            Dim n = Math.Min(packetSize - 8, data.Length - pos)
            Dim p(n + 7) As Byte
            p(0) = 4 : p(1) = CByte(If(pos + n >= data.Length, 1, 0))
            p(2) = CByte((n + 8) >> 8) : p(3) = CByte((n + 8) And &HFF)
            p(4) = CByte(spid >> 8) : p(5) = CByte(spid And &HFF) : p(6) = CByte(id And &HFF)
            Buffer.BlockCopy(data, pos, p, 8, n)
            net.Write(p, 0, p.Length)
            pos += n : id += 1
        Loop While pos < data.Length
        net.Flush()
    End Sub

    ' ---- login ----
    Private Function PreloginResponse() As TokenWriter
        ' VERSION, ENCRYPTION (NOT_SUP: no TLS), INSTOPT, THREADID, MARS, terminator
        Dim t As New TokenWriter()
        Dim opts = {New Byte() {0, 6}, New Byte() {1, 1}, New Byte() {2, 1}, New Byte() {3, 4}, New Byte() {4, 1}}
        Dim off = opts.Length * 5 + 1
        For Each o In opts
            t.B(o(0)) : t.B(CByte(off >> 8)) : t.B(CByte(off And &HFF)) : t.B(0) : t.B(o(1)) : off += o(1)
        Next
        t.B(&HFF)
        t.Bytes({15, 0, 7, &HD0, 0, 0}) ' 15.0.2000
        t.B(2) : t.B(0) : t.I32(spid) : t.B(0)
        Return t
    End Function

    Private Shared Function LoginString(d As Byte(), at As Integer, Optional password As Boolean = False) As String
        Dim off = BitConverter.ToUInt16(d, at), len = BitConverter.ToUInt16(d, at + 2)
        If len = 0 OrElse off + 2 * len > d.Length Then Return ""
        Dim b(2 * len - 1) As Byte
        Buffer.BlockCopy(d, off, b, 0, b.Length)
        If password Then
            For i = 0 To b.Length - 1
                Dim x = b(i) Xor &HA5
                b(i) = CByte(((x << 4) And &HF0) Or (x >> 4))
            Next
        End If
        Return Encoding.Unicode.GetString(b)
    End Function

    Private Function Login(d As Byte()) As Boolean
        Dim tdsVersion = BitConverter.ToUInt32(d, 4)
        Dim requested = BitConverter.ToInt32(d, 8)
        Dim integrated = (d(25) And &H80) <> 0 OrElse BitConverter.ToUInt16(d, 80) > 0
        LoginName = LoginString(d, 40)
        Dim db = LoginString(d, 68)
        If db = "" Then db = "master"
        Dim t As New TokenWriter()
        Dim err As SqlError = Nothing
        If integrated Then
            err = New SqlError(18452, "Login failed. The login is from an untrusted domain and cannot be used with Integrated authentication.", 14)
        ElseIf LoginName = "" Then
            err = New SqlError(18456, "Login failed for user ''.", 14)
        Else
            ' Unknown database: 4060 then 18456, as SQL Server sends. A login without a user in the
            ' database gets 18456 alone (SqlClient retries 4060 as transient, after ~10 s).
            err = Server.CheckAccess(LoginName, db)
            If err IsNot Nothing AndAlso Not Server.Databases.ContainsKey(db) Then t.Error(err)
            If err IsNot Nothing Then err = New SqlError(18456, "Login failed for user '" & LoginName & "'.", 14)
        End If
        If err IsNot Nothing Then
            Console.WriteLine("spid {0}: login '{1}' to '{2}' refused", spid, LoginName, db)
            t.Error(err) : t.Done(2, 0, 0, &HFD) : Send(t)
            Return False
        End If
        LoginDb = Server.CanonicalName(db) : CurrentDb = LoginDb
        If requested >= 512 AndAlso requested <= 32767 Then packetSize = requested
        t.EnvChange(1, CurrentDb, "master")
        t.EnvCollation()
        ' The language is always us_english in this stub, where a real SQL Server sends the
        ' login's default language.
        t.EnvChange(2, "us_english", "")
        t.Message(&HAB, 5701, 2, 0, "Changed database context to '" & CurrentDb & "'.")
        ' LOGINACK: interface, TDS version (big-endian, echo the client's), program name, version
        Dim prog = "Microsoft SQL Server"
        t.B(&HAD) : t.U16(1 + 4 + 1 + 2 * prog.Length + 4) : t.B(1)
        t.B(CByte(tdsVersion >> 24)) : t.B(CByte((tdsVersion >> 16) And &HFF)) : t.B(CByte((tdsVersion >> 8) And &HFF)) : t.B(CByte(tdsVersion And &HFF))
        t.BVarchar(prog) : t.Bytes({15, 0, 7, &HD0})
        t.EnvChange(4, packetSize.ToString(), "4096")
        t.Done(0, 0, 0, &HFD)
        Send(t)
        Return True
    End Function

    ' ---- requests ----
    Private Shared Function SkipAllHeaders(d As Byte()) As Integer
        If d.Length >= 4 Then
            Dim total = BitConverter.ToInt32(d, 0)
            If total = 4 Then Return 4
            If total >= 10 AndAlso total <= d.Length AndAlso BitConverter.ToInt32(d, 4) <= total - 4 Then Return total
        End If
        Return 0
    End Function

    Private Function Batch(d As Byte()) As TokenWriter
        Dim p = SkipAllHeaders(d)
        Dim sql = Encoding.Unicode.GetString(d, p, d.Length - p)
        Dim t As New TokenWriter()
        Engine.RunBatch(Me, sql, t)
        Return t
    End Function

    Private Function Rpc(d As Byte()) As TokenWriter
        Dim t As New TokenWriter()
        Dim p = SkipAllHeaders(d)
        Try
            RpcCalls(d, p, t)
        Catch e As SqlError
            t.Error(e) : t.Done(2, 0, 0, &HFE)
        End Try
        Return t
    End Function

    Private Sub RpcCalls(d As Byte(), p As Integer, t As TokenWriter)
        While p < d.Length
            Dim name As String
            Dim nameLen = BitConverter.ToUInt16(d, p) : p += 2
            If nameLen = &HFFFF Then
                Dim id = BitConverter.ToUInt16(d, p) : p += 2
                ' Only procedure id 10 gets a name, while a real SQL Server also runs the other
                ' well-known ids such as sp_prepare and sp_execute; here those go on as "#proc"
                ' plus the id.
                name = If(id = 10, "sp_executesql", "#proc" & id)
            Else
                name = Encoding.Unicode.GetString(d, p, 2 * nameLen) : p += 2 * nameLen
            End If
            p += 2 ' option flags
            Dim pars As New List(Of KeyValuePair(Of String, Object))
            While p < d.Length AndAlso d(p) <> &H80 AndAlso d(p) <> &HFF AndAlso d(p) <> &HFE
                Dim pn = Encoding.Unicode.GetString(d, p + 1, 2 * d(p)) : p += 1 + 2 * d(p)
                p += 1 ' status flags
                pars.Add(New KeyValuePair(Of String, Object)(pn, ReadParamValue(d, p)))
            End While
            Engine.RunProc(Me, name, pars, t)
            If p < d.Length Then p += 1 ' batch separator
        End While
    End Sub

    ' Reads TYPE_INFO and value of one RPC parameter: String, Long, Boolean, DateTime or Nothing (NULL).
    Private Shared Function ReadParamValue(d As Byte(), ByRef p As Integer) As Object
        Dim type = d(p) : p += 1
        Select Case type
            Case &HE7, &HEF, &HA7, &HAF ' (n)varchar, (n)char
                ' The five collation bytes of TYPE_INFO are skipped unread, so char and varchar
                ' values are always decoded as code page 1252, unlike a real SQL Server, which
                ' uses the collation the client sent.
                Dim maxLen = BitConverter.ToUInt16(d, p) : p += 5 + 2
                Dim bytes As Byte()
                If maxLen = &HFFFF Then ' PLP
                    Dim total = BitConverter.ToUInt64(d, p) : p += 8
                    If total = ULong.MaxValue Then Return Nothing
                    Dim ms As New MemoryStream()
                    Do
                        Dim n = BitConverter.ToInt32(d, p) : p += 4
                        If n = 0 Then Exit Do
                        ms.Write(d, p, n) : p += n
                    Loop
                    bytes = ms.ToArray()
                Else
                    Dim n = BitConverter.ToUInt16(d, p) : p += 2
                    If n = &HFFFF Then Return Nothing
                    bytes = New Byte(n - 1) {} : Buffer.BlockCopy(d, p, bytes, 0, n) : p += n
                End If
                If type = &HE7 OrElse type = &HEF Then Return Encoding.Unicode.GetString(bytes)
                Return Encoding.GetEncoding(1252).GetString(bytes)
            Case &H26, &H68, &H6F ' intn, bitn, datetimen
                p += 1
                Dim n = d(p) : p += 1
                If n = 0 Then Return Nothing
                Dim v As Object
                Select Case type
                    Case &H26 : v = If(n = 1, CLng(d(p)), If(n = 2, CLng(BitConverter.ToInt16(d, p)), If(n = 4, CLng(BitConverter.ToInt32(d, p)), BitConverter.ToInt64(d, p))))
                    Case &H68 : v = d(p) <> 0
                    Case Else : v = New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, p)).AddMilliseconds(Math.Round(BitConverter.ToInt32(d, p + 4) / 0.3))
                End Select
                p += n
                Return v
            ' A real SQL Server accepts every RPC parameter type, while this stub reads only the
            ' types above and answers any other with error 8016.
            Case Else
                Throw New SqlError(8016, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Parameter type 0x" & type.ToString("X2") & " is not supported by the stand-in.")
        End Select
    End Function
End Class
