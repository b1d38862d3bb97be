' Stand-in for Microsoft SQL Server: result sets (column types as SQL Server names them) and their TDS form.
Imports System.Globalization
Imports System.Text

''' <summary>
''' Column types collapse into these kinds. Date, time, datetime2 and smalldatetime all go out as
''' the 8-byte datetime type, and smallmoney goes out as 8-byte money. SQL Server sends each of
''' these as its own type.
''' </summary>
Public Enum ColKind
    Int
    Bit
    Float
    Money
    Dec
    DateTime
    Text
    Binary
    Guid
End Enum

Public Class Column
    Public Name As String
    Public Kind As ColKind
    Public Size As Integer = 4        ' bytes of an Int/Float; characters of Text/Binary, -1 for (max)
    Public Precision As Byte = 18
    Public Scale As Byte = 0
    Public Identity As Boolean

    Public Function Clone(newName As String) As Column
        Dim c = DirectCast(MemberwiseClone(), Column)
        c.Name = newName
        Return c
    End Function

    ''' The column for a declared T-SQL type ("nvarchar(50)", "decimal(18,2)", "money" ...); Nothing if unknown.
    Public Shared Function FromDecl(name As String, decl As String) As Column
        If String.IsNullOrEmpty(decl) Then Return Nothing
        Dim d = decl.ToLowerInvariant().Replace("[", "").Replace("]", "").Trim()
        Dim args As String() = {}
        Dim p = d.IndexOf("("c)
        If p >= 0 Then
            args = d.Substring(p + 1).TrimEnd(")"c, " "c).Split(","c)
            d = d.Substring(0, p).Trim()
        End If
        If d.EndsWith(" text") OrElse d.EndsWith(" real") Then d = d.Substring(0, d.Length - 5)
        Dim c As New Column With {.Name = name}
        Dim n = -2
        If args.Length > 0 Then
            If args(0).Trim() = "max" Then n = -1 Else Integer.TryParse(args(0).Trim(), n)
        End If
        Select Case d
            Case "int", "integer" : c.Kind = ColKind.Int : c.Size = 4
            Case "smallint" : c.Kind = ColKind.Int : c.Size = 2
            Case "tinyint" : c.Kind = ColKind.Int : c.Size = 1
            Case "bigint" : c.Kind = ColKind.Int : c.Size = 8
            Case "bit" : c.Kind = ColKind.Bit : c.Size = 1
            Case "float", "double", "double precision" : c.Kind = ColKind.Float : c.Size = 8
            Case "real" : c.Kind = ColKind.Float : c.Size = 4
            Case "money", "smallmoney" : c.Kind = ColKind.Money : c.Size = 8
            Case "decimal", "numeric", "dec"
                c.Kind = ColKind.Dec
                c.Precision = CByte(If(n > 0, Math.Min(n, 38), 18))
                If args.Length > 1 Then c.Scale = CByte(Math.Min(CInt(Val(args(1))), c.Precision))
            Case "datetime", "smalldatetime", "date", "datetime2", "time" : c.Kind = ColKind.DateTime : c.Size = 8
            Case "char", "varchar", "nchar", "nvarchar", "sysname"
                c.Kind = ColKind.Text : c.Size = If(n = -2, If(d = "sysname", 128, 1), n)
            Case "text", "ntext", "xml" : c.Kind = ColKind.Text : c.Size = -1
            Case "binary", "varbinary", "timestamp", "rowversion" : c.Kind = ColKind.Binary : c.Size = If(n = -2, 8, n)
            Case "image" : c.Kind = ColKind.Binary : c.Size = -1
            Case "uniqueidentifier" : c.Kind = ColKind.Guid : c.Size = 16
            Case Else : Return Nothing
        End Select
        If (c.Kind = ColKind.Text AndAlso c.Size > 4000) OrElse (c.Kind = ColKind.Binary AndAlso c.Size > 8000) Then c.Size = -1
        Return c
    End Function

    ''' The column that fits values of unknown declared type (expressions).
    Public Shared Function FromValues(name As String, rows As List(Of Object()), index As Integer) As Column
        Dim c As New Column With {.Name = name, .Kind = ColKind.Int, .Size = 4}
        Dim seen = False, allDates = True, allInts = True, anyText = False, anyBlob = False, maxLen = 1
        For Each r In rows
            Dim v = r(index)
            If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
            seen = True
            If TypeOf v Is String Then
                anyText = True
                Dim s = CStr(v)
                maxLen = Math.Max(maxLen, s.Length)
                If Not IsCanonicalDate(s) Then allDates = False
            ElseIf TypeOf v Is Byte() Then
                anyBlob = True
            ElseIf TypeOf v Is Long Then
                Dim l = CLng(v)
                If l > Integer.MaxValue OrElse l < Integer.MinValue Then c.Size = 8
                allDates = False
            Else
                allInts = False : allDates = False
            End If
        Next
        If Not seen Then Return c
        If anyBlob Then
            c.Kind = ColKind.Binary : c.Size = -1
        ElseIf anyText AndAlso allDates Then
            c.Kind = ColKind.DateTime : c.Size = 8
        ElseIf anyText Then
            c.Kind = ColKind.Text : c.Size = If(maxLen > 4000, -1, 4000)
        ElseIf Not allInts Then
            c.Kind = ColKind.Float : c.Size = 8
        End If
        Return c
    End Function

    ''' Text as the stand-in keeps a datetime: "yyyy-MM-dd HH:mm:ss.fff".
    Public Shared Function IsCanonicalDate(s As String) As Boolean
        Return s.Length = 23 AndAlso s(4) = "-"c AndAlso s(7) = "-"c AndAlso s(10) = " "c AndAlso s(13) = ":"c AndAlso s(19) = "."c AndAlso Char.IsDigit(s(0))
    End Function
