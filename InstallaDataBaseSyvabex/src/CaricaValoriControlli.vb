''' <summary>
''' Reads single values and lookup lists from SQL Server for the installer's forms. CaricaCBT opens
''' its own SqlClient connection through the shared ModuliUniversali.cs field, fills a DataTable and
''' binds it to a combo-like control. The other functions build a SELECT text from table, column and
''' key names, open an ADODB recordset on the shared ModuliUniversali.cn connection (cnn for
''' CaricaValoreLocal), and return the first column of the first row or a default. Those shared
''' ADODB connections must be usable before the calls, and none of these functions closes them.
''' </summary>
Module CaricaValoriControlli
    ''' <summary>
    ''' Combo is late-bound, so any control exposing DataSource, DisplayMember, ValueMember and Text
    ''' works; S_Query must return the columns named by NomeDes (shown text) and NomeId (stored
    ''' value).
    ''' </summary>
    Sub CaricaCBT(ByVal Combo As Object, ByVal S_Query As String, ByVal NomeDes As String, ByVal NomeId As String, ByVal NomeDbT As String)
        ' MODULO PER CARICARE COMBO BOX ' 
        On Error GoTo EOFError
        Dim CSS As New ADODB.Connection
        ' A previous connection held in the shared field is closed first, because the field is
        ' reassigned to a new connection for database NomeDbT on the same server.
        If Not ModuliUniversali.cs Is Nothing Then
            ModuliUniversali.cs.Close()
        End If
        ' Trusted_Connection means SqlClient uses Windows authentication of the running user, so
        ' no user name or password is sent.
        ModuliUniversali.StringaCs = "Server=" & ApriDbSede.Nome_Server & ";database=" & NomeDbT & ";Trusted_Connection = yes"
        ModuliUniversali.cs = New System.Data.SqlClient.SqlConnection(ModuliUniversali.StringaCs)
        ModuliUniversali.cs.Open()
        'apro il secondo Db

        Dim Dt_GenericoLocale As New System.Data.DataTable
        Dt_GenericoLocale = New System.Data.DataTable

        Dim sql_Locale_dove As New SqlClient.SqlCommand(S_Query, ModuliUniversali.cs)
        Dim da_Locale_Dove As New System.Data.SqlClient.SqlDataAdapter(sql_Locale_dove)

        Dt_GenericoLocale.Clear()
        ' Load reads the whole result into the table, which stays filled after the connection is
        ' closed below, so the binding keeps working.
        Dt_GenericoLocale.Load(sql_Locale_dove.ExecuteReader)
        Combo.DataSource = Dt_GenericoLocale

        Combo.DisplayMember = NomeDes
        Combo.ValueMember = NomeId
        ModuliUniversali.cs.Close()
        ' Binding selects the first row; clearing Text afterwards leaves the box showing no
        ' choice.
        Combo.text = ""
        Exit Sub
EOFError:
        ' Any failure shows the message and leaves the combo as it was at that point.
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row matching Codice = Campo as text, or "" when a
    ''' guard exits, no row matches, or the query fails.
    ''' </summary>
    Function CaricaValore(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Double) As String

        CaricaValore = ""
        Err.Clear()
        If IsNothing.IsNt(Campo) Then Exit Function
        If IsNothing.IsNt(Sorgente) Then Exit Function
        If IsNothing.IsNt(NomeCampo) Then Exit Function
        If IsNothing.IsNt(Codice) Then Exit Function
        Dim Rs_Nuovo As New ADODB.Recordset
        Dim Sql_caricavalore As String
        Dim Rs_caricavalore As ADODB.Recordset

        ' Campo is concatenated as a number; Sorgente "Clienti", NomeCampo "Nome", Codice "Id" and
        ' Campo 12 give " select Nome from Clienti Where Id = 12".
        Sql_caricavalore = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        Rs_caricavalore = Rs_Nuovo
        On Error GoTo EOFError
        ' Uses a keyset cursor with pessimistic locking on the shared ModuliUniversali.cn
        ' connection.
        Rs_caricavalore.Open(Sql_caricavalore, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs_caricavalore.EOF Then
            If Not IsNothing.IsNt(Rs_caricavalore.Fields(0)) Then CaricaValore = Rs_caricavalore.Fields(0).Value
        End If
        Rs_caricavalore.Close()
        Rs_caricavalore = Nothing
        Exit Function
EOFError:
        MsgBox(Err.Description)
        ' Resume Next continues after the failing statement, so the function still reaches its end
        ' and returns the value set so far.
        Resume Next
    End Function

    ''' <summary>
    ''' Same lookup as CaricaValore, except that Campo is not passed to the IsNt guard, so a value
    ''' such as 0 still runs the query, and errors are swallowed without a message.
    ''' </summary>
    Function CaricaValoreZero(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Double) As String

        CaricaValoreZero = ""
        Err.Clear()
        If IsNothing.IsNt(Sorgente) Then Exit Function
        If IsNothing.IsNt(NomeCampo) Then Exit Function
        If IsNothing.IsNt(Codice) Then Exit Function
        Dim Rs_Nuovo As New ADODB.Recordset
        Dim Sql_caricavalore As String
        Dim Rs_caricavalore As ADODB.Recordset

        Sql_caricavalore = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        Rs_caricavalore = Rs_Nuovo
        On Error GoTo EOFError
        Rs_caricavalore.Open(Sql_caricavalore, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs_caricavalore.EOF Then
            If Not IsNothing.IsNt(Rs_caricavalore.Fields(0)) Then CaricaValoreZero = Rs_caricavalore.Fields(0).Value
        End If
        Rs_caricavalore.Close()
        Rs_caricavalore = Nothing
        Exit Function
EOFError:
        Resume Next
    End Function

    ''' <summary>
    ''' Same lookup as CaricaValore, but it runs against the separate ModuliUniversali.cnn
    ''' connection and swallows errors silently.
    ''' </summary>
    Function CaricaValoreLocal(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As Double) As String

        CaricaValoreLocal = ""
        Err.Clear()
        If IsNothing.IsNt(Campo) Then Exit Function
        If IsNothing.IsNt(Sorgente) Then Exit Function
        If IsNothing.IsNt(NomeCampo) Then Exit Function
        If IsNothing.IsNt(Codice) Then Exit Function
        Dim Rs_Nuovo As New ADODB.Recordset
        Dim Sql_caricavalorelocal As String
        Dim Rs_caricavalorelocal As ADODB.Recordset

        ' Covers only the string building; the GoTo handler replaces it before the recordset is
        ' opened.
        On Error Resume Next
        Sql_caricavalorelocal = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " = " & Campo
        Rs_caricavalorelocal = Rs_Nuovo
        On Error GoTo EOFError
        Rs_caricavalorelocal.Open(Sql_caricavalorelocal, ModuliUniversali.cnn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs_caricavalorelocal.EOF Then
            If Not IsNothing.IsNt(Rs_caricavalorelocal.Fields(0)) Then CaricaValoreLocal = Rs_caricavalorelocal.Fields(0).Value
        End If
        Rs_caricavalorelocal.Close()
        Rs_caricavalorelocal = Nothing
        Exit Function
EOFError:
        Resume Next
    End Function

    ''' <summary>
    ''' Prefix lookup returning the first column of the first row whose Codice starts with Campo, or
    ''' "0" when nothing is found or a guard exits.
    ''' </summary>
    Function CaricaLikeValore(ByRef Sorgente As String, ByRef NomeCampo As String, ByRef Codice As String, ByRef Campo As String) As String

        CaricaLikeValore = "0"
        Err.Clear()
        If IsNothing.IsNt(Campo) Then Exit Function
        If IsNothing.IsNt(Sorgente) Then Exit Function
        If IsNothing.IsNt(NomeCampo) Then Exit Function
        If IsNothing.IsNt(Codice) Then Exit Function
        Dim Rs_Nuovo As New ADODB.Recordset
        Dim Sql_caricalikevalore As String
        Dim Rs_caricalikevalore As ADODB.Recordset

        ' Campo goes through Controlla_Likestringa before the % wildcard is appended; if that
        ' returns "AB", the condition reads Codice like 'AB%'.
        Sql_caricalikevalore = " select " & NomeCampo & " from " & Sorgente & " Where " & Codice & " like '" & ModuliUniversali.Controlla_Likestringa(Campo) & "%'"
        Rs_caricalikevalore = Rs_Nuovo
        On Error GoTo EOFError
        Rs_caricalikevalore.Open(Sql_caricalikevalore, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With several matches and no ORDER BY, the server decides which row comes first.
        If Not Rs_caricalikevalore.EOF Then
            If Not IsNothing.IsNt(Rs_caricalikevalore.Fields(0)) Then CaricaLikeValore = Rs_caricalikevalore.Fields(0).Value
        End If
        Rs_caricalikevalore.Close()
        Rs_caricalikevalore = Nothing
        Exit Function
EOFError:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the highest value of NomeCampo in Sorgente as an Integer; 0 when a guard exits, the
    ''' query fails or the field check rejects the value.
    ''' </summary>
    Function F_MaxN(ByRef Sorgente As String, ByRef NomeCampo As String) As Integer

        F_MaxN = 0
        Err.Clear()
        If IsNothing.IsNt(Sorgente) Then Exit Function
        If IsNothing.IsNt(NomeCampo) Then Exit Function

        Dim Rs_CaricaMax As New ADODB.Recordset
        Dim Sql_carica_Max As String
        Dim Rs_carica_Max As ADODB.Recordset

        Sql_carica_Max = " select max(" & NomeCampo & ") as Massimo" & " from " & Sorgente

        Rs_carica_Max = Rs_CaricaMax
        On Error GoTo EOFError
        Rs_carica_Max.Open(Sql_carica_Max, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs_carica_Max.EOF Then
            ' The implicit conversion to Integer rounds a fractional maximum, so 7.6 becomes 8; if
            ' it fails, Resume Next keeps 0.
            If Not IsNothing.IsNt(Rs_carica_Max.Fields(0)) Then F_MaxN = Rs_carica_Max.Fields(0).Value
        End If
        Rs_carica_Max.Close()
        Rs_carica_Max = Nothing
        Exit Function
EOFError:
        Resume Next

    End Function
    ''' <summary>
    ''' Text version of F_MaxN; MAX on a text column compares strings, so "B9" beats "B10".
    ''' </summary>
    Function F_MaxAlfa(ByRef Sorgente As String, ByRef NomeCampo As String) As String

        F_MaxAlfa = ""
        Err.Clear()
        If IsNothing.IsNt(Sorgente) Then Exit Function
        If IsNothing.IsNt(NomeCampo) Then Exit Function

        Dim Rs_CaricaMax As New ADODB.Recordset
        Dim Sql_carica_Max As String
        Dim Rs_carica_Max As ADODB.Recordset

        Sql_carica_Max = " select max(" & NomeCampo & ") as Massimo" & " from " & Sorgente

        Rs_carica_Max = Rs_CaricaMax
        On Error GoTo EOFError
        Rs_carica_Max.Open(Sql_carica_Max, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs_carica_Max.EOF Then
            If Not IsNothing.IsNt(Rs_carica_Max.Fields(0)) Then F_MaxAlfa = Rs_carica_Max.Fields(0).Value
        End If
        Rs_carica_Max.Close()
        Rs_carica_Max = Nothing
        Exit Function
EOFError:
        Resume Next

    End Function
End Module
