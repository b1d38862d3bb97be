' Computes project-level accounting and budget totals by building SQL text in the shared Ssql
' variable and opening it once per call on an ADODB recordset over cn. The ledger functions filter
' the journal table named by NomeContabilità (or the fixed partitadoppia table) by project,
' optionally widened by Stringa_Unione when S_Unione is set. They then filter by account id and
' period, and by a correlated subquery over the other rows of the same transaction and sede. The
' remaining functions sum the EstrazioneApportoOng and EstrazioneQuoteBudget views. Every function
' starts from 0 and only takes a value from the recordset when a row comes back and IsNt does not
' flag it, so callers get 0 rather than a null.
Partial Module StampaRicevuta

    ''' <summary>
    ''' Sums credit minus debit on the income account for one project in a given month and year,
    ''' counting only transactions that also touch an account whose group code starts with C.IV.
    ''' Example: a row with AvereRendiconto 100 and DareRendiconto 30 adds 70; under the
    ''' company-name branch only the 100 is added. C_Sede comes first in this signature, while
    ''' F_ApportiMese takes C_Progetto first.
    ''' </summary>
    Public Function F_IntroitiMeseE(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef C_Valuta As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        F_IntroitiMeseE = 0
        ' A project is required; when IsNt flags C_Progetto the function returns 0 without
        ' querying.
        If IsNothing.IsNt(C_Progetto) Then Exit Function


        Dim Rs As ADODB.Recordset = rc

        'Scansione Progetto

        On Error GoTo Errore


        Ssql = " SELECT "
        ' When the lowercased company name matches this pattern, only credits are summed and
        ' debits are ignored; for every other company the net credit minus debit is used. Both
        ' aliases carry the same expression, and only Pagamenti is read below.
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto) AS PagamentiVal, "
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto) AS Pagamenti "
        Else
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto-DareRendiconto) AS PagamentiVal, "
            Ssql = Ssql & vbCrLf & " SUM(AvereRendiconto-DareRendiconto) AS Pagamenti "
        End If


        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE  "


        Ssql = Ssql & "(M.idconto = " & Id_ContoIntroiti() & ") "


        Ssql = Ssql & vbCrLf & " and "

        Ssql = Ssql & vbCrLf & " ("
        ' The project test sits inside parentheses so that whatever Stringa_Unione adds, when
        ' S_Unione is true, stays grouped with it rather than with the ANDs around it.
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione Then Ssql = Ssql & Stringa_Unione
        Ssql = Ssql & vbCrLf & " )"

        ' Sede, month and year are each optional: when IsNt flags a value its condition is
        ' dropped, so Mese alone matches that month in every year.
        If Not IsNothing.IsNt(C_Sede) Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & " (m.idsedeamm = " & C_Sede & ")"
        End If

        If Not IsNothing.IsNt(Mese) Then Ssql = Ssql & " AND (month(M.datatransazione) =  " & Mese & ")"
        If Not IsNothing.IsNt(Anno) Then Ssql = Ssql & " AND (year(M.datatransazione) =  " & Anno & ")"

        ' The correlated EXISTS keeps an income row only if some row of the same transaction (same
        ' numerotransazione and idsede) is booked on an account whose idgruppi starts with 'C.IV'.
        Ssql = Ssql & vbCrLf & " and ( EXISTS"
        Ssql = Ssql & " (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & "  inner join conti C on c.idconto=B.idconto"
        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & " (B.numerotransazione = M.numerotransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede = M.idsede)"
        Ssql = Ssql & vbCrLf & " and  (c.idgruppi like 'C.IV%' )"
        Ssql = Ssql & vbCrLf & ")) "

        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            ' SUM without GROUP BY returns one row even when nothing matches, holding a null, so
            ' this check leaves the result at 0 in that case.
            If Not IsNothing.IsNt(Rs.Fields("Pagamenti").Value) Then F_IntroitiMeseE = Rs.Fields("Pagamenti").Value

        End If

        Rs.Close()
        Rs = Nothing
        Exit Function
Errore:

        ' Shows the error text, then Resume Next continues with the statement after the one that
        ' failed.
        MsgBox(Err.Description)

        Resume Next

    End Function

    ''' <summary>
    ''' Sums credit minus debit for one project and administrative sede on the three proventi
    ''' accounts, leaving out any transaction that also contains an opening or closing entry. Unlike
    ''' F_IntroitiMeseE, C_Sede is always applied here, with no IsNt check.
    ''' </summary>
    Public Function F_ApportiMese(ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Valuta As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        F_ApportiMese = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function
        ' If no journal table name is set yet, the shared NomeContabilità is assigned here and
        ' stays set for every later query in the module.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        Dim Rs As ADODB.Recordset = rc

        'Scansione Mastrino

        Ssql = "SELECT     "

        Ssql = Ssql & vbCrLf & " SUM(P.AvereRendiconto-P.DareRendiconto) AS PagamentiVal, "

        Ssql = Ssql & vbCrLf & " SUM(P.AvereRendiconto-P.DareRendiconto) AS Pagamenti "


        Ssql = Ssql & vbCrLf & " From"
        Ssql = Ssql & vbCrLf & " " & NomeContabilità & " AS P "

        Ssql = Ssql & vbCrLf & " WHERE     "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione Then Ssql = Ssql & Stringa_Unione
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & " and (idsedeamm = " & C_Sede & ")"

        ' Year and month are each optional; passing Anno = N with Mese flagged sums the whole of
        ' year N.
        If Not IsNothing.IsNt(Anno) Then Ssql = Ssql & " AND Year(P.datatransazione) = " & Anno
        If Not IsNothing.IsNt(Mese) Then Ssql = Ssql & " AND month(P.datatransazione) = " & Mese

        Ssql = Ssql & vbCrLf & "       AND       "
        Ssql = Ssql & vbCrLf & "       ("


        ' An entry counts if it is booked on any one of the three account ids returned by these
        ' helpers.
        Ssql = Ssql & vbCrLf & "             (P.IDconto = " & Id_ContoProventiOngValorizzati() & " )"
        Ssql = Ssql & vbCrLf & "           OR  (P.IDconto = " & Id_ContoProventiCParte() & " )"
        Ssql = Ssql & vbCrLf & "           OR  (P.IDconto = " & Id_ContoProventiTerzi() & " )"

        Ssql = Ssql & vbCrLf & "       )"
        ' NOT EXISTS drops the whole transaction when any of its rows, matched by number and sede,
        ' is on the account from Id_contoApertura, Id_contoChiusuraE or Id_contoChiusuraP.
        Ssql = Ssql & vbCrLf & " and (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & "  B.NumeroTransazione = P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & "  and B.idsede = P.idsede"
        Ssql = Ssql & vbCrLf & "  and ("
        Ssql = Ssql & vbCrLf & "  b.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & "  or"
        Ssql = Ssql & vbCrLf & "  b.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & "  or"
        Ssql = Ssql & vbCrLf & "  b.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " )))  "
        ' Error trapping begins here, after the SQL is built, so only the open and read steps are
        ' routed to errore.
        On Error GoTo errore
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then
            ' A currency id above 1001 reads PagamentiVal; any other value reads Pagamenti.
            If C_Valuta > 1001 Then
                If Not IsNothing.IsNt(Rs.Fields("PagamentiVal").Value) Then F_ApportiMese = Rs.Fields("PagamentiVal").Value
            Else
                If Not IsNothing.IsNt(Rs.Fields("Pagamenti").Value) Then F_ApportiMese = Rs.Fields("Pagamenti").Value
            End If

        End If

        Rs.Close()
        Rs = Nothing
        Exit Function