End Class

Public Class ResultSet
    Public Columns As New List(Of Column)
    Public Rows As New List(Of Object())

    Public Sub Write(t As TokenWriter)
        Dim w = t.W
        ' A declared column whose values do not fit widens to (max).
        For i = 0 To Columns.Count - 1
            Dim c = Columns(i)
            If (c.Kind = ColKind.Text OrElse c.Kind = ColKind.Binary) AndAlso c.Size > 0 Then
                For Each r In Rows
                    Dim v = r(i)
                    Dim l = If(TypeOf v Is String, CStr(v).Length, If(TypeOf v Is Byte(), DirectCast(v, Byte()).Length, 0))
                    ' SQL Server reports a column's declared length as it stands and never widens
                    ' it to fit the values.
                    If l > c.Size Then c.Size = If(l > If(c.Kind = ColKind.Text, 4000, 8000), -1, If(c.Kind = ColKind.Text, 4000, 8000))
                Next
            End If
        Next
        w.Write(CByte(&H81))
        w.Write(CUShort(Columns.Count))
        For Each c In Columns
            ' Every column is flagged nullable, even one declared NOT NULL, which SQL Server would
            ' flag as not nullable.
            w.Write(0)
            ' Nullable; updatability "unknown" (bits 2-3 = 2), which SqlClient reads as writable, so a grid bound to a result can be edited.
            w.Write(CUShort(If(c.Identity, &H15, &H9)))
            Select Case c.Kind
                Case ColKind.Int : w.Write(CByte(&H26)) : w.Write(CByte(c.Size))
                Case ColKind.Bit : w.Write(CByte(&H68)) : w.Write(CByte(1))
                Case ColKind.Float : w.Write(CByte(&H6D)) : w.Write(CByte(c.Size))
                Case ColKind.Money : w.Write(CByte(&H6E)) : w.Write(CByte(8))
                ' A decimal always goes out at the full 17-byte length, whatever its precision,
                ' where SQL Server sends 5, 9, 13 or 17 bytes depending on the precision.
                Case ColKind.Dec : w.Write(CByte(&H6C)) : w.Write(CByte(17)) : w.Write(c.Precision) : w.Write(c.Scale)
                Case ColKind.DateTime : w.Write(CByte(&H6F)) : w.Write(CByte(8))
                Case ColKind.Text
                    ' Char and varchar columns are also described as nvarchar, with the length
                    ' doubled into bytes. SQL Server describes char and varchar with their own
                    ' types and single-byte lengths.
                    w.Write(CByte(&HE7)) : w.Write(CUShort(If(c.Size < 0, &HFFFF, c.Size * 2))) : w.Write(TokenWriter.Collation)
                Case ColKind.Binary : w.Write(CByte(&HA5)) : w.Write(CUShort(If(c.Size < 0, &HFFFF, c.Size)))
                Case ColKind.Guid : w.Write(CByte(&H24)) : w.Write(CByte(16))
            End Select
            t.BVarchar(c.Name)
        Next
        For Each r In Rows
            w.Write(CByte(&HD1))
            For i = 0 To Columns.Count - 1
                WriteValue(w, Columns(i), r(i))
            Next
        Next
    End Sub

    Private Shared Sub WriteValue(w As IO.BinaryWriter, c As Column, v As Object)
        Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
        Select Case c.Kind
            Case ColKind.Text, ColKind.Binary
                Dim b As Byte() = Nothing
                If Not isNull Then
                    If c.Kind = ColKind.Text Then
                        b = Encoding.Unicode.GetBytes(AsText(v))
                    ElseIf TypeOf v Is Byte() Then
                        b = DirectCast(v, Byte())
                    Else
                        b = Encoding.Default.GetBytes(AsText(v))
                    End If
                End If
                If c.Size < 0 Then
                    If b Is Nothing Then w.Write(ULong.MaxValue) : Return
                    w.Write(CULng(b.Length))
                    If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                    w.Write(0)
                Else
                    If b Is Nothing Then w.Write(UShort.MaxValue) : Return
                    w.Write(CUShort(b.Length)) : w.Write(b)
                End If
                Return
        End Select
        If isNull Then w.Write(CByte(0)) : Return
        Try
            Select Case c.Kind
                Case ColKind.Int
                    Dim l = Convert.ToInt64(If(TypeOf v Is String, Val(v), v), CultureInfo.InvariantCulture)
                    w.Write(CByte(c.Size))
                    Select Case c.Size
                        ' A tinyint value outside 0 to 255 keeps only its low byte here, so 300
                        ' goes out as 44, where SQL Server raises an overflow error.
                        Case 1 : w.Write(CByte(l And &HFF))
                        Case 2 : w.Write(CShort(l))
                        Case 4 : w.Write(CInt(l))
                        Case Else : w.Write(l)
                    End Select
                Case ColKind.Bit
                    w.Write(CByte(1)) : w.Write(If(Funcs.ToDouble(v) <> 0, CByte(1), CByte(0)))
                Case ColKind.Float
                    Dim d = Funcs.ToDouble(v)
                    If c.Size = 4 Then w.Write(CByte(4)) : w.Write(CSng(d)) Else w.Write(CByte(8)) : w.Write(d)
                Case ColKind.Money
                    Dim m = CLng(Math.Round(Funcs.ToDecimal(v) * 10000D))
                    w.Write(CByte(8)) : w.Write(CInt(m >> 32)) : w.Write(CUInt(m And &HFFFFFFFFL))
                Case ColKind.Dec
                    Dim m = Math.Round(Funcs.ToDecimal(v), c.Scale)
                    w.Write(CByte(17)) : w.Write(If(m < 0, CByte(0), CByte(1)))
                    Dim bits = Decimal.GetBits(Decimal.Truncate(Math.Abs(m) * CDec(10 ^ c.Scale)))
                    w.Write(bits(0)) : w.Write(bits(1)) : w.Write(bits(2)) : w.Write(0)
                Case ColKind.DateTime
                    Dim d = Funcs.ToDate(v)
                    Dim days = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                    Dim ticks = CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                    If ticks >= 25920000UI Then days += 1 : ticks = 0
                    w.Write(CByte(8)) : w.Write(days) : w.Write(ticks)
                Case ColKind.Guid
                    w.Write(CByte(16)) : w.Write(New Guid(AsText(v)).ToByteArray())
            End Select
        Catch ex As Exception When TypeOf ex IsNot IO.IOException
            Throw New SqlError(8114, "Error converting data type to " & c.Kind.ToString().ToLowerInvariant() & ": " & AsText(v))
        End Try
    End Sub

    Public Shared Function AsText(v As Object) As String
        If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
        If TypeOf v Is Byte() Then Return Encoding.Default.GetString(DirectCast(v, Byte()))
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function
End Class

''' An error that goes back to the client as a TDS ERROR token.
Public Class SqlError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class
