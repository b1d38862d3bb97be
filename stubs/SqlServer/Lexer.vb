' Stand-in for Microsoft SQL Server: the tokens of a T-SQL batch.
Imports System.Text

Public Enum TK
    Word      ' keyword or plain name
    Name      ' [bracketed] or "quoted" name
    Str       ' 'string' or N'string'
    Num
    Var       ' @name, @@name
    Op
End Enum

Public Class Tok
    Public Kind As TK
    Public Text As String      ' the value: a name without brackets, a string without quotes
    Public Sub New(kind As TK, text As String)
        Me.Kind = kind
        Me.Text = text
    End Sub
    Public ReadOnly Property Up As String
        Get
            Return If(Kind = TK.Word, Text.ToUpperInvariant(), "")
        End Get
    End Property
    Public Function Is_(ParamArray words() As String) As Boolean
        If Kind <> TK.Word Then Return False
        Dim u = Up
        For Each w In words
            If u = w Then Return True
        Next
        Return False
    End Function
    Public Function IsOp(s As String) As Boolean
        Return Kind = TK.Op AndAlso Text = s
    End Function
    Public ReadOnly Property IsName As Boolean
        Get
            Return Kind = TK.Name OrElse Kind = TK.Word
        End Get
    End Property
    ''' The token as SQLite reads it.
    Public Function Sql() As String
        Select Case Kind
            Case TK.Name : Return "[" & Text & "]"
            Case TK.Str : Return "'" & Text.Replace("'", "''") & "'"
            Case TK.Var : Return "@" & Text.TrimStart("@"c).ToLowerInvariant().Replace("@", "_")
            Case Else : Return Text
        End Select
    End Function
    Public Overrides Function ToString() As String
        Return Sql()
    End Function
End Class

Public Module Lexer
    Public Function Tokenize(sql As String) As List(Of Tok)
        Dim r As New List(Of Tok)
        Dim i = 0, n = sql.Length
        While i < n
            Dim c = sql(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim depth = 0
                Do
                    If i + 1 < n AndAlso sql(i) = "/"c AndAlso sql(i + 1) = "*"c Then
                        depth += 1 : i += 2
                    ElseIf i + 1 < n AndAlso sql(i) = "*"c AndAlso sql(i + 1) = "/"c Then
                        depth -= 1 : i += 2
                    Else
                        i += 1
                    End If
                Loop While depth > 0 AndAlso i < n
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                r.Add(New Tok(TK.Str, Quoted(sql, i, "'"c)))
            ElseIf c = "["c Then
                Dim j = sql.IndexOf("]"c, i + 1)
                While j >= 0 AndAlso j + 1 < n AndAlso sql(j + 1) = "]"c
                    j = sql.IndexOf("]"c, j + 2)
                End While
                If j < 0 Then j = n
                ' SQL Server ignores a name's trailing blanks when it compares names: [Id ] is the column Id.
                r.Add(New Tok(TK.Name, sql.Substring(i + 1, Math.Max(0, Math.Min(j, n) - i - 1)).Replace("]]", "]").TrimEnd(" "c)))
                i = j + 1
            ElseIf c = """"c Then
                ' Double quotes always make a name here, whereas SQL Server reads "text" as a
                ' string when QUOTED_IDENTIFIER is OFF.
                r.Add(New Tok(TK.Name, Quoted(sql, i, """"c)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                Dim j = i
                If c = "0"c AndAlso i + 1 < n AndAlso (sql(i + 1) = "x"c OrElse sql(i + 1) = "X"c) Then
                    j += 2
                    While j < n AndAlso Uri.IsHexDigit(sql(j)) : j += 1 : End While
                    r.Add(New Tok(TK.Num, "X'" & sql.Substring(i + 2, j - i - 2) & "'"))
                Else
                    While j < n AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c) : j += 1 : End While
                    If j < n AndAlso (sql(j) = "e"c OrElse sql(j) = "E"c) AndAlso j + 1 < n AndAlso (Char.IsDigit(sql(j + 1)) OrElse sql(j + 1) = "-"c OrElse sql(j + 1) = "+"c) Then
                        j += 2
                        While j < n AndAlso Char.IsDigit(sql(j)) : j += 1 : End While
                    End If
                    r.Add(New Tok(TK.Num, sql.Substring(i, j - i)))
                End If
                i = j
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "@"c Then
                Dim j = i + 1
                While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "#"c OrElse sql(j) = "@"c OrElse sql(j) = "$"c)
                    j += 1
                End While
                Dim w = sql.Substring(i, j - i)
                If c = "@"c Then
                    r.Add(New Tok(TK.Var, w))
                ElseIf c = "#"c Then
                    r.Add(New Tok(TK.Name, w))
                Else
                    r.Add(New Tok(TK.Word, w))
                End If
                i = j
            Else
                Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "!<" OrElse two = "!>" OrElse two = "||" Then
                    r.Add(New Tok(TK.Op, two)) : i += 2
                Else
                    r.Add(New Tok(TK.Op, c.ToString())) : i += 1
                End If
            End If
        End While
        Return r
    End Function

    Private Function Quoted(sql As String, ByRef i As Integer, q As Char) As String
        Dim sb As New StringBuilder
        i += 1
        While i < sql.Length
            If sql(i) = q Then
                If i + 1 < sql.Length AndAlso sql(i + 1) = q Then
                    sb.Append(q) : i += 2
                Else
                    i += 1 : Return sb.ToString()
                End If
            Else
                sb.Append(sql(i)) : i += 1
            End If
        End While
        ' An unclosed quote gives back the text read so far, whereas SQL Server reports an
        ' unclosed quotation mark.
        Return sb.ToString()
    End Function

    ''' The SQLite text of tokens.
    Public Function Join(toks As IEnumerable(Of Tok)) As String
        Dim sb As New StringBuilder
        For Each t In toks
            If sb.Length > 0 Then sb.Append(" "c)
            sb.Append(t.Sql())
        Next
        Return sb.ToString()
    End Function

    ''' Index of the parenthesis that closes the one at i.
    Public Function Close(toks As List(Of Tok), i As Integer) As Integer
        Dim d = 0
        For j = i To toks.Count - 1
            If toks(j).IsOp("(") Then d += 1
            If toks(j).IsOp(")") Then
                d -= 1
                If d = 0 Then Return j
            End If
        Next
        Throw New SqlError(102, "Incorrect syntax: missing ')'.")
    End Function

    ''' Splits tokens at top-level commas.
    Public Function SplitCommas(toks As List(Of Tok)) As List(Of List(Of Tok))
        Dim r As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim d = 0
        For Each t In toks
            If t.IsOp("(") Then d += 1
            If t.IsOp(")") Then d -= 1
            If d = 0 AndAlso t.IsOp(",") Then
                r.Add(cur) : cur = New List(Of Tok)
            Else
                cur.Add(t)
            End If
        Next
        If cur.Count > 0 OrElse r.Count > 0 Then r.Add(cur)
        Return r
    End Function

    ''' Index of the first top-level word among words, from start; -1 if none.
    Public Function FindTop(toks As List(Of Tok), start As Integer, ParamArray words() As String) As Integer
        Dim d = 0
        For j = start To toks.Count - 1
            Dim t = toks(j)
            If t.IsOp("(") Then d += 1
            If t.IsOp(")") Then d -= 1
            If d = 0 AndAlso t.Is_(words) Then Return j
        Next
        Return -1
    End Function
End Module
