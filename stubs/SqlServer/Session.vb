' Stand-in for Microsoft SQL Server: one client connection (PRELOGIN, LOGIN7, SQL batches, RPC calls, transactions).
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Partial Public Class Session
    <ThreadStatic> Public Shared Current As Session
    Private ReadOnly client As TcpClient
    Private tds As TdsStream
    Public Database As String = "master"
    Public Out As TokenWriter
    ''' Depth of procedure calls: results inside a call end with DONEINPROC.
    Private procDepth As Integer

    Public Sub New(c As TcpClient)
        client = c
    End Sub

    Public Sub Run()
        Current = Me
        Try
            tds = New TdsStream(client.GetStream())
            Dim type As Byte
            Do
                Dim msg = tds.ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Out = New TokenWriter
                If tds.Reset Then ResetConnection()
                Select Case type
                    Case &H12 : tds.Send(4, PreloginReply())
                    Case &H10
                        If Not Login(msg) Then Exit Do
                    Case &H1 : RunBatch(msg)
                    Case &H3 : RunRpc(msg)
                    Case &HE : RunTransactionRequest(msg)
                    Case &H6 : Out.Done(&HFD, TokenWriter.DoneAttn, 0, 0)
                    Case Else
                        Out.Message(True, 40000, 16, "Unsupported TDS message type " & type, "", 1)
                        Out.Done(&HFD, TokenWriter.DoneError, 0, 0)
                End Select
                If type <> &H12 Then tds.Send(4, Out.Buf.ToArray())
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("session: " & ex.ToString())
        Finally
            CloseDb()
            client.Close()
        End Try
    End Sub

    Private Function PreloginReply() As Byte()
        ' VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS, terminator.
        Dim opts As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim ids As Byte() = {0, 1, 2, 3, 4}
        Dim ms As New MemoryStream
        Dim offset = ids.Length * 5 + 1
        For i = 0 To ids.Length - 1
            ms.WriteByte(ids(i))
            ms.WriteByte(CByte(offset >> 8)) : ms.WriteByte(CByte(offset And &HFF))
            ms.WriteByte(0) : ms.WriteByte(CByte(opts(i).Length))
            offset += opts(i).Length
        Next
        ms.WriteByte(&HFF)
        For Each o In opts
            ms.Write(o, 0, o.Length)
        Next
        Return ms.ToArray()
    End Function

    Private Shared Function LoginString(m As Byte(), at As Integer) As String
        Dim off = BitConverter.ToUInt16(m, at), len = BitConverter.ToUInt16(m, at + 2)
        If len = 0 OrElse off + len * 2 > m.Length Then Return ""
        Return Encoding.Unicode.GetString(m, off, len * 2)
    End Function

    ''' Any login (SQL or integrated) is accepted; the database it names must exist.
    Private Function Login(m As Byte()) As Boolean
        Dim packetSize = BitConverter.ToInt32(m, 8)
        Dim db = LoginString(m, 68)
        If db <> "" Then
            Dim name = Catalog.Find(db)
            If name Is Nothing Then
                Out.Message(True, 4060, 11, "Cannot open database """ & db & """ requested by the login. The login failed.", "", 1)
                Out.Done(&HFD, TokenWriter.DoneError, 0, 0)
                tds.Send(4, Out.Buf.ToArray())
                Return False
            End If
            Database = name
        End If
        loginDatabase = Database
        OpenDb()
        Out.LoginAck("Microsoft SQL Server")
        Out.EnvChange(1, Database, "master")
        Out.EnvCollation()
        If packetSize >= 512 AndAlso packetSize <= 32767 Then
            Out.EnvChange(4, packetSize.ToString(), tds.PacketSize.ToString())
            tds.PacketSize = packetSize
        End If
        Out.Done(&HFD, 0, 0, 0)
        Return True
    End Function

    ''' The database the login named (master if none).
    Private loginDatabase As String

    ''' A pooled connection taken again: SQL Server resets its session (sp_reset_connection), back in the
    ''' login's database, without its temporary tables and transaction (005's cn_temp, reopened after a
    ''' USE of the branch database, could not drop that database again).
    Private Sub ResetConnection()
        ' Only the open transaction, the temporary tables and the current database are reset here.
        ' SQL Server's sp_reset_connection also restores the session's SET options and other
        ' per-session state, which this stub leaves unchanged.
        If tranCount > 0 Then RollbackTran()
        For Each r In Query("SELECT name FROM temp.sqlite_master WHERE type = 'table'").Rows
            NonQuery("DROP TABLE temp.[" & CStr(r(0)) & "]")
        Next
        If String.Equals(Database, loginDatabase, StringComparison.OrdinalIgnoreCase) Then Return
        CloseDb()
        Database = If(Catalog.Find(loginDatabase), "master")
        OpenDb()
    End Sub

    ''' Skips ALL_HEADERS at the start of a request.
    Private Shared Function AfterHeaders(m As Byte()) As Integer
        If m.Length >= 4 Then
            Dim total = BitConverter.ToInt32(m, 0)
            If total >= 4 AndAlso total <= m.Length Then Return total
        End If
        Return 0
    End Function

    Private Sub RunBatch(m As Byte())
        Dim at = AfterHeaders(m)
        Dim sql = Encoding.Unicode.GetString(m, at, m.Length - at)
        Execute(sql, New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase))
        Out.Done(&HFD, If(batchFailed, TokenWriter.DoneError, 0US), 0, 0)
    End Sub

    Private Sub RunTransactionRequest(m As Byte())
        Dim at = AfterHeaders(m)
        Dim kind = BitConverter.ToUInt16(m, at)
        Try
            ' Only begin (5), commit (7) and rollback (8) are handled, and the bytes that follow
            ' the request type, such as the isolation level and transaction name that SQL Server
            ' reads, are ignored. Every other type, including save transaction (9), which SQL
            ' Server accepts, gets the distributed-transaction error.
            Select Case kind
                Case 5 : BeginTran() : Out.EnvTransaction(8, 1)
                Case 7 : CommitTran(True) : Out.EnvTransaction(9, 1)
                Case 8 : RollbackTran() : Out.EnvTransaction(10, 1)
                Case Else : Throw New SqlError(40000, "Distributed transactions are not supported.")
            End Select
            Out.Done(&HFD, 0, 0, 0)
        Catch ex As SqlError
            Out.Message(True, ex.Number, 16, ex.Message, "", 1)
            Out.Done(&HFD, TokenWriter.DoneError, 0, 0)
        End Try
    End Sub

    ' ---- RPC ----

    Private Class Reader
        Public ReadOnly B As Byte()
        Public P As Integer
        Public Sub New(b As Byte(), p As Integer)
            Me.B = b : Me.P = p
        End Sub
        Public Function U8() As Byte
            P += 1 : Return B(P - 1)
        End Function
        Public Function U16() As Integer
            P += 2 : Return BitConverter.ToUInt16(B, P - 2)
        End Function
        Public Function I32() As Integer
            P += 4 : Return BitConverter.ToInt32(B, P - 4)
        End Function
        Public Function Bytes(n As Integer) As Byte()
            Dim r(n - 1) As Byte
            Buffer.BlockCopy(B, P, r, 0, n) : P += n
            Return r
        End Function
        Public Function UStr(chars As Integer) As String
            P += chars * 2 : Return Encoding.Unicode.GetString(B, P - chars * 2, chars * 2)
        End Function
        Public Function Plp() As Byte()
            Dim total = BitConverter.ToUInt64(B, P) : P += 8
            If total = ULong.MaxValue Then Return Nothing
            Dim ms As New MemoryStream
            Do
                Dim n = I32()
                If n = 0 Then Exit Do
                ms.Write(B, P, n) : P += n
            Loop
            Return ms.ToArray()
        End Function
    End Class

    Private Sub RunRpc(m As Byte())
        Dim r As New Reader(m, AfterHeaders(m))
        While r.P < m.Length
            Dim proc As String
            Dim nameLen = r.U16()
            If nameLen = &HFFFF Then
                Dim id = r.U16()
                proc = If(id = 10, "sp_executesql", "#" & id)
            Else
                proc = r.UStr(nameLen)
            End If
            r.U16() ' option flags
            Dim args As New List(Of KeyValuePair(Of String, Object))
            While r.P < m.Length AndAlso r.B(r.P) <> &H80 AndAlso r.B(r.P) <> &HFF AndAlso r.B(r.P) <> &HFE
                Dim pname = r.UStr(r.U8())
                r.U8() ' status
                args.Add(New KeyValuePair(Of String, Object)(pname, ReadParamValue(r)))
            End While
            If r.P < m.Length Then r.P += 1
            CallRpc(proc, args)
        End While
    End Sub

    Private Function ReadParamValue(r As Reader) As Object
        Dim t = r.U8()
        Select Case t
            Case &H1F : Return DBNull.Value
            Case &H30 : Return CLng(r.U8())
            Case &H32 : Return CLng(r.U8())
            Case &H34 : Return CLng(BitConverter.ToInt16(r.Bytes(2), 0))
            Case &H38 : Return CLng(r.I32())
            Case &H7F : Return BitConverter.ToInt64(r.Bytes(8), 0)
            Case &H3B : Return CDbl(BitConverter.ToSingle(r.Bytes(4), 0))
            Case &H3E : Return BitConverter.ToDouble(r.Bytes(8), 0)
            Case &H3C, &H7A : Return MoneyValue(r, If(t = &H3C, 8, 4))
            Case &H3D, &H3A : Return DateTimeValue(r, If(t = &H3D, 8, 4))
        End Select
        Select Case t
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F, &H6A, &H6C
                r.U8() ' max length
                Dim prec = 0, scale = 0
                If t = &H6A OrElse t = &H6C Then prec = r.U8() : scale = r.U8()
                Dim len = r.U8()
                If len = 0 Then Return DBNull.Value
                Select Case t
                    Case &H24 : Return New Guid(r.Bytes(16)).ToString().ToUpperInvariant()
                    Case &H26
                        Dim b = r.Bytes(len)
                        Select Case len
                            Case 1 : Return CLng(b(0))
                            Case 2 : Return CLng(BitConverter.ToInt16(b, 0))
                            Case 4 : Return CLng(BitConverter.ToInt32(b, 0))
                            Case Else : Return BitConverter.ToInt64(b, 0)
                        End Select
                    Case &H68 : Return CLng(r.U8())
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(r.Bytes(4), 0)), BitConverter.ToDouble(r.Bytes(8), 0))
                    Case &H6E : Return MoneyValue(r, len)
                    Case &H6F : Return DateTimeValue(r, len)
                    Case Else
                        Dim sign = r.U8()
                        Dim b = r.Bytes(len - 1)
                        Dim words(3) As Integer
                        For i = 0 To Math.Min(3, b.Length \ 4 - 1)
                            words(i) = BitConverter.ToInt32(b, i * 4)
                        Next
                        Dim d = New Decimal(words(0), words(1), words(2), sign = 0, CByte(Math.Min(scale, 28)))
                        Return If(scale = 0 AndAlso Math.Abs(d) < 9.2E+18D, CObj(CLng(d)), CObj(CDbl(d)))
                End Select
            Case &H28
                Dim len = r.U8()
                If len = 0 Then Return DBNull.Value
                Return Funcs.Canon(New Date(1, 1, 1).AddDays(Days3(r.Bytes(3))))
            Case &H29, &H2A, &H2B
                Dim scale = r.U8()
                Dim len = r.U8()
                If len = 0 Then Return DBNull.Value
                Dim b = r.Bytes(len)
                Dim tlen = If(scale <= 2, 3, If(scale <= 4, 4, 5))
                Dim units As Long = 0
                For i = tlen - 1 To 0 Step -1
                    units = units * 256 + b(i)
                Next
                Dim time = TimeSpan.FromTicks(units * CLng(10 ^ (7 - scale)))
                Dim d = If(t = &H29, New Date(1900, 1, 1), New Date(1, 1, 1).AddDays(Days3(b.Skip(tlen).Take(3).ToArray())))
                Return Funcs.Canon(d.Add(time))
            Case &HA5, &HA7, &HAD, &HAF, &HE7, &HEF
                Dim max = r.U16()
                ' The five collation bytes are skipped. Char and varchar text is then decoded with
                ' the process's default encoding, whereas SQL Server uses the code page that this
                ' collation names.
                If t = &HA7 OrElse t = &HAF OrElse t = &HE7 OrElse t = &HEF Then r.Bytes(5)
                Dim b As Byte()
                If max = &HFFFF Then
                    b = r.Plp()
                Else
                    Dim len = r.U16()
                    b = If(len = &HFFFF, Nothing, r.Bytes(len))
                End If
                If b Is Nothing Then Return DBNull.Value
                If t = &HE7 OrElse t = &HEF Then Return Encoding.Unicode.GetString(b)
                If t = &HA7 OrElse t = &HAF Then Return Encoding.Default.GetString(b)
                Return b
            Case &H22, &H23, &H63
                r.I32()
                If t <> &H22 Then r.Bytes(5)
                Dim len = r.I32()
                If len = -1 Then Return DBNull.Value
                Dim b = r.Bytes(len)
                If t = &H63 Then Return Encoding.Unicode.GetString(b)
                If t = &H23 Then Return Encoding.Default.GetString(b)
                Return b
        End Select
        Throw New SqlError(8016, "The incoming RPC request has a parameter of unsupported TDS type " & t & ".")
    End Function

    Private Shared Function Days3(b As Byte()) As Integer
        Return b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16)
    End Function

    Private Shared Function MoneyValue(r As Reader, len As Integer) As Object
        Dim v As Long
        If len = 4 Then
            v = r.I32()
        Else
            Dim hi = r.I32() : Dim lo = CUInt(r.I32() And &HFFFFFFFFL)
            v = (CLng(hi) << 32) Or lo
        End If
        Return CDbl(v / 10000D)
    End Function

    Private Shared Function DateTimeValue(r As Reader, len As Integer) As Object
        If len = 4 Then
            Dim days = r.U16() : Dim mins = r.U16()
            Return Funcs.Canon(New Date(1900, 1, 1).AddDays(days).AddMinutes(mins))
        End If
        Dim d = r.I32() : Dim ticks = CUInt(r.I32() And &HFFFFFFFFL)
        Return Funcs.Canon(New Date(1900, 1, 1).AddDays(d).AddMilliseconds(Math.Round(ticks / 0.3)))
    End Function
End Class
