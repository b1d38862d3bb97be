' Converts amounts between a currency and the euro using rates read from the CambiUIC or
' CambiInfoEuro tables, and recalculates the tassocambio column of Partitadoppia.
' AggiornaTassoCambioNB runs five SQL updates on Partitadoppia in a fixed order, each narrowed by
' the same optional sede and project filters. Cambio, CambioUIC and T_Cambio each query for the
' latest rate starting on or before a date. They read it through the shared rrcd30 recordset and
' cn connection, so each closes the recordset before returning, ready for the next look-up. When
' S_EsegueCinque is set, each of the three delegates to its counterpart ending in 5, which
' computes through TassoUn instead of the tables.
Imports System.Math
Imports ADODB
Module CambiUtilizza
    ''' <summary>
    ''' Aggiorna il tasso per NonBilancio
    ''' </summary>
    ''' <param name="C_progetto"> il progetto per la quale fare la richiesta, 
    ''' se e' 0 verra' considerato tutto il database</param>
    ''' <param name="C_sede">codice della sede, se e' 0 verra' considerato
    ''' tutta l'ong, altrimenti solo la sede considerata</param>
    Public Sub AggiornaTassoCambioNB(ByVal C_progetto As Double, ByVal C_sede As Double)

        ' Step one of five, which must run in order. It stores in tassocambio the sum of
        ' importodepositi over all rows sharing the row's Numerotransazione and idSede, but only
        ' where that group's DareRendiconto sum is not zero. Step two then divides this value, so
        ' the two steps belong together: running step two alone would divide an already finished
        ' rate again.
        sql = " Update Partitadoppia set tassocambio=(SELECT (SUM(B.importodepositi)) FROM Partitadoppia B where Numerotransazione = partitadoppia.numeroTransazione And idSede = Partitadoppia.idsede )"
        sql = sql & vbCrLf & "WHERE NOT (SELECT (SUM(B.DareRendiconto)) FROM Partitadoppia B where Numerotransazione = partitadoppia.numeroTransazione And idSede = Partitadoppia.idsede ) =0"

        ' The sede and project filters are appended to the end of the text, so they narrow the
        ' outer WHERE. InStr finds the lowercase "where" inside the subquery, so in this statement
        ' and the next three the filter always joins with " And ". Only the rounding statement,
        ' which has no "where", gets one added, by whichever filter is applied first.
        If IsNt(C_sede) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANT1
            End If
            sql = sql & vbCrLf & " And "
AVANT1:
            ' A row matches the sede when either IdSedeCompetenza or idsedeamm equals C_sede, and
            ' the parentheses keep that Or from mixing with the other conditions.
            sql = sql & vbCrLf & "  ( IdSedeCompetenza = " & C_sede
            sql = sql & " Or idsedeamm = " & C_sede & ")"

        End If
        If IsNt(C_progetto) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANT
            End If
            sql = sql & vbCrLf & " And "

AVANT:
            ' When S_Unione is set, Stringa_Unione is inserted before the closing parenthesis, so
            ' whatever it adds stays inside the project condition.
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & C_progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & "  )"
        End If

        EseguiSqlComm(sql)

        sql = "Update Partitadoppia set tassocambio= "
        ' Example: a transaction whose rows total 1500 in importodepositi and 1000 in
        ' DareRendiconto holds 1500 after step one, and this divides it to 1.5. The same non-zero
        ' guard keeps the division away from a zero sum.
        sql = sql & vbCrLf & "tassocambio/(SELECT (SUM(B.DareRendiconto)) FROM Partitadoppia B where Numerotransazione = partitadoppia.numeroTransazione And idSede = Partitadoppia.idsede )"
        sql = sql & vbCrLf & vbTab & vbTab & "WHERE Not (SELECT (SUM(B.DareRendiconto)) FROM Partitadoppia B where Numerotransazione = partitadoppia.numeroTransazione And idSede = Partitadoppia.idsede ) =0"

        If IsNt(C_sede) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANT1U
            End If
            sql = sql & vbCrLf & " And "
AVANT1U:
            sql = sql & vbCrLf & "  ( IdSedeCompetenza = " & C_sede
            sql = sql & " Or idsedeamm = " & C_sede & ")"

        End If

        If IsNt(C_progetto) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANTU
            End If
            sql = sql & vbCrLf & " And "
AVANTU:
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & C_progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & "  )"

        End If

        EseguiSqlComm(sql)

        ' Groups whose DareRendiconto sum is zero were skipped by both steps above and still hold
        ' their old rate; this sets them to 0.
        sql = "  Update Partitadoppia Set tassocambio=0 "
        sql = sql & vbCrLf & "WHERE (Select (SUM(B.DareRendiconto)) FROM Partitadoppia B where Numerotransazione = partitadoppia.numeroTransazione And idSede = Partitadoppia.idsede ) =0"

        If IsNt(C_sede) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANT1EU
            End If
            sql = sql & vbCrLf & " And "
AVANT1EU:
            sql = sql & vbCrLf & "  ( IdSedeCompetenza = " & C_sede
            sql = sql & " Or idsedeamm = " & C_sede & ")"

        End If

        If IsNt(C_progetto) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANTEU
            End If
            sql = sql & vbCrLf & " And "
AVANTEU:
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & C_progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & "  )"
        End If

        EseguiSqlComm(sql)

        sql = "  Update Partitadoppia Set tassocambio=0 "
        sql = sql & vbCrLf & "WHERE (Select (SUM(B.DareRendiconto)) FROM Partitadoppia B where Numerotransazione = partitadoppia.numeroTransazione And idSede = Partitadoppia.idsede ) =0"

        If IsNt(C_sede) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANT2EU
            End If
            sql = sql & vbCrLf & " And "
AVANT2EU:
            sql = sql & vbCrLf & "  ( IdSedeCompetenza = " & C_sede
            sql = sql & " Or idsedeamm = " & C_sede & ")"

        End If

        If IsNt(C_progetto) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANT2EOU
            End If
            sql = sql & vbCrLf & " And "
AVANT2EOU:
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & C_progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & "  )"
        End If

        EseguiSqlComm(sql)

        ' Rounds each rate in the filtered rows to four decimals, so 1.23456 becomes 1.2346. With
        ' neither filter applied, the whole table is rounded.
        sql = " Update Partitadoppia Set tassocambio=Round(tassocambio, 4)"
        If IsNt(C_sede) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANT3
            End If
            sql = sql & vbCrLf & " And "
AVANT3:
            sql = sql & vbCrLf & "  ( IdSedeCompetenza = " & C_sede
            sql = sql & " Or idsedeamm = " & C_sede & ")"

        End If
        If IsNt(C_progetto) = False Then
            Dim VT As Integer
            VT = InStr(1, sql, "where")
            If VT <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo AVANT3O
            End If
            sql = sql & vbCrLf & " And "
AVANT3O:
            sql = sql & vbCrLf & "  (idprogettorendiconto = " & C_progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & "  )"

        End If
        EseguiSqlComm(sql)

    End Sub

    ''' <summary>
    ''' Converts importo from IsoVal to euro. When S_EsegueCinque is set, it hands off to Cambio5.
    ''' Otherwise it returns 0 for a missing currency, an invalid date or no rate row, and returns
    ''' importo unchanged for euro.
    ''' </summary>
    Public Function Cambio(ByRef IsoVal As String, ByRef importo As Double, ByVal iddate As Object) As Decimal
        If S_EsegueCinque Then
            Return Cambio5(IsoVal, importo, iddate)
        End If

        Cambio = 0
        If IsNt(IsoVal) Then
            Exit Function
        End If
        Dim ValoreCambio As Decimal
        ' LCase plus a pattern with no wildcards makes this a case-insensitive exact match on
        ' "euro".
        If LCase(IsoVal) Like "euro" Then
            Cambio = importo
            Exit Function
        End If

        Dim datat As Date

        If IsDate(iddate) = False Or IsNt(iddate) = True Then
            Exit Function
        End If
        ' Rates are looked up by month: any day is moved to the first of its month, so 2 March and
        ' 17 March use the same rate.
        datat = DateSerial(Year(iddate), Month(iddate), 1)

        sql = "Select * from   "

        ' F_UsaUic decides which table is read; both are read through the same Tasso column.
        If F_UsaUic() = True Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

        sql = sql & vbCrLf & " where ("

        sql = sql & vbCrLf & " (inizio <=" & StringaData(datat) & ")"
        sql = sql & vbCrLf & ") And "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " isoValuta Like '" & Replace(IsoVal, "'", "''") & "' )"
        ' Sorting by Inizio descending puts the most recent rate starting on or before the date in
        ' the first row, which is the only row read.
        sql = sql & vbCrLf & " ORDER BY Inizio desc"

        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset _
                    , LockTypeEnum.adLockPessimistic, -1)

        ' The handler is set only after Open, so an error while opening the recordset is not
        ' handled here. Errors after this point show a message box, and Resume Next continues with
        ' the following statement.
        On Error GoTo errore
        If rrcd30.EOF = True Or rrcd30.BOF = True Then
            Cambio = 0
            rrcd30.Close()
            Exit Function
        End If
        Dim VAR As Double
        VAR = CType(rrcd30.Fields(FieldsNameInfoeuro.tasso).Value, Double)
        If IsNt(VAR) = False Then
            ValoreCambio = CDec(VAR * 1000000)
        End If

        If IsNt(ValoreCambio) = True Then
            Cambio = 0
        Else
            ' The rate is scaled up by 1,000,000 and the quotient multiplied back, so the result
            ' is importo divided by the rate. For example, importo 150 with Tasso 1.5 gives 150 /
            ' 1,500,000 * 1,000,000 = 100.00.
            Cambio = Math.Round(CDec(CDec(importo) / CDec(ValoreCambio) * 1000000), 2)
        End If

        rrcd30.Close()

        Exit Function
errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Funzione utilizzata dalla maschera Documenti
    ''' </summary>
    Public Function CambioUIC(ByRef IsoVal As String, ByRef importo As Double, ByVal iddate As Object) As Decimal
        ' Same conversion as Cambio, but it always reads CambiUIC and uses iddate as given instead
        ' of the first of its month, so a rate starting mid-month applies from its own day.
        If S_EsegueCinque Then
            Return Cambio5UIC(IsoVal, importo, iddate)
        End If

        CambioUIC = 0
        If IsNt(IsoVal) Then
            Exit Function
        End If
        Dim ValoreCambio As Decimal
        If LCase(IsoVal) Like "euro" Then
            CambioUIC = importo
            Exit Function
        End If

        Dim datat As Date

        If IsDate(iddate) = False Or IsNt(iddate) = True Then
            Exit Function
        End If
        datat = iddate

        sql = "select * from   "

        sql = sql & vbCrLf & " CambiUIC  "
        sql = sql & vbCrLf & " where ("

        sql = sql & vbCrLf & " (inizio <=" & StringaData(datat) & ")"
        sql = sql & vbCrLf & ") AND "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " isoValuta like '" & Replace(IsoVal, "'", "''") & "' )"
        sql = sql & vbCrLf & " ORDER BY Inizio desc"

        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset _
                    , LockTypeEnum.adLockPessimistic, -1)

        On Error GoTo errore
        If rrcd30.EOF = True Or rrcd30.BOF = True Then
            CambioUIC = 0
            rrcd30.Close()
            Exit Function
        End If
        Dim VAR As Double

        VAR = CType(rrcd30.Fields(FieldsNameInfoeuro.tasso).Value, Double)
        If IsNt(VAR) = False Then
            ValoreCambio = CDec(VAR * 1000000)
        End If

        If IsNt(ValoreCambio) = True Then
            CambioUIC = 0
        Else
            CambioUIC = Math.Round(CDec(CDec(importo) / CDec(ValoreCambio) * 1000000), 2)
        End If

        rrcd30.Close()

        Exit Function
errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the rate itself, scaled by 1,000,000, rather than a converted amount: Tasso 1.5
    ''' gives 1,500,000. Euro gives 1, and a missing currency or invalid date gives 0.
    ''' </summary>
    Public Function T_Cambio(ByRef IsoVal As String, ByVal iddate As Object) As Decimal
        If S_EsegueCinque Then
            Return T_Cambio5(IsoVal, iddate)
        End If

        T_Cambio = 0
        If IsNt(IsoVal) Then
            Exit Function
        End If
        Dim ValoreCambio As Decimal
        If LCase(IsoVal) Like "euro" Then
            T_Cambio = 1
            Exit Function
        End If

        Dim datat As Date

        If IsDate(iddate) = False Or IsNt(iddate) = True Then
            Exit Function
        End If
        datat = DateSerial(Year(iddate), Month(iddate), 1)

        sql = "Select * from   "

        If F_UsaUic() = True Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

        sql = sql & vbCrLf & " where ("

        sql = sql & vbCrLf & " (inizio <=" & StringaData(datat) & ")"
        sql = sql & vbCrLf & ") And "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " isoValuta Like '" & Replace(IsoVal, "'", "''") & "' )"
        sql = sql & vbCrLf & " ORDER BY Inizio desc"

        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset _
                    , LockTypeEnum.adLockPessimistic, -1)

        On Error GoTo errore


        ' Unlike Cambio, a currency with no rate row gives 1 here rather than 0.
        If rrcd30.EOF = True Or rrcd30.BOF = True Then

            T_Cambio = 1
            rrcd30.Close()
            Exit Function
        End If
        Dim VAR As Double

        VAR = CType(rrcd30.Fields(FieldsNameInfoeuro.tasso).Value, Double)
        If IsNt(VAR) = False Then
            ValoreCambio = CDec(VAR * 1000000)
        End If

        If IsNt(ValoreCambio) = True Then
            T_Cambio = 1
        Else
            T_Cambio = ValoreCambio
        End If

        rrcd30.Close()

        Exit Function
errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Set when the conversions take the UN operational rates, the rate source that NuovaApplCambi
    ''' numbers 5 (CambiUN), in place of InforEuro or Banca d'Italia; False, the program's default,
    ''' keeps those.
    ''' </summary>
    Public S_EsegueCinque As Boolean

    ''' <summary>
    ''' Column names of the rate tables (CambiInfoEuro, CambiUIC) that the look-ups above read.
    ''' </summary>
    Private NotInheritable Class FieldsNameInfoeuro
        Public Const tasso As String = "Tasso"
    End Class

    ''' <summary>
    ''' Cambio with the UN rates: the amount in IsoVal turned into euro through the dollar, with the
    ''' rates of IsoVal and of the euro valid at iddate (TassoUn, units per dollar). 0 when the
    ''' currency or the date is missing.
    ''' </summary>
    Public Function Cambio5(ByRef IsoVal As String, ByRef importo As Double, ByVal iddate As Object) As Decimal
        ' VB's Or does not short-circuit, so all three checks are always evaluated. Example:
        ' importo 100, with TassoUn 3 for IsoVal and 0.9 for "EUR", gives 100 / 3 * 0.9 = 30.00.
        If IsNt(IsoVal) Or IsDate(iddate) = False Or IsNt(iddate) Then Return 0
        If LCase(IsoVal) Like "euro" Then Return CDec(importo)
        Return Math.Round(CDec(importo) / CDec(TassoUn(IsoVal, iddate)) * CDec(TassoUn("EUR", iddate)), 2)
    End Function

    ''' <summary>
    ''' CambioUIC with the UN rates: the UN table has one rate per currency and date, so it is
    ''' Cambio5.
    ''' </summary>
    Public Function Cambio5UIC(ByRef IsoVal As String, ByRef importo As Double, ByVal iddate As Object) As Decimal
        Return Cambio5(IsoVal, importo, iddate)
    End Function

    ''' <summary>
    ''' T_Cambio with the UN rates: units of IsoVal for one euro at iddate, scaled by 1,000,000 as
    ''' T_Cambio returns it; 1 for euro.
    ''' </summary>
    Public Function T_Cambio5(ByRef IsoVal As String, ByVal iddate As Object) As Decimal
        ' The same ratio as Cambio5, without an amount and left unrounded. With TassoUn 3 for
        ' IsoVal and 0.9 for "EUR", the result is 3 / 0.9 * 1,000,000, about 3,333,333.33. A zero
        ' rate from the first TassoUn call would raise a division-by-zero error on the Decimal
        ' division.
        If IsNt(IsoVal) Or IsDate(iddate) = False Or IsNt(iddate) Then Return 0
        If LCase(IsoVal) Like "euro" Then Return 1
        Return CDec(TassoUn(IsoVal, iddate)) / CDec(TassoUn("EUR", iddate)) * 1000000
    End Function

End Module