errore:

        MsgBox(Err.Description)

        Resume Next


    End Function
    ''' <summary>
    ''' Sums debit minus credit on the income account for one project, always read from
    ''' partitadoppia rather than NomeContabilità, and limited to transactions that also touch an
    ''' account whose group code matches 'C.IV.%.2'. The sign is the reverse of F_IntroitiMeseE, so
    ''' a row with Dare 100 and Avere 30 adds +70 here.
    ''' </summary>
    Public Function F_IntroitiMeseLoco(ByRef C_Progetto As Double, ByRef C_Valuta As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        F_IntroitiMeseLoco = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function


        Dim Rs As ADODB.Recordset = rc

        'Scansione Mastrino

        Ssql = "SELECT     "

        Ssql = Ssql & vbCrLf & " datatransazione, "
        Ssql = Ssql & vbCrLf & " idValuta, "
        Ssql = Ssql & vbCrLf & " idsedeamm, "
        Ssql = Ssql & vbCrLf & " SUM(P.DareRendiconto-P.AvereRendiconto) AS PagamentiVal, "
        Ssql = Ssql & vbCrLf & " SUM(P.DareRendiconto-P.AvereRendiconto) AS Pagamenti "


        Ssql = Ssql & vbCrLf & " From"
        Ssql = Ssql & vbCrLf & " partitadoppia AS P "

        Ssql = Ssql & vbCrLf & " WHERE     "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione Then Ssql = Ssql & Stringa_Unione
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & "  AND     (P.IDconto = " & Id_ContoIntroiti() & " )"


        If Not IsNothing.IsNt(Anno) Then Ssql = Ssql & " AND Year(P.datatransazione) = " & Anno
        If Not IsNothing.IsNt(Mese) Then Ssql = Ssql & " AND month(P.datatransazione) = " & Mese
        Ssql = Ssql & vbCrLf & " AND EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT     PP.idconto"
        Ssql = Ssql & vbCrLf & "       FROM          "
        Ssql = Ssql & vbCrLf & "       partitadoppia AS PP inner join conti C on pp.idconto=c.idconto"
        Ssql = Ssql & vbCrLf & "       WHERE       "
        ' LIKE 'C.IV.%.2' needs the code to start with "C.IV." and end with ".2", e.g. C.IV.1.2.
        Ssql = Ssql & vbCrLf & "       (C.IdGruppi LIKE 'C.IV.%.2')"
        Ssql = Ssql & vbCrLf & "       AND (PP.NumeroTransazione = P.NumeroTransazione) AND (PP.IdSede = P.IdSede)) "
        ' Grouping by sede, date and currency returns one subtotal per combination, ordered by
        ' date; the loop below adds them back into a single total.
        Ssql = Ssql & vbCrLf & " Group by "
        Ssql = Ssql & vbCrLf & " idsedeamm, "
        Ssql = Ssql & vbCrLf & " datatransazione, "
        Ssql = Ssql & vbCrLf & " idValuta "
        Ssql = Ssql & vbCrLf & " ORDER by "
        Ssql = Ssql & vbCrLf & " datatransazione"

        On Error GoTo errore
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        ' Each group's value is added only when IsNt does not flag it, so a null subtotal adds
        ' nothing. With C_Valuta above 1001 PagamentiVal is read, otherwise Pagamenti. Example:
        ' subtotals 40 and 25 give 65.
        Do Until Rs.EOF

            If C_Valuta > 1001 Then
                If Not IsNothing.IsNt(Rs.Fields("PagamentiVal").Value) Then F_IntroitiMeseLoco = F_IntroitiMeseLoco + Rs.Fields("PagamentiVal").Value
            Else
                If Not IsNothing.IsNt(Rs.Fields("Pagamenti").Value) Then F_IntroitiMeseLoco = F_IntroitiMeseLoco + Rs.Fields("Pagamenti").Value
            End If
            Rs.MoveNext()
        Loop


        Rs.Close()
        Rs = Nothing
        Exit Function
errore:

        ' This handler closes the recordset if it is still open and returns whatever was
        ' accumulated before the failure.
        MsgBox(Err.Description)

        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        Exit Function


    End Function

    ''' <summary>
    ''' Gives the cumulative income for a project up to and including Anno, or over all years when
    ''' IsNt flags Anno.
    ''' </summary>
    Public Function F_IntroitiLoco(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_IntroitiLoco = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function

        Dim Rs As ADODB.Recordset = rc


        Ssql = " SELECT "
        ' Uses the same company-name switch as F_IntroitiMeseE: credits only for the matching
        ' company, net credit minus debit for all others.
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & "   SUM(M.AvereRendiconto)  "
        Else
            Ssql = Ssql & vbCrLf & "   SUM(M.AvereRendiconto - M.DareRendiconto) "
        End If

        Ssql = Ssql & vbCrLf & " AS Totale"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE  "

        Ssql = Ssql & "  (M.idconto = " & Id_ContoIntroiti() & ") "
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione Then Ssql = Ssql & Stringa_Unione
        Ssql = Ssql & vbCrLf & " )"

        ' Year < Anno + 1 makes the total cumulative: Anno = N keeps every year up to and
        ' including N.
        If Not IsNothing.IsNt(Anno) Then Ssql = Ssql & " AND Year(M.datatransazione) < " & Anno + 1


        ' Only for the matching company is the sum restricted to transactions that touch a
        ' 'C.IV%2' account, meaning a code starting with C.IV and ending in 2. For every other
        ' company, each income-account row of the project counts.
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            Ssql = Ssql & vbCrLf & " and ( EXISTS"
            Ssql = Ssql & " (SELECT  C.idconto FROM  " & NomeContabilità & " AS B "
            Ssql = Ssql & vbCrLf & "  inner join conti C on c.idconto=b.idconto"
            Ssql = Ssql & vbCrLf & "  WHERE"
            Ssql = Ssql & vbCrLf & " (B.numerotransazione = M.numerotransazione"
            Ssql = Ssql & vbCrLf & " and B.idsede = M.idsede)"
            Ssql = Ssql & vbCrLf & " and c.idgruppi like 'C.IV%2' "
            Ssql = Ssql & vbCrLf & ")) "
        End If

        On Error GoTo Errore

        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_IntroitiLoco = Rs.Fields("Totale").Value

        End If

        Rs.Close()
        Rs = Nothing
        Exit Function
Errore:

        MsgBox(Err.Description)

        ' Closes the recordset if it is open; the function then ends with the value it already
        ' held.
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()

    End Function
    ''' <summary>
    ''' Gives the cumulative debit minus credit on the account from F_ContoInvii for the project up
    ''' to Anno, skipping transactions that contain an opening or closing entry. Example: Dare 500
    ''' and Avere 0 adds 500.
    ''' </summary>
    Public Function F_FondiInviati(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_FondiInviati = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function

        Dim Rs As ADODB.Recordset = rc

        Ssql = "SELECT "
        Ssql = Ssql & vbCrLf & "   SUM(M.DareRendiconto-M.AvereRendiconto)  "
        Ssql = Ssql & vbCrLf & " AS Totale"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE"
        Ssql = Ssql & "    (M.idconto = " & F_ContoInvii() & ") "
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione Then Ssql = Ssql & Stringa_Unione

        Ssql = Ssql & vbCrLf & " )"

        If Not IsNothing.IsNt(Anno) Then Ssql = Ssql & " AND Year(M.datatransazione) < " & Anno + 1

        'Non praticamente tutti i conti 
        Ssql = Ssql & vbCrLf & " and     "
        ' Uses the same exclusion as F_ApportiMese: a row is dropped when any row of its
        ' transaction, matched by numerotransazione and idsede, is on one of the opening or
        ' closing accounts.
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "

        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_FondiInviati = Rs.Fields("Totale").Value

        End If

        Rs.Close()
        Rs = Nothing

    End Function
    ''' <summary>
    ''' Mirrors F_FondiInviati on the account from F_ContoTransfers, with the sign flipped to credit
    ''' minus debit, so an Avere of 500 counts as +500.
    ''' </summary>
    Public Function F_FondiRicevuti(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_FondiRicevuti = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function

        Dim Rs As ADODB.Recordset = rc

        Ssql = "SELECT "

        Ssql = Ssql & vbCrLf & "   SUM(M.AvereRendiconto - M.DareRendiconto) "

        Ssql = Ssql & vbCrLf & " AS Totale"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " WHERE  "

        Ssql = Ssql & "    (M.idconto = " & F_ContoTransfers() & ") "
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione Then Ssql = Ssql & Stringa_Unione

        Ssql = Ssql & vbCrLf & " )"

        If Not IsNothing.IsNt(Anno) Then Ssql = Ssql & " AND Year(M.datatransazione) < " & Anno + 1

        'Non praticamente tutti i conti 
        Ssql = Ssql & vbCrLf & " and     "
        Ssql = Ssql & vbCrLf & " (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT    Z.idconto"
        Ssql = Ssql & " FROM          " & NomeContabilità & " AS Z"
        Ssql = Ssql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & " Z.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " ))) "

        On Error GoTo Errore

        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_FondiRicevuti = Rs.Fields("Totale").Value

        End If

        Rs.Close()
        Rs = Nothing
        Exit Function
Errore:

        MsgBox(Err.Description)

        Resume Next

    End Function
    ''' <summary>
    ''' Reads the precomputed ApportoOng column of EstrazioneApportoOng for the project. Unlike the
    ''' ledger functions, Anno here selects that single year, not all years up to it.
    ''' </summary>
    Public Function F_ApportoONG(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = 0) As Double
        F_ApportoONG = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Function

        Dim Rs As ADODB.Recordset = rc


        Ssql = "SELECT "
        Ssql = Ssql & vbCrLf & " SUM( ApportoOng) as Totale from EstrazioneApportoOng "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & " idprogettorendiconto = " & C_Progetto
        If S_Unione Then Ssql = Ssql & Stringa_Unione
        Ssql = Ssql & vbCrLf & " )"

        If Not IsNothing.IsNt(Anno) Then Ssql = Ssql & "  and anno = " & Anno

        On Error GoTo ErroreApporto

        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_ApportoONG = Rs.Fields("Totale").Value

        End If

        Rs.Close()
        Rs = Nothing
        Exit Function
ErroreApporto:

        MsgBox(Err.Description)

        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()

    End Function
    ''' <summary>
    ''' Gives the same sum over every project: with Anno flagged by IsNt the query has no WHERE at
    ''' all and totals the whole view.
    ''' </summary>
    Public Function F_TotaleONG(Optional ByRef Anno As Integer = 0) As Double
        F_TotaleONG = 0


        Dim Rs As ADODB.Recordset = rc

        Ssql = "SELECT "
        Ssql = Ssql & vbCrLf & " SUM( ApportoOng) as Totale from EstrazioneApportoOng "
        If Not IsNothing.IsNt(Anno) Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & " anno = " & Anno
        End If

        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_TotaleONG = Rs.Fields("Totale").Value

        End If

        Rs.Close()
        Rs = Nothing

    End Function

    ''' <summary>
    ''' Sums budgeteuro times quotaong for one budget area, only for idprogetto above 10000001 and
    ''' only for rows whose cofin is neither 0 nor null. Dividing by 100 treats quotaong as a
    ''' percentage: budget 2000 with quota 30 gives 60000 / 100 = 600, rounded to two decimals.
    ''' </summary>
    Public Function F_BudgetQuotaONG(ByRef Area As Double, Optional ByRef Anno As Integer = 0) As Double
        F_BudgetQuotaONG = 0


        Dim Rs As ADODB.Recordset = rc

        Ssql = "SELECT "
        Ssql = Ssql & vbCrLf & " SUM( budgeteuro*quotaong) as Totale from EstrazioneQuoteBudget "
        Ssql = Ssql & " where idprogetto > 10000001 and idareabil = " & Area
        ' NOT (cofin = 0 OR cofin IS NULL) is false for a null cofin, because the OR is already
        ' true, so null rows go to F_BudgetAltriQuotaONG. The two functions therefore split the
        ' rows with no overlap and, before rounding, add up to the full area share.
        Ssql = Ssql & vbCrLf & " and not (cofin =0 or cofin is null)"
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_BudgetQuotaONG = Math.Round(Rs.Fields("Totale").Value / 100, 2)

        End If

        Rs.Close()
        Rs = Nothing

    End Function
    ''' <summary>
    ''' Returns the complementary share: the same product and project filter, but only rows whose
    ''' cofin is 0 or null.
    ''' </summary>
    Public Function F_BudgetAltriQuotaONG(ByRef Area As Double, Optional ByRef Anno As Integer = 0) As Double
        F_BudgetAltriQuotaONG = 0


        Dim Rs As ADODB.Recordset = rc

        Ssql = "SELECT "
        Ssql = Ssql & vbCrLf & " SUM( budgeteuro*quotaong) as Totale from EstrazioneQuoteBudget "
        Ssql = Ssql & " where idprogetto > 10000001 and idareabil = " & Area
        Ssql = Ssql & vbCrLf & " and (cofin =0 or cofin is null)"
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_BudgetAltriQuotaONG = Math.Round(Rs.Fields("Totale").Value / 100, 2)

        End If

        Rs.Close()
        Rs = Nothing

    End Function
    ''' <summary>
    ''' Returns the plain budget total for the area over the same project id range; no quota factor
    ''' is multiplied in, so there is no division by 100.
    ''' </summary>
    Public Function F_BudgetTotaleProgetti(ByRef Area As Double, Optional ByRef Anno As Integer = 0) As Double
        F_BudgetTotaleProgetti = 0


        Dim Rs As ADODB.Recordset = rc

        Ssql = "SELECT "
        Ssql = Ssql & vbCrLf & " SUM( budgeteuro) as Totale from EstrazioneQuoteBudget "
        Ssql = Ssql & " where idprogetto > 10000001 and idareabil = " & Area
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_BudgetTotaleProgetti = Math.Round(Rs.Fields("Totale").Value, 2)

        End If

        Rs.Close()
        Rs = Nothing

    End Function
    ''' <summary>
    ''' Returns the third-party share of the area budget, budgeteuro times quotaterzi over 100 with
    ''' no cofin filter: 1000 with quotaterzi 40 gives 400.
    ''' </summary>
    Public Function F_BudgetQuotaAltri(ByRef Area As Double, Optional ByRef Anno As Integer = 0) As Double
        F_BudgetQuotaAltri = 0


        Dim Rs As ADODB.Recordset = rc

        Ssql = "SELECT "
        Ssql = Ssql & vbCrLf & " SUM( budgeteuro*quotaterzi) as Totale from EstrazioneQuoteBudget "
        Ssql = Ssql & " where idprogetto > 10000001 and idareabil = " & Area
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If Not Rs.EOF Then

            If Not IsNothing.IsNt(Rs.Fields("Totale").Value) Then F_BudgetQuotaAltri = Math.Round(Rs.Fields("Totale").Value / 100, 2)

        End If

        Rs.Close()
        Rs = Nothing

    End Function
End Module
