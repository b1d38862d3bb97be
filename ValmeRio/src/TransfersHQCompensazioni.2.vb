' Loads the form's selection lists from the accounting database. Carica_Conti fills both bank
' combos with accounts from the bank groups, plus the account from F_ContoInvii when it is set.
' The three Visualizza routines fill DataCombo1 with the currencies that have double-entry rows
' dated before the date in Iddate. Each routine builds its SQL in the shared TblInput string,
' passes it to CaricaValoriControlli.CaricaCB, and then reselects the stored choice (C_contobanca
' or C_ValutaSC) by looking up its display text. Errors are absorbed by On Error handlers, so a
' failing step is skipped and execution goes on.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Resources
Imports System.Management
Partial Friend Class TransfersHQCompensazioni
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both bank combos are filled from the same account query in Carica_Conti. Only DCBanca1 gets
    ''' a preselected value.
    ''' </summary>
    Public WithEvents DcBanca2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Builds one query over the accounts in the bank ledger groups and loads it into both bank
    ''' combos. It then shows the stored C_contobanca account in DCBanca1.
    ''' </summary>
    Private Sub Carica_Conti()
        'Cerca gruppi partite
        ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        Call Funzioni_leggi_conto_fornitori.IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)

        'Cerca i conti di banca

        ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        TblInput = "select "
        TblInput = TblInput + " conti.IdConto, "
        ' The display text is the account name followed by its report code. ORDER BY repeats the
        ' same expression, so the list is sorted as it is shown.
        TblInput = TblInput + " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput + " conti.IdProgetto,"
        TblInput = TblInput + " conti.IdGruppoCoge,"
        TblInput = TblInput + " conti.IDTipoConto, "
        TblInput = TblInput + " conti.idmastro,  "
        TblInput = TblInput + " gruppicoge.budgetitem, "
        TblInput = TblInput + " conti.idchiave "
        TblInput = TblInput + " from conti "
        TblInput = TblInput + " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput + " where "
        TblInput = TblInput + "( "
        ' StringaIdGruppoCogeBanca supplies the bank-group condition for the "conti" table. The
        ' optional OR below is added inside the same parentheses, so the ContoReport exclusion
        ' still applies to both alternatives.
        TblInput = TblInput + Funzioni_leggi_conto_fornitori.StringaIdGruppoCogeBanca("conti")
        If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoInvii()) Then
            TblInput = TblInput & " or conti.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoInvii()
        End If
        TblInput = TblInput + ") "
        TblInput = TblInput + ApriDbSede.Stringa
        TblInput = TblInput + " ORDER BY  NomeConto + ' ' +  contoreport "

        ' Each combo shows NomeConto and keeps idconto as its value.
        Call CaricaValoriControlli.CaricaCB(DcBanca2, TblInput, "NomeConto", "idconto")
        Call CaricaValoriControlli.CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        ' From here on, any failure while preselecting is ignored and the combo keeps whatever
        ' CaricaCB loaded.
        On Error Resume Next
        On Error Resume Next
        If Not IsNt(C_contobanca) Then
            ' The account is selected through its text. The lookup uses the same
            ' name-plus-report-code expression as the list, so the text matches one of the loaded
            ' items.
            DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        End If

    End Sub
    ''' <summary>
    ''' Fills DataCombo1 with the currencies that have entries for the current project and
    ''' competence office before the chosen date. Nothing happens unless a project, an office and a
    ''' valid date are all present.
    ''' </summary>
    Private Sub Visualizza()
        If IsNt(C_ProgettoRendiconto) Then
            Exit Sub
        End If
        If IsNt(C_SedeC) Then
            Exit Sub
        End If
        ' IsDate is checked before CDate is used below, so the date conversion in the SQL cannot
        ' fail on free text.
        If IsNt(Iddate.Text) Then
            Exit Sub
        End If
        If IsDate(Iddate.Text) = False Then
            Exit Sub
        End If
        ' E_UpdateDataFattura runs before any query is built, on every call that passes the
        ' guards.
        Call E_UpdateDataFattura()
        TblInput = " SELECT "
        TblInput = TblInput + " Sum([importoprelievi]-[importodepositi]) AS [Currency], "
        TblInput = TblInput + " Sum([europrelievi]-[eurodepositi]) AS [Euro],"
        TblInput = TblInput + " V.Descrizione as Valuta,"
        TblInput = TblInput + " E.Città as S_Comp,"
        TblInput = TblInput + " F.Città as S_Amm,"
        TblInput = TblInput + " P.idValuta as ValutaCaricata"
        TblInput = TblInput + " FROM partitadoppia AS p  "
        TblInput = TblInput + " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput + " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput + " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput + " where "
        TblInput = TblInput + " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        TblInput = TblInput & " and P.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers()
        TblInput = TblInput + " and P.IdProgettorendiconto=" & Me.C_ProgettoRendiconto
        TblInput = TblInput + " GROUP BY  "
        TblInput = TblInput + " P.idValuta, "
        TblInput = TblInput + " V.Id, "
        TblInput = TblInput + " E.Città,"
        TblInput = TblInput + " F.Città,"
        TblInput = TblInput + " V.Descrizione"
        If Not IsNt(C_ValutaSC) Then
            TblInput = TblInput + " HAVING "
            TblInput = TblInput + "   P.idValuta = " & C_ValutaSC
        End If
        TblInput = TblInput + " ORDER BY "
        TblInput = TblInput + " V.Descrizione"
        ' From here, an error jumps to NoValuta, whose Resume Next continues at the statement
        ' after the one that failed.
        On Error GoTo NoValuta

        ' This currency query does not filter by account, unlike the one in VisualizzaFiltra. The
        ' strict "<" on datatransazione excludes entries dated on the chosen day itself.
        TblInput = " SELECT "
        TblInput = TblInput + " V.Descrizione as Valuta,"
        TblInput = TblInput + " P.idValuta as ValutaCaricata"
        TblInput = TblInput + " FROM partitadoppia AS p  "
        TblInput = TblInput + " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput + " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput + " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput + " where "
        TblInput = TblInput + " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"

        ' C_SedeC was already checked to be non-empty at the top, so the competence-office filter
        ' is always added.
        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If
        ' The administrative-office filter is added only when UsaSedeAmm returns True and
        ' C_SedeAmm is set. The vbCrLf only adds whitespace to the SQL.
        If UsaSedeAmm() = True Then
            If Not IsNt(C_SedeAmm) Then
                TblInput = TblInput + vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If
        TblInput = TblInput + " and P.IdProgettorendiconto=" & Me.C_ProgettoRendiconto
        ' Currency 1001 is excluded from the grouped part and added back by the union below. As a
        ' result, it appears exactly once, even when it has no entries before the date.
        TblInput = TblInput + " and  not P.idValuta = 1001"
        TblInput = TblInput + " GROUP BY  "
        TblInput = TblInput + " P.idValuta, "
        TblInput = TblInput + " V.Descrizione"
        ' In a union, the column names come from the first SELECT, so Descrizione and id fill the
        ' Valuta and ValutaCaricata columns read by CaricaCB.
        TblInput = TblInput + " union  SELECT "
        TblInput = TblInput + " Descrizione,"
        TblInput = TblInput + " id"
        TblInput = TblInput + " from  Valute "
        TblInput = TblInput + " where id = 1001"


        TblInput = TblInput + " ORDER BY "
        TblInput = TblInput + " V.Descrizione"
        On Error GoTo NoValuta


        'CaricaValute
        Call CaricaValoriControlli.CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
        ' A failed reselection is ignored, leaving the list loaded but with no forced choice.
        On Error Resume Next
        If Not IsNt(C_ValutaSC) Then
            ' The stored currency is reselected by its description from Valute, which matches the
            ' Valuta text shown in the list.
            DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If

        ' The cursor is restored on every path that reaches the end, including after errors were
        ' resumed.
        Cursor = Cursors.Default

        Exit Sub
' Handler for errors raised after On Error GoTo NoValuta. It resumes at the next statement rather
' than leaving the method.
NoValuta:
        Resume Next
    End Sub

    ''' <summary>
    ''' Works like Visualizza, but the currency list also keeps only entries on the account returned
    ''' by F_ContoTransfers. So only currencies moved on that account before the date are offered,
    ''' plus currency 1001.
    ''' </summary>
    Private Sub VisualizzaFiltra()
        If IsNt(C_ProgettoRendiconto) Then
            Exit Sub
        End If
        If IsNt(C_SedeC) Then
            Exit Sub
        End If
        If IsNt(Iddate.Text) Then
            Exit Sub
        End If
        If IsDate(Iddate.Text) = False Then
            Exit Sub
        End If
        Call E_UpdateDataFattura()
        TblInput = " SELECT "
        TblInput = TblInput + " Sum([importoprelievi]-[importodepositi]) AS [Currency], "
        TblInput = TblInput + " Sum([europrelievi]-[eurodepositi]) AS [Euro],"
        TblInput = TblInput + " V.Descrizione as Valuta,"
        TblInput = TblInput + " E.Città as S_Comp,"
        TblInput = TblInput + " F.Città as S_Amm,"
        TblInput = TblInput + " P.idValuta as ValutaCaricata"
        TblInput = TblInput + " FROM partitadoppia AS p  "
        TblInput = TblInput + " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput + " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput + " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput + " where "
        TblInput = TblInput + " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        TblInput = TblInput & " and P.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers()
        ' The guard above ensures C_SedeC is set, so this condition is always true here.
        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If
        TblInput = TblInput + " and P.IdProgettorendiconto=" & Me.C_ProgettoRendiconto
        TblInput = TblInput + " GROUP BY  "
        TblInput = TblInput + " P.idValuta, "
        TblInput = TblInput + " V.Id, "
        TblInput = TblInput + " E.Città,"
        TblInput = TblInput + " F.Città,"
        TblInput = TblInput + " V.Descrizione"
        If Not IsNt(C_ValutaSC) Then
            TblInput = TblInput + " HAVING "
            TblInput = TblInput + "   P.idValuta = " & C_ValutaSC
        End If
        TblInput = TblInput + " ORDER BY "
        TblInput = TblInput + " V.Descrizione"
        On Error GoTo NoValuta

        'CaricaValute
        TblInput = " SELECT "
        TblInput = TblInput + " V.Descrizione as Valuta,"
        TblInput = TblInput + " P.idValuta as ValutaCaricata"
        TblInput = TblInput + " FROM partitadoppia AS p  "
        TblInput = TblInput + " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput + " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput + " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput + " where "
        TblInput = TblInput + " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        ' This account filter is what makes the list differ from the one built in Visualizza.
        TblInput = TblInput & " and P.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers()
        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If
        ' As in Visualizza, the administrative office narrows the list only when UsaSedeAmm is
        ' True and C_SedeAmm has a value.
        If UsaSedeAmm() = True Then
            If Not IsNt(C_SedeAmm) Then
                TblInput = TblInput + vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If
        TblInput = TblInput + " and P.IdProgettorendiconto=" & Me.C_ProgettoRendiconto
        ' Currency 1001 is left out here and added once by the union that follows, whatever the
        ' filters return.
        TblInput = TblInput + " and  not P.idValuta = 1001"
        TblInput = TblInput + " GROUP BY  "
        TblInput = TblInput + " P.idValuta, "
        TblInput = TblInput + " V.Descrizione"
        TblInput = TblInput + " union  SELECT "
        TblInput = TblInput + " Descrizione,"
        TblInput = TblInput + " id"
        TblInput = TblInput + " from  Valute "
        TblInput = TblInput + " where id = 1001"


        TblInput = TblInput + " ORDER BY "
        TblInput = TblInput + " V.Descrizione"
        On Error GoTo NoValuta


        'CaricaValute
        Call CaricaValoriControlli.CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
        On Error Resume Next
        If Not IsNt(C_ValutaSC) Then
            ' Restores the earlier currency choice by setting the combo text to its Valute
            ' description.
            DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If

        Cursor = Cursors.Default

        Exit Sub
