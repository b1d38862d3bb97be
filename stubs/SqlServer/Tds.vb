' Stand-in for Microsoft SQL Server: the TDS packets and tokens that System.Data.SqlClient reads and writes.
Imports System.IO
Imports System.Text

Public Class TdsStream
    Private ReadOnly s As Stream
    Public PacketSize As Integer = 4096
    ''' Whether the last message asked for the session to be reset (RESETCONNECTION: a pooled connection taken again).
    Public Reset As Boolean

    Public Sub New(stream As Stream)
        s = stream
    End Sub

    ''' Reads one message (all packets up to end-of-message); Nothing when the client has gone.
    Public Function ReadMessage(ByRef type As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim hdr(7) As Byte
        Reset = False
        Do
            If Not ReadFull(hdr, 8) Then Return Nothing
            type = hdr(0)
            If (hdr(1) And &H8) <> 0 Then Reset = True
            Dim len = (CInt(hdr(2)) << 8) Or hdr(3)
            If len < 8 Then Return Nothing
            Dim body(len - 9) As Byte
            If Not ReadFull(body, len - 8) Then Return Nothing
            ms.Write(body, 0, len - 8)
            If (hdr(1) And 1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Function ReadFull(buf() As Byte, count As Integer) As Boolean
        Dim got = 0
        While got < count
            Dim n = s.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    Public Sub Send(type As Byte, data() As Byte)
        Dim max = PacketSize - 8
        Dim pos = 0
        Dim id As Byte = 1
        Do
            Dim n = Math.Min(max, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = type
            pkt(1) = If(last, CByte(1), CByte(0))
            pkt(2) = CByte((n + 8) >> 8)
            pkt(3) = CByte((n + 8) And &HFF)
            ' Bytes 4 and 5 of each header stay zero here, while SQL Server writes the session's
            ' process id there.
            pkt(6) = id
            Buffer.BlockCopy(data, pos, pkt, 8, n)
            s.Write(pkt, 0, pkt.Length)
            pos += n
            id = CByte((id + 1) And &HFF)
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub
End Class

''' Builds a stream of response tokens.
Public Class TokenWriter
    Public ReadOnly Buf As New MemoryStream
    Public ReadOnly W As BinaryWriter
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' SQL_Latin1_General_CP1_CI_AS

    Public Sub New()
        W = New BinaryWriter(Buf)
    End Sub

    Public Sub BVarchar(s As String)
        If s Is Nothing Then s = ""
        W.Write(CByte(s.Length))
        W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub UsVarchar(s As String)
        If s Is Nothing Then s = ""
        W.Write(CUShort(s.Length))
        W.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' A token with a 2-byte length before its body.
    Private Sub Sized(token As Byte, body As Action(Of TokenWriter))
        Dim t As New TokenWriter
        body(t)
        Dim b = t.Buf.ToArray()
        W.Write(token)
        W.Write(CUShort(b.Length))
        W.Write(b)
    End Sub

    Public Sub EnvChange(kind As Byte, newValue As String, oldValue As String)
        Sized(&HE3, Sub(t)
                        t.W.Write(kind)
                        t.BVarchar(newValue)
                        t.BVarchar(oldValue)
                    End Sub)
    End Sub

    Public Sub EnvCollation()
        Sized(&HE3, Sub(t)
                        t.W.Write(CByte(7))
                        t.W.Write(CByte(5))
                        t.W.Write(Collation)
                        t.W.Write(CByte(0))
                    End Sub)
    End Sub

    ''' Begin (8), commit (9) or rollback (10) of a transaction, with its 8-byte descriptor.
    Public Sub EnvTransaction(kind As Byte, descriptor As Long)
        Sized(&HE3, Sub(t)
                        t.W.Write(kind)
                        If kind = 8 Then
                            t.W.Write(CByte(8)) : t.W.Write(descriptor) : t.W.Write(CByte(0))
                        Else
                            t.W.Write(CByte(0)) : t.W.Write(CByte(8)) : t.W.Write(descriptor)
                        End If
                    End Sub)
    End Sub

    Public Sub LoginAck(progName As String)
        Sized(&HAD, Sub(t)
                        t.W.Write(CByte(1))
                        t.W.Write(New Byte() {&H74, 0, 0, 4})
                        t.BVarchar(progName)
                        t.W.Write(New Byte() {15, 0, 7, &HD0})
                    End Sub)
    End Sub

    Public Sub Message(isError As Boolean, number As Integer, severity As Byte, text As String, proc As String, line As Integer)
        Sized(If(isError, CByte(&HAA), CByte(&HAB)), Sub(t)
                                                          t.W.Write(number)
                                                          t.W.Write(CByte(1))
                                                          t.W.Write(severity)
                                                          t.UsVarchar(text)
                                                          ' The server name is this fixed text and the state
                                                          ' written above is always 1, where SQL Server sends
                                                          ' its own instance name and the state the error was
                                                          ' raised with.
                                                          t.BVarchar("SQLSTANDIN")
                                                          t.BVarchar(proc)
                                                          t.W.Write(line)
                                                      End Sub)
    End Sub

    Public Const DoneMore As UShort = 1, DoneError As UShort = 2, DoneCount As UShort = &H10, DoneAttn As UShort = &H20

    Public Sub Done(token As Byte, status As UShort, curCmd As UShort, count As Long)
        W.Write(token)
        W.Write(status)
        W.Write(curCmd)
        W.Write(count)
    End Sub

    Public Sub ReturnStatus(value As Integer)
        W.Write(CByte(&H79))
        W.Write(value)
    End Sub
End Class
