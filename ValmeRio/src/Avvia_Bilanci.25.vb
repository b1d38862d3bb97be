' Manages two lookup combo boxes on the form and builds the SQL behind a balance extract. Each
' combo stores its chosen key in a shared field (C_Stato for DCStato, C_Donor for DCDonor), and
' selecting, focusing or pressing Enter or Tab rereads the shown text from the database through
' CaricaValoriControlli. The CaricaDcStati and CaricaDCDonor routines fill the lists with distinct
' rows joined to elencosedi or progetti. The F_AreaBil functions return FROM fragments over conti,
' gruppicoge, OrdineBilancio and the ledger table named by NomeContabilità, adding AreeGeografiche
' only when C_Coord is set. StampaBilancioValSedeValute drops and recreates the view
' EstrazioneBilancioProgetto for one idsedecompetenza and date range, filtered by Check3, then
' refreshes linked tables.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' A commit with no selected value leaves C_Stato unchanged; otherwise the key goes to the
    ''' shared field that the Enter and KeyPress handlers and CaricaDcStati read.
    ''' </summary>
    Private Sub DCStato_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCStato.SelectionChangeCommitted
        '*************************************************
        If DCStato.SelectedValue Is Nothing Then Exit Sub
        '*********
        C_Stato = DCStato.SelectedValue
        ' The item text is shown at once, so the combo has a label even when the check below exits
        ' before the database lookup.
        DCStato.Text = DCStato.GetItemText(DCStato.SelectedItem)
        If IsNothing.isNt(C_Stato) Then Exit Sub

        ' The description is reread from stati by key, so the shown text matches the stored row
        ' rather than whatever the list item held.
        DCStato.Text = CaricaValoriControlli.CaricaValore("stati", "DescStato", "IdStato", C_Stato)
    End Sub


    ''' <summary>
    ''' Only Enter (13) and Tab (9) are acted on; every other key reaches the combo unchanged.
    ''' </summary>
    Private Sub DCStato_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCStato.KeyPress

        '*************************************************
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' For Enter or Tab, KeyAscii is zeroed, so the test further down always succeeds and the
        ' key is marked handled.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            KeyAscii = 0
            '*********
            If Not IsNothing.isNt(C_Stato) Then DCStato.Text = CaricaValoriControlli.CaricaValore("stati", "DescStato", "IdStato", C_Stato)

            '*********
            If KeyAscii = 0 Then
                ' Marking the key handled stops the combo from processing Enter or Tab itself
                ' after its text has been reloaded.
                e.Handled = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' On focus, a key that isNt flags is first set to 0, so the lookup below always gets a value.
    ''' </summary>
    Private Sub DCStato_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCStato.Enter
        If IsNothing.isNt(C_Stato) Then C_Stato = 0

        ' The key is 0 when nothing was chosen, so whatever text CaricaValore returns for that key
        ' is what the user sees.
        DCStato.Text = CaricaValoriControlli.CaricaValore("stati", "DescStato", "IdStato", C_Stato)
        With DCStato
            ' The whole text is selected so that typing replaces it instead of appending to it.
            .Select(0, Len(DCStato.Text))
        End With


    End Sub

    ''' <summary>
    ''' Fills DCStato with display DescStato and value idstato, then shows the description of the
    ''' current C_Stato, setting it to 0 first when isNt flags it.
    ''' </summary>
    Private Sub CaricaDcStati()
        '********************************
        If IsNothing.isNt(C_Stato) Then C_Stato = 0
        '*******************
        sql = "SELECT  "
        sql = sql & vbCrLf & " stati.IdStato, "
        sql = sql & vbCrLf & " DescStato "
        ' The inner join to elencosedi keeps only states referenced by at least one row there, and
        ' the GROUP BY collapses a state with several such rows into one list entry.
        sql = sql & vbCrLf & " From stati inner join elencosedi e on e.idstato=stati.idstato"
        sql = sql & vbCrLf & " group by stati.IdStato, DescStato "
        sql = sql & vbCrLf & " ORDER BY DescStato"

        '*******************
        CaricaValoriControlli.CaricaCB(DCStato, sql, "DescStato", "idstato")
        ' From here on an error is skipped, so a failed lookup of the current description still
        ' leaves the filled list in place.
        On Error Resume Next
        DCStato.Text = CaricaValoriControlli.CaricaValore("stati", "DescStato", "IdStato", C_Stato)
    End Sub
    '*****************
    Private Sub DCDonor_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCDonor.SelectionChangeCommitted
        '*************
        If DCDonor.SelectedValue Is Nothing Then Exit Sub

        '*******************************
        C_Donor = DCDonor.SelectedValue
        ' Finanziatore is both display and value member (see CaricaDCDonor), so C_Donor holds the
        ' funder name, not a numeric id.
        DCDonor.Text = DCDonor.GetItemText(DCDonor.SelectedItem)
        '********************************************
    End Sub

    ''' <summary>
    ''' As with DCStato, an empty C_Donor is set to 0 before the lookup, then all the text is
    ''' selected for overtyping.
    ''' </summary>
    Private Sub DCDonor_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCDonor.Enter
        If IsNothing.isNt(C_Donor) Then C_Donor = 0
        ' CaricaLikeValore is called with Finanziatore as table, display column and key column,
        ' matching the name that C_Donor holds.
        DCDonor.Text = CaricaValoriControlli.CaricaLikeValore("Finanziatore", "Finanziatore", "Finanziatore", C_Donor)
        With DCDonor
            ' Selecting the full text lets a new entry replace the old one.
            .Select(0, Len(DCDonor.Text))
        End With

    End Sub


    ''' <summary>
    ''' Enter or Tab is swallowed and, when C_Donor is set, the shown name is reread; other keys
    ''' pass through.
    ''' </summary>
    Private Sub DCDonor_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCDonor.KeyPress
        '***********
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Handled is set before the lookup, so the key is swallowed even when C_Donor is empty
            ' and no reload happens.
            e.Handled = True
            '****************
            If Not IsNothing.isNt(C_Donor) Then DCDonor.Text = CaricaValoriControlli.CaricaLikeValore("Finanziatore", "Finanziatore", "Finanziatore", C_Donor)

        End If
    End Sub
    '*****************
    Private Sub CaricaDCDonor()
        '********************************
        If IsNothing.isNt(C_Donor) Then C_Donor = 0
        '*******************
        sql = "SELECT  "
        sql = sql & vbCrLf & " finanziatore.Finanziatore"
        sql = sql & vbCrLf & " FROM         "
        ' The inner join to progetti lists only funders used by at least one project, and the
        ' GROUP BY gives each name once.
        sql = sql & vbCrLf & " finanziatore INNER JOIN progetti ON finanziatore.idFinanziatore = progetti.idFinanziatore"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " finanziatore.Finanziatore"
        sql = sql & vbCrLf & " ORDER BY Finanziatore"
        '*******************
        CaricaValoriControlli.CaricaCB(DCDonor, sql, "Finanziatore", "Finanziatore")
        ' Errors after the list is filled are ignored, so a failed name lookup does not undo the
        ' loaded list.
        On Error Resume Next
        DCDonor.Text = CaricaValoriControlli.CaricaLikeValore("Finanziatore", "Finanziatore", "Finanziatore", C_Donor)
    End Sub

    ''' <summary>
    ''' Returns a FROM clause, starting " FROM ", that links ledger rows P to accounts, groups and
    ''' order, then left-joins the project and its balance area so rows with no project or area stay
    ''' in.
    ''' </summary>
    Private Function F_AreaBilProgN() As String
        '***************************************
        F_AreaBilProgN = " FROM "
        ' Nested join: OrdineBilancio joins gruppicoge first, and that result joins conti on the
        ' second ON clause.
        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        conti INNER JOIN"
        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        OrdineBilancio INNER JOIN"
        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto  "

        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        LEFT JOIN  AreaBilProgetti "
        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        ON P.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "

        ' The geographic join is an inner join, so when C_Coord is set only ledger rows whose
        ' IdSedeAmm has an AreeGeografiche row survive.
        If Not IsNothing.isNt(C_Coord) Then
            F_AreaBilProgN = F_AreaBilProgN & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
    End Function
    ''' <summary>
    ''' Same accounts and ledger base as F_AreaBilProgN, but the balance area comes from AreaBilOng
    ''' by account instead of by project.
    ''' </summary>
    Private Function F_AreaBilONGN() As String
        '***************************************
        F_AreaBilONGN = " FROM "
        ' These pieces have no vbCrLf between them; the leading spaces of each piece are all that
        ' separates the SQL tokens.
        F_AreaBilONGN = F_AreaBilONGN & "        conti INNER JOIN"
        F_AreaBilONGN = F_AreaBilONGN & "        OrdineBilancio INNER JOIN"
        F_AreaBilONGN = F_AreaBilONGN & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        F_AreaBilONGN = F_AreaBilONGN & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        F_AreaBilONGN = F_AreaBilONGN & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "

        ' Nested outer join: AreaBilOng joins AreeBilanci first, and the pair joins P on the ON
        ' clause that follows.
        F_AreaBilONGN = F_AreaBilONGN & vbCrLf & "        LEFT JOIN  AreaBilOng "
        F_AreaBilONGN = F_AreaBilONGN & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        F_AreaBilONGN = F_AreaBilONGN & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"


        If Not IsNothing.isNt(C_Coord) Then
            F_AreaBilONGN = F_AreaBilONGN & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If



    End Function

    ''' <summary>
    ''' Builds the same tables as F_AreaBilProgN with flat, sequential joins instead of a nested
    ''' join.
    ''' </summary>
    Private Function F_AreaBilProg() As String
        '***************************************
        F_AreaBilProg = " FROM "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        conti "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        INNER JOIN gruppicoge ON conti.IdGruppoCoge = gruppicoge.IDGruppo  "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        INNER JOIN OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto  "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        LEFT JOIN  AreaBilProgetti ON P.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "
        ' When C_Coord is set, the extra inner join limits rows to ledger entries of sedi that
        ' have an AreeGeografiche row.
        If Not IsNothing.isNt(C_Coord) Then
            F_AreaBilProg = F_AreaBilProg & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If



    End Function
    ''' <summary>
    ''' Flat-join form of F_AreaBilONGN: the area is matched per account through AreaBilOng, and
    ''' left joins keep accounts that have no area.
    ''' </summary>
    Private Function F_AreaBilONG() As String
        '***************************************
        F_AreaBilONG = " FROM "
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "        conti "
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "        INNER JOIN gruppicoge ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "        INNER JOIN OrdineBilancio  ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "        LEFT JOIN AreaBilOng ON P.IDConto = AreaBilOng.IdConto"
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        If Not IsNothing.isNt(C_Coord) Then
            F_AreaBilONG = F_AreaBilONG & vbCrLf & "    INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If


    End Function

    ''' <summary>
    ''' Starts with a line break before FROM and left-joins the ledger, so accounts with no ledger
    ''' rows still appear with null P columns.
    ''' </summary>
    Private Function F_AreaBilPatr() As String
        '***************************************
        F_AreaBilPatr = vbCrLf & " FROM "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        conti INNER JOIN"
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        OrdineBilancio INNER JOIN"
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        ' Because of this outer join, P columns may be null; when C_Coord is set, the inner join
        ' on P.IdSedeAmm drops those rows again.
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        LEFT OUTER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        LEFT JOIN  AreaBilOng "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"

        If Not IsNothing.isNt(C_Coord) Then
            F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If

    End Function

    ''' <summary>
    ''' Recreates the view EstrazioneBilancioProgetto for one idsedecompetenza (C_Progetto) and one
    ''' currency label; the ByRef parameters are only read, never changed.
    ''' </summary>
    Public Sub StampaBilancioValSedeValute(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String)
        Dim sql As String

        '********************************************
        If IsNothing.isNt(DataIni) Then Exit Sub
        ' Any argument that isNt flags ends the method before the view is touched.
        If IsNothing.isNt(DataFin) Then Exit Sub
        If IsNothing.isNt(C_Progetto) Then Exit Sub
        If IsNothing.isNt(IsoValuta) Then Exit Sub
        '********************************************
        On Error GoTo Errore
        ' This second statement overrides the GoTo above, so the DROP runs with errors skipped,
        ' for instance when the view does not exist yet.
        On Error Resume Next
        '********************************************
        sql = "drop view EstrazioneBilancioProgetto "
        ' The old view is dropped first so the CREATE below can reuse the name.
        EseguiSqlComm(sql)
        sql = "Create view EstrazioneBilancioProgetto as ("
        '********************************************
        sql &= vbCrLf & " SELECT "
        '********************************************
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' The dates are placed as quoted text using VB's default Date-to-string conversion, while
        ' the WHERE clause formats them through StringaData.
        sql = sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        sql = sql & vbCrLf & "'" & DataFin & "' as Fine , "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.budgetitem as contoreport, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        ' Valuta is deposits minus withdrawals and Saldo is Dare minus Avere, each summed per
        ' group and cast to decimal(18,2).
        sql = sql & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        sql = sql & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo, "
        sql = sql & vbCrLf & " P.idsedecompetenza as idsedecompetenza,"
        sql = sql & vbCrLf & " P.idvaluta"
        '************************
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "        conti INNER JOIN"
        sql = sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        sql = sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        If Not IsNothing.isNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        '************************
        sql = sql & vbCrLf & " WHERE "
        ' The first part of the union covers accounts with idmastro 1 or 4 over exactly DataIni to
        ' DataFin.
        sql = sql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        ' BETWEEN includes both ends, so transactions dated on DataIni or DataFin are counted.
        sql = sql & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni) & vbCrLf & " And " & StringaData(DataFin)
        '************************
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & " " & " WHERE"
            sql = sql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " " & "and B.idsede = P.idsede"
            sql = sql & vbCrLf & " " & "and ("
            ' With Check3 checked, only transactions whose NumeroTransazione and idsede also
            ' include a row on the opening account are summed.
            sql = sql & vbCrLf & " " & "b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " " & ")))  "
        Else
            ' With Check3 unchecked, every transaction that has a line on either closing account
            ' is left out.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & " " & " WHERE"
            sql = sql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " " & "and B.idsede = P.idsede"
            sql = sql & vbCrLf & " " & "and ("
            sql = sql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " " & "or"
            sql = sql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " " & ")))  "
        End If

        '************************
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.budgetitem, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " P.idvaluta,"
        sql = sql & vbCrLf & " P.idsedecompetenza"
        '************************
        sql = sql & vbCrLf & " HAVING (((P.idsedecompetenza)=" & C_Progetto & "))"
        '************************
        '************************

        '************************
        sql = sql & vbCrLf & " UNION  SELECT "
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        sql = sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        sql = sql & vbCrLf & "'" & DataFin & "' as Fine , "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.budgetitem as contoreport, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        ' Same sums as the first part, in the same column order, so the values line up under
        ' Valuta and Saldo.
        sql = sql & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Saldo, "
        sql = sql & vbCrLf & " cast(Sum((DareBLoco-AvereBLoco)) AS decimal(18, 2)) As Saldo, "
        sql = sql & vbCrLf & " P.idsedecompetenza,"
        sql = sql & vbCrLf & " P.idvaluta"
        '************************
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "        conti INNER JOIN"
        sql = sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        sql = sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        If Not IsNothing.isNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        '************************
        sql = sql & vbCrLf & " WHERE "
        ' The second part covers idmastro 2 and 3, whose start date can move back past DataIni.
        sql = sql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3) and  "
        sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
        ' If DataIni falls in an earlier year than F_DataEsercizio(), the range starts at DataIni;
        ' otherwise it starts at F_DataEsercizio(). For example, with a start year of 2021 for
        ' F_DataEsercizio(), a DataIni in 2019 is kept as is, while a DataIni in 2021 is replaced
        ' by the F_DataEsercizio() date.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            sql = sql & StringaData(DataIni)
        Else
            sql = sql & StringaData(F_DataEsercizio())
        End If
        sql = sql & vbCrLf & " AND " & StringaData(DataFin)
        sql = sql & vbCrLf & " )"

        '************************
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & " " & " WHERE"
            sql = sql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " " & "and B.idsede = P.idsede"
            sql = sql & vbCrLf & " " & "and ("
            sql = sql & vbCrLf & " " & "b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " " & ")))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & " " & " WHERE"
            sql = sql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " " & "and B.idsede = P.idsede"
            sql = sql & vbCrLf & " " & "and ("
            sql = sql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " " & "or"
            sql = sql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " " & ")))  "
        End If
        '************************
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.budgetitem, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " P.idvaluta,"
        sql = sql & vbCrLf & " P.idsedecompetenza"
        '************************
        sql = sql & vbCrLf & " HAVING (((P.idsedecompetenza)=" & C_Progetto & "))"
        ' Closes the bracket opened after "as" in the CREATE VIEW text.
        sql = sql & vbCrLf & " )"
        '************************

        '********************************************
        On Error GoTo Errore
        ' Errors now jump to Errore, which resumes at the next line, so RefreshLinks runs even if
        ' the CREATE fails.
        EseguiSqlComm(sql)
        ' Called right after the view is recreated, so the refreshed links see the new
        ' EstrazioneBilancioProgetto.
        CollegaTabelleLinked.RefreshLinks()
        '********************************************
        Exit Sub

Errore:
        ' Execution continues with the statement after the one that failed.
        Resume Next


        '********************************************
    End Sub


End Class
