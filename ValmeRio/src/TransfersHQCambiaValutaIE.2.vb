' Fills the combo boxes of a form that moves money between two accounts in different currencies:
' two bank-account lists and one currency list. Carica_Conti builds a single account query, loads
' it into both account combos, then preselects the account held in C_contobanca. Visualizza,
' VisualizzaFiltra and VisualizzaFiltraAmm each build SQL text in the shared TblInput and pass it
' to CaricaCB to fill DataCombo1. That SQL is filtered by the shared project, site and currency
' values and by the date typed in Iddate. Stored ids are turned back into display text through
' CaricaValore, so the current account or currency is shown as the selected entry.
Imports System.Data.OleDb

Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form
    ' Tipo di Valuta del conto iniziale Val di selezione iniziale

    Public WithEvents DcBanca2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' DcBanca2 and DCBanca1 receive the same account list from Carica_Conti, but only DCBanca1
    ''' gets a preselected entry.
    ''' </summary>
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' Loads both account combos with accounts matched by the bank-group clause from
    ''' StringaIdGruppoCogeBanca, or with the account returned by F_ContoInvii. Accounts referenced
    ''' in TipoAnagrafica are left out, as are accounts whose report code ends in .0 or .00.
    ''' </summary>
    Private Sub Carica_Conti()
        ' Both LIKE patterns are needed: '%.0' excludes a code such as 4.0 but not 4.00, which
        ' ends in 00, while 4.01 passes both.
        ApriDbSede.Stringa = " and not (ContoReport like '%.0') " & " and not (ContoReport like '%.00')"
        Call IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)
        ' Assigned again after IdgruppoLeggiCash, so the clause appended to the query below is
        ' this exclusion filter whatever value the call leaves in ApriDbSede.Stringa.
        ApriDbSede.Stringa = " and not (ContoReport like '%.0') " & " and not (ContoReport like '%.00')"
        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        TblInput = TblInput & StringaIdGruppoCogeBanca("conti")
        ' The extra account is OR-ed inside the parentheses, so it joins the bank accounts but is
        ' still subject to the TipoAnagrafica and report-code filters that follow.
        If IsNt(F_ContoInvii) = False Then TblInput = TblInput & " or conti.idconto = " & F_ContoInvii()
        TblInput = TblInput & ") "
        TblInput = TblInput & "  AND NOT EXISTS (SELECT IdConto From TipoAnagrafica where idConto = Conti.IdConto)"
        TblInput = TblInput & ApriDbSede.Stringa
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        ' The same query text feeds both combos, so they offer identical account lists that show
        ' name plus report code and are keyed by idconto.
        Call CaricaCB(DcBanca2, TblInput, "NomeConto", "idconto")
        Call CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        ' seleziono il conto
        On Error Resume Next
        On Error Resume Next
        ' The combo is matched by display text, so CaricaValore must build the same name, space
        ' and report code string used in the list; errors from this lookup are ignored under
        ' Resume Next.
        If IsNt(C_contobanca) = False Then
            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        End If

    End Sub

    ''' <summary>
    ''' Fills DataCombo1 with the currencies that have double-entry movements dated before Iddate
    ''' for the current project, the competence site and, when enabled, the administrative site,
    ''' plus currency 1001. It exits without changes when the project, site or date is missing or
    ''' the date is not valid.
    ''' </summary>
    Private Sub Visualizza()
        If IsNt(C_ProgettoRendiconto) = True Then Exit Sub
        If IsNt(C_SedeC) = True Then Exit Sub
        If IsNt(Iddate.Text) = True Then Exit Sub
        If IsDate(Iddate.Text) = False Then Exit Sub
        Call E_UpdateDataFattura()

        ' For each currency and each pair of competence and administrative site cities, sums
        ' withdrawals minus deposits both in the original currency and in euro on the account from
        ' F_ContoTransfers; withdrawals of 500 and deposits of 200 give 300.
        TblInput = " SELECT "
        TblInput = TblInput & " Sum([importoprelievi]-[importodepositi]) AS [Currency], "
        TblInput = TblInput & " Sum([europrelievi]-[eurodepositi]) AS [Euro],"
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " E.Città as S_Comp,"
        TblInput = TblInput & " F.Città as S_Amm,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"


        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) + " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Id, "
        TblInput = TblInput & " E.Città,"
        TblInput = TblInput & " F.Città,"
        TblInput = TblInput & " V.Descrizione"
        ' METTO SOLO SE SELEZIONATA LA VALUTA
        If IsNt(C_ValutaSC) = False Then
            TblInput = TblInput & " HAVING "
            TblInput = TblInput & "   P.idValuta = " & C_ValutaSC
        End If


        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        On Error GoTo Errori

        ' The strict less-than on the transaction date lists only currencies moved before the
        ' chosen day, not on it.
        TblInput = " SELECT "
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) + " )"


        ' The guard at the top already ensures C_SedeC has a value, so this competence-site filter
        ' is always added.
        If IsNt(C_SedeC) = False Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        ' The administrative-site filter applies only when UsaSedeAmm is true and C_SedeAmm has a
        ' value; the leading line break is only whitespace inside the SQL.
        If UsaSedeAmm() Then
            If IsNt(C_SedeAmm) = False Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm

        End If

        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
        ' Currency 1001 is excluded from the grouped part and added by the UNION below straight
        ' from Valute, so it appears once and is offered even when no movement uses it.
        TblInput = TblInput & " and  not P.idValuta = 1001"

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"

        ' The second SELECT's columns Descrizione and id map by position onto Valuta and
        ' ValutaCaricata, the display and value fields that CaricaCB reads.
        TblInput = TblInput & " union " & " SELECT "
        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "
        TblInput = TblInput & " where id = 1001"


        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        On Error GoTo Errori


        ' DataCombo1 shows the currency description and is keyed by currency id.
        Call CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
        ' seleziono la valuta
        On Error Resume Next

        ' Restores the chosen currency by looking up its description; it runs under Resume Next,
        ' so a failed lookup does not stop the routine.
        If IsNt(C_ValutaSC) = False Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If

        ' The normal path resets the cursor and leaves before reaching the Errori label.
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' Any error raised under GoTo Errori lands here, and Resume Next continues at the statement after
' the one that failed, so failures are skipped rather than reported.
Errori:
        Resume Next

    End Sub
    ''' <summary>
    ''' Works like Visualizza, except that the currency list also requires movements on the account
    ''' from F_ContoTransfers, so only currencies used on that account, plus 1001, are offered.
    ''' </summary>
    Private Sub VisualizzaFiltra()
        If IsNt(C_ProgettoRendiconto) = True Then Exit Sub
        If IsNt(C_SedeC) = True Then Exit Sub
        If IsNt(Iddate.Text) = True Then Exit Sub
        If IsDate(Iddate.Text) = False Then Exit Sub
        Call E_UpdateDataFattura()

        TblInput = " SELECT "
        TblInput = TblInput & " Sum([importoprelievi]-[importodepositi]) AS [Currency], "
        TblInput = TblInput & " Sum([europrelievi]-[eurodepositi]) AS [Euro],"
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " E.Città as S_Comp,"
        TblInput = TblInput & " F.Città as S_Amm,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) + " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
        ' Because of the guard at the top, C_SedeC is never empty here, so the balance query is
        ' always limited to the competence site.
        If IsNt(C_SedeC) = False Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Id, "
        TblInput = TblInput & " E.Città,"
        TblInput = TblInput & " F.Città,"
        TblInput = TblInput & " V.Descrizione"
        ' METTO SOLO SE SELEZIONATA LA VALUTA
        If IsNt(C_ValutaSC) = False Then
            TblInput = TblInput & " HAVING "
            TblInput = TblInput & "   P.idValuta = " & C_ValutaSC
        End If

        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        On Error GoTo Errori

        TblInput = " SELECT "
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) + " )"
        ' This account condition is what sets this currency list apart from the one built by
        ' Visualizza.
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
        If IsNt(C_SedeC) = False Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        If UsaSedeAmm() Then
            If IsNt(C_SedeAmm) = False Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm

        End If

        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
        TblInput = TblInput & " and  not P.idValuta = 1001"

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"

        TblInput = TblInput & " union " & " SELECT "
        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "
        TblInput = TblInput & " where id = 1001"


        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        On Error GoTo Errori


        Call CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
        ' seleziono la valuta
        On Error Resume Next

        If IsNt(C_ValutaSC) = False Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If

        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
Errori:
        Resume Next

    End Sub
    ''' <summary>
    ''' Builds exactly the same queries as VisualizzaFiltra and fills DataCombo1 the same way,
    ''' including the restore of the stored currency.
    ''' </summary>
    Private Sub VisualizzaFiltraAmm()
        If IsNt(C_ProgettoRendiconto) = True Then Exit Sub
        If IsNt(C_SedeC) = True Then Exit Sub
        If IsNt(Iddate.Text) = True Then Exit Sub
        If IsDate(Iddate.Text) = False Then Exit Sub
        Call E_UpdateDataFattura()

        TblInput = " SELECT "
        TblInput = TblInput & " Sum([importoprelievi]-[importodepositi]) AS [Currency], "
        TblInput = TblInput & " Sum([europrelievi]-[eurodepositi]) AS [Euro],"
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " E.Città as S_Comp,"
        TblInput = TblInput & " F.Città as S_Amm,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) + " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
        If IsNt(C_SedeC) = False Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Id, "
        TblInput = TblInput & " E.Città,"
        TblInput = TblInput & " F.Città,"
        TblInput = TblInput & " V.Descrizione"
        ' METTO SOLO SE SELEZIONATA LA VALUTA
        If IsNt(C_ValutaSC) = False Then
            TblInput = TblInput & " HAVING "
            TblInput = TblInput & "   P.idValuta = " & C_ValutaSC
        End If

        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        On Error GoTo Errori

        TblInput = " SELECT "
        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) + " )"
        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()
        If IsNt(C_SedeC) = False Then TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        ' When UsaSedeAmm is false, currencies from every administrative site of the chosen
        ' competence site are listed.
        If UsaSedeAmm() Then
            If IsNt(C_SedeAmm) = False Then TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm

        End If

        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto
        TblInput = TblInput & " and  not P.idValuta = 1001"

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"

        TblInput = TblInput & " union " & " SELECT "
        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "
        TblInput = TblInput & " where id = 1001"


        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " V.Descrizione"

        On Error GoTo Errori


        Call CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")
        ' seleziono la valuta
        On Error Resume Next

        ' Shows the stored currency as selected by matching its description from Valute against
        ' the display text loaded just above.
        If IsNt(C_ValutaSC) = False Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If

        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
Errori:
        Resume Next

    End Sub
End Class
