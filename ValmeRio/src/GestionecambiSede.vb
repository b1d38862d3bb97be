' Converts foreign-currency amounts to euro by writing a fixed exchange rate into stored
' movements. Two helpers build currency filters from a description pattern. The Applica routines
' each run an UPDATE that divides importoprelievi and importodepositi by the rate. The rows are
' limited to those not Definito or SezIva, dated within a range, after a cutoff date, of one
' currency, and of the current sede or the sedi in ArraySediStati. The Temporanea variants write
' to a per-machine working table; the direttoNew variants write to partitadoppia, advance the
' Cambi progress bars and then call ControllaQuadratura.
Imports adodb
Imports System.Math
Imports System.Globalization

Module GestionecambiSede
    ''' <summary>
    ''' Loop counter used by both sede loops in Applica_direttoNewStato; being module-level, its
    ''' value persists between calls.
    ''' </summary>
    Dim ii As Integer
    ''' <summary>
    ''' Returns an OR chain such as " idValuta = 5 or idValuta = 7 " for each currency, other than
    ''' id 1001, whose descrizione matches the LIKE pattern in C_Valuta and that belongs to sede 1
    ''' or to the current Id_sede.
    ''' </summary>
    Private Function StringaValuta(ByRef C_Valuta As String) As String
        Dim i As New ADODB.Recordset
        Dim sql As String
        StringaValuta = ""
        StringaValuta = StringaValuta & " idValuta = "
        sql = " select * from valute where not id = 1001 and (idsede = 1 or idsede = " & Id_sede
        ' Single quotes are doubled so a description with an apostrophe stays inside the SQL
        ' literal; LIKE wildcards in C_Valuta still work as patterns.
        sql = sql & ") and descrizione like '" & Replace(C_Valuta, "'", "''") & "'"
        With i
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            While .EOF = False
                ' Example: ids 5 and 7 build " idValuta = 5 or idValuta = 7 or idValuta = ", which
                ' the trim below shortens to end after the 7.
                StringaValuta = StringaValuta & .Fields("id").Value & " or idValuta = "
                .MoveNext()
            End While
            .Close()
        End With
        ' Every id appends " or idValuta = ". Cutting 14 characters removes the last one and
        ' leaves a trailing space, so the result can go straight into a WHERE clause.
        ' With no matching currency the filter matches no row.
        If Len(StringaValuta) > 14 Then
            StringaValuta = Left(StringaValuta, Len(StringaValuta) - 14)
        Else
            StringaValuta = " 1 = 0 "
        End If
    End Function

    ''' <summary>
    ''' Builds a descrizione LIKE predicate directly from the pattern, with quotes doubled, instead
    ''' of resolving currency ids as StringaValuta does.
    ''' </summary>
    Private Function StringaValutaStato(ByRef C_Valuta As String) As String
        StringaValutaStato = " descrizione like '" & Replace(C_Valuta, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Recomputes euro amounts in this machine's working table with a fixed rate for one currency
    ''' and the current sede; here C_Valuta is a currency id, not a pattern.
    ''' </summary>
    Private Sub Applica_Temporanea(ByRef C_Valuta As Double, ByRef Inizio As Date, ByRef Fine As Date, ByRef Tasso As Decimal, ByRef Option5 As Boolean, ByRef DataF As Integer)
        ' Any error in building or running the update is passed on to the caller.
        On Error GoTo 0
        Dim Ta As String
        ' Each PC gets its own table, named from NomePc after it passes through Controlla_stringa.
        Ta = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = " update " & Ta & " set  "
        ' The rate is scaled to millionths and written with the invariant culture so the SQL text
        ' has a dot as decimal separator. For Tasso 1.2345 the divisor is 1234500, and
        ' importoprelievi 100 becomes round(100000000/1234500, 2) = 81.00.
        sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & CDec(Tasso * 1000000).ToString(CultureInfo.InvariantCulture) & ", 2),"
        sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & CDec(Tasso * 1000000).ToString(CultureInfo.InvariantCulture) & ", 2)"
        ' tassocambio is stored at two decimals: 1234500/1000000 rounds to 1.23.
        sql = sql & vbCrLf & ", tassocambio = round( " & CDec(Tasso * 1000000).ToString(CultureInfo.InvariantCulture) & "/1000000, 2)"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( "
        ' DataF = 1 takes precedence over Option5 in choosing which date column is compared with
        ' the range.
        If DataF = 1 Then
            sql = sql & vbCrLf & " datafattura "
        ElseIf Option5 Then
            sql = sql & vbCrLf & " DataReport "
        Else
            sql = sql & vbCrLf & " DataTransazione "
        End If
        sql = sql & vbCrLf & " between " & StringaData(Inizio)
        sql = sql & vbCrLf & " AND " & StringaData(Fine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " and ("
        ' Whatever column was chosen above, DataTransazione must also be after the date from
        ' LaDataDef, so rows up to that date are left unchanged.
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & LaDataDef()
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & "( idValuta= " & C_Valuta & ")"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " Idsedecompetenza = " & CStr(Id_sede) & ")"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Same update as Applica_Temporanea, but the currency id comes from the current row of rrcd10
    ''' instead of C_Valuta, so that recordset must be positioned on a record when this runs; the
    ''' cutoff uses DataDef rather than LaDataDef().
    ''' </summary>
    Private Sub Applica_TemporaneaStato(ByRef C_Valuta As Double, ByRef Inizio As Date, ByRef Fine As Date, ByRef Tasso As Decimal, ByRef Option5 As Boolean, ByRef DataF As Integer)
        On Error GoTo 0
        Dim Ta As String
        Ta = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = " update " & Ta & " set  "
        sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & CStr(CDec(Tasso * 1000000)) & ", 2),"
        sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & CStr(CDec(Tasso * 1000000)) & ", 2)"
        sql = sql & vbCrLf & ", tassocambio = round( " & CStr(Tasso * 1000000) & "/1000000, 2)"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( "
        If DataF = 1 Then
            sql = sql & vbCrLf & " datafattura "
        ElseIf Option5 Then
            sql = sql & vbCrLf & " DataReport "
        Else
            sql = sql & vbCrLf & " DataTransazione "
        End If
        sql = sql & vbCrLf & " between " & StringaData(Inizio)
        sql = sql & vbCrLf & " AND " & StringaData(Fine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & DataDef
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idValuta =" & rrcd10.Fields("IdValuta").Value
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " Idsedecompetenza = " & CStr(Id_sede) & ")"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Applies a fixed rate to partitadoppia for one currency across the sedi listed in
    ''' ArraySediStati, then derives the effective rate per row and checks balances with
    ''' ControllaQuadratura.
    ''' </summary>
    Private Sub Applica_direttoNewStato(ByRef C_Valuta As Double, ByRef TassoCalcolato As Decimal, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Option5 As Boolean, ByRef DataF As Integer)
        Dim NomeTabella As String
        NomeTabella = "cambidiretti"
        ' Progress bars are reset only on forms that IsLd reports as loaded, so the routine can
        ' run when those forms are closed.
        If IsLd(NomeTabella) Then CambiDiretti.ProgressBar1.Value = 0
        NomeTabella = "cambi"
        If IsLd(NomeTabella) Then Cambi.ProgressBar1.Value = 0
        Passo_attuale = 0
        ' The fallback rate of 1 copies the original amounts into the euro columns, rounded to two
        ' places.
        If IsNothing.IsNt(TassoCalcolato) Then
            TassoCalcolato = 1
        End If
        sql = " update partitadoppia set  "
        ' Int truncates the scaled rate to whole millionths: 1.23456789 becomes 1234567, so digits
        ' past the sixth decimal are dropped before dividing.
        sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & CStr(Int(CDec(TassoCalcolato * 1000000))) & ", 2),"
        sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & CStr(Int(CDec(TassoCalcolato * 1000000))) & ", 2)"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( "
        If DataF = 1 Then
            sql = sql & vbCrLf & " datafattura "
        ElseIf Option5 Then
            sql = sql & vbCrLf & " DataReport "
        Else
            sql = sql & vbCrLf & " DataTransazione "
        End If
        sql = sql & vbCrLf & " between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & DataDef
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & "(idValuta=" & C_Valuta & ")"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and ("
        ' Adds one "Idsedecompetenza = n or " term per index from 0 through NumArrS; Left then
        ' strips the final four characters, the trailing " or ", and "))" closes the sede group
        ' and the outer condition.
        For ii = 0 To NumArrS
            sql = sql & vbCrLf & "  Idsedecompetenza = " & CStr(ArraySediStati(ii)) & " or "
        Next
        sql = Left(sql, Len(sql) - 4)
        sql = sql & vbCrLf & "))"
        cn.Execute(sql)

        sql = " update partitadoppia set  "
        ' A second pass derives tassocambio from the amounts just written, at six decimals: 100
        ' over 81.00 gives 1.234568. Rows whose euro sum is zero or null are excluded so the
        ' division is not by zero.
        sql = sql & vbCrLf & " tassocambio =round((importoprelievi +importodepositi)/ (europrelievi +eurodepositi), 6)"
        sql = sql & vbCrLf & " where not (europrelievi +eurodepositi) = 0 and not (europrelievi +eurodepositi) is null and "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( "
        If DataF = 1 Then
            sql = sql & vbCrLf & " datafattura "
        ElseIf Option5 Then
            sql = sql & vbCrLf & " DataReport "
        Else
            sql = sql & vbCrLf & " DataTransazione "
        End If
        sql = sql & vbCrLf & " between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & DataDef
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & "(idValuta=" & C_Valuta & ")"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and ("
        For ii = 0 To NumArrS
            sql = sql & vbCrLf & "  Idsedecompetenza = " & CStr(ArraySediStati(ii)) & " or "
        Next
        sql = Left(sql, Len(sql) - 4)
        sql = sql & vbCrLf & "))"
        cn.Execute(sql)
        ' Passo_attuale advances by Passi and is reset to 0 when it would pass a bar's Maximum, so
        ' Value is not set above that limit.
        Passo_attuale = Passo_attuale + Passi
        NomeTabella = "cambi"
        If IsLd(NomeTabella) Then
            If Passo_attuale > Cambi.ProgressBar1.Maximum Then Passo_attuale = 0
            Cambi.ProgressBar1.Value = CInt(Passo_attuale)
        End If
        NomeTabella = "cambi_applica"
        If IsLd(NomeTabella) Then
            If Passo_attuale > Cambi_applica.ProgressBar1.Maximum Then Passo_attuale = 0
            Cambi_applica.ProgressBar1.Value = CInt(Passo_attuale)
        End If
        ' Zero is passed as the sede here, while Applica_direttoNewSede passes Id_sede.
        Call ControllaQuadratura(DataInizio, DataFine, 0, 0, C_Valuta, Option5, 0, 0)
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Applies a fixed rate to partitadoppia for one currency and only the current Id_sede. It
    ''' stores the two-decimal rate directly instead of deriving it from the amounts, then checks
    ''' balances for that sede.
    ''' </summary>
    Private Sub Applica_direttoNewSede(ByRef C_Valuta As Double, ByRef TassoCalcolato As Decimal, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Option5 As Boolean, ByRef DataF As Integer)
        Dim NomeTabella As String
        NomeTabella = "cambidiretti"
        If IsLd(NomeTabella) Then CambiDiretti.ProgressBar1.Value = 0
        NomeTabella = "cambi"
        If IsLd(NomeTabella) Then Cambi.ProgressBar1.Value = 0
        Passo_attuale = 0
        If IsNothing.IsNt(TassoCalcolato) Then
            TassoCalcolato = 1
        End If
        sql = " update partitadoppia set  "
        sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & CStr(Int(CDec(TassoCalcolato * 1000000))) & ", 2),"
        sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & CStr(Int(CDec(TassoCalcolato * 1000000))) & ", 2)"
        ' The stored rate uses the same truncated millionths as the divisor, so 1.23456789 is
        ' written as round(1234567/1000000, 2) = 1.23.
        sql = sql & vbCrLf & ", tassocambio = round(" & CStr(Int(CDec(TassoCalcolato * 1000000))) & "/1000000, 2)"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( "
        If DataF = 1 Then
            sql = sql & vbCrLf & " datafattura "
        ElseIf Option5 Then
            sql = sql & vbCrLf & " DataReport "
        Else
            sql = sql & vbCrLf & " DataTransazione "
        End If
        sql = sql & vbCrLf & " between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & LaDataDef()
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & "( idValuta= " & C_Valuta & ")"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " Idsedecompetenza = " & CStr(Id_sede)
        ' This parenthesis closes the group opened after where, so every condition above is ANDed
        ' into one filter.
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        Passo_attuale = Passo_attuale + Passi
        NomeTabella = "cambi"
        If IsLd(NomeTabella) Then
            If Passo_attuale > Cambi.ProgressBar1.Maximum Then Passo_attuale = 0
            Cambi.ProgressBar1.Value = CInt(Passo_attuale)
        End If
        NomeTabella = "cambi_applica"
        If IsLd(NomeTabella) Then
            If Passo_attuale > Cambi_applica.ProgressBar1.Maximum Then Passo_attuale = 0
            Cambi_applica.ProgressBar1.Value = CInt(Passo_attuale)
        End If
        Call ControllaQuadratura(DataInizio, DataFine, Id_sede, 0, C_Valuta, Option5, 0, 0)
        On Error Resume Next
    End Sub
End Module