' Resume Next continues with the statement after the failing one, so a failed load still reaches
' the cursor reset and Exit Sub.
NoValuta:
        Resume Next

    End Sub
    ''' <summary>
    ''' Builds the same guards, queries and reselection as VisualizzaFiltra, step for step.
    ''' </summary>
    Private Sub VisualizzaFiltraAmm()
        If IsNt(C_ProgettoRendiconto) Then
            Exit Sub
        End If
        If IsNt(C_SedeC) Then
            Exit Sub
        End If
        If IsNt(Iddate.Text) Then
            Exit Sub
        End If
        If IsDate(Iddate.Text) = False Then
            Exit Sub
        End If
        Call E_UpdateDataFattura()
        TblInput = " SELECT "
        TblInput = TblInput + " Sum([importoprelievi]-[importodepositi]) AS [Currency], "
        TblInput = TblInput + " Sum([europrelievi]-[eurodepositi]) AS [Euro],"
        TblInput = TblInput + " V.Descrizione as Valuta,"
        TblInput = TblInput + " E.Città as S_Comp,"
        TblInput = TblInput + " F.Città as S_Amm,"
        TblInput = TblInput + " P.idValuta as ValutaCaricata"
        TblInput = TblInput + " FROM partitadoppia AS p  "
        TblInput = TblInput + " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput + " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput + " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput + " where "
        TblInput = TblInput + " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        ' Restricts the rows to the account returned by F_ContoTransfers, like VisualizzaFiltra.
        TblInput = TblInput & " and P.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers()
        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If
        TblInput = TblInput + " and P.IdProgettorendiconto=" & Me.C_ProgettoRendiconto
        TblInput = TblInput + " GROUP BY  "
        TblInput = TblInput + " P.idValuta, "
        TblInput = TblInput + " V.Id, "
        TblInput = TblInput + " E.Città,"
        TblInput = TblInput + " F.Città,"
        TblInput = TblInput + " V.Descrizione"
        If Not IsNt(C_ValutaSC) Then
            TblInput = TblInput + " HAVING "
            TblInput = TblInput + "   P.idValuta = " & C_ValutaSC
        End If
        TblInput = TblInput + " ORDER BY "
        TblInput = TblInput + " V.Descrizione"
        On Error GoTo NoValuta

        'CaricaValute
        TblInput = " SELECT "
        TblInput = TblInput + " V.Descrizione as Valuta,"
        TblInput = TblInput + " P.idValuta as ValutaCaricata"
        TblInput = TblInput + " FROM partitadoppia AS p  "
        TblInput = TblInput + " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput + " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput + " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        TblInput = TblInput + " where "
        TblInput = TblInput + " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        TblInput = TblInput & " and P.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoTransfers()
        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If
        ' The administrative-office condition is applied only when UsaSedeAmm is True and
        ' C_SedeAmm is non-empty. Otherwise, entries from every administrative office are listed.
        If UsaSedeAmm() = True Then
            If Not IsNt(C_SedeAmm) Then
                TblInput = TblInput + vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If
        TblInput = TblInput + " and P.IdProgettorendiconto=" & Me.C_ProgettoRendiconto
        ' Currency 1001 comes only from the union with Valute, so it is always offered once, even
        ' with no entries.
        TblInput = TblInput + " and  not P.idValuta = 1001"
        TblInput = TblInput + " GROUP BY  "
        TblInput = TblInput + " P.idValuta, "
        TblInput = TblInput + " V.Descrizione"
        TblInput = TblInput + " union  SELECT "
        TblInput = TblInput + " Descrizione,"
        TblInput = TblInput + " id"
        TblInput = TblInput + " from  Valute "
        TblInput = TblInput + " where id = 1001"


        TblInput = TblInput + " ORDER BY "
        TblInput = TblInput + " V.Descrizione"
        On Error GoTo NoValuta


        'CaricaValute
        Call CaricaValoriControlli.CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
        On Error Resume Next
        If Not IsNt(C_ValutaSC) Then
            ' The stored C_ValutaSC is shown by its description. Errors are ignored under the
            ' preceding On Error Resume Next.
            DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If

        Cursor = Cursors.Default

        Exit Sub
' Errors trapped after On Error GoTo NoValuta resume at the next statement, so the method always
' runs to its end.
NoValuta:
        Resume Next

    End Sub
End Class
