' Builds balance exports for a period from a form: two buttons fill and save Excel workbooks, and
' a third prints an Access report in a chosen currency. The Excel buttons check the dates and ask
' yes/no questions that set the shared flags DetField, ConField and DetProj. They then point
' NomeContabilità at the Partitadoppia table, fill the Flows.xlsx template and save it under a
' name built from the current selections. StringaCPTBalanceSelContiCp turns those flags, the
' selection fields and the dates into one grouped SQL query for the project in the current rrcd1
' row. Because the flags are shared form state, each button clears them at its start and again at
' its end.
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form



    'Utiliza il nuovo sistema contabile PartitaDoppia sia per gli incassi che per i pagamenti
    Private Function StringaCPTBalanceSelContiCp() As String

        Dim IdProgetto As Double

        ' Returns an empty string, not a query, when the current rrcd1 row has no
        ' idprogettorendiconto, so a caller must treat "" as nothing to run.
        If IsNt(rrcd1.Fields("idprogettorendiconto").Value) Then
            StringaCPTBalanceSelContiCp = ""
            Exit Function
        Else
            IdProgetto = CDbl(rrcd1.Fields("idprogettorendiconto").Value)
        End If

        ' Query completamente riveduta e corretta del 15/03/2009
        sql = " SELECT     "
        ' With DetField True, the rows start with the city of the competence site (Com) and of the
        ' administering site (F); the Elencosedi joins below supply those aliases.
        If DetField = True Then
            sql += vbCrLf & " Com.Città as IdCompetenza, "
            sql += vbCrLf & " F.Città as IdField, "
        End If
        sql += vbCrLf & " OrdineBilancio.Ordine "
        sql += vbCrLf & ", OrdineBilancio.Natura "
        sql += vbCrLf & ", G.IdGruppi "
        sql += vbCrLf & ", G.BudgetItem "
        sql += vbCrLf & ", G.Dettagli "
        sql += vbCrLf & ", SUM(P.Eurodepositi) AS Incassi "
        sql += vbCrLf & ", SUM(P.Europrelievi) AS Pagamenti "
        ' Saldo is deposits minus withdrawals summed per group, e.g. lines of 100/0 and 0/30 give
        ' Incassi 100, Pagamenti 30 and Saldo 70.
        sql += vbCrLf & ", SUM(P.Eurodepositi-P.Europrelievi) AS Saldo "
        sql += vbCrLf & ", G.idGruppo "
        ' Every non-aggregate column added here must also appear in the GROUP BY, which repeats
        ' these same DetField and DetProj conditions.
        If DetField = True Then
            sql += vbCrLf & ", P.IdSedeCompetenza "
            sql += vbCrLf & ", P.IdSedeAmm "
        End If
        If DetProj = True Then
            sql += vbCrLf & ", P.idprogettorendiconto"
        End If


        sql += vbCrLf & " FROM         "
        sql += vbCrLf & " gruppicoge AS G "
        sql += vbCrLf & " INNER JOIN  " & NomeContabilità & " P ON G.IDGruppo = P.idgruppo"
        ' AreeGeografiche is joined only when C_Coord is set, because only the coordination filter
        ' uses it; as an inner join it also drops lines whose IdSedeAmm has no area.
        If Not IsNt(C_Coord) Then sql += vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        If DetField = True Then
            ' These inner joins drop lines whose site IDs have no Elencosedi row, so turning on
            ' field detail can lower the totals.
            sql += vbCrLf & " inner join Elencosedi Com on Com.idsede = P.IdSedeCompetenza "
            sql += vbCrLf & " inner join Elencosedi F on F.idsede = P.IdSedeAmm "
        End If


        'Ordine e natura
        sql += vbCrLf & "        INNER JOIN OrdineBilancio  ON OrdineBilancio.IDMacroContiCoge = G.IDMacro "

        'GruppiCoge riclassificazione Europa


        sql += vbCrLf & "        LEFT Join GruppiCogeRiclCee ON G.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql += vbCrLf & "        G.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        sql += vbCrLf & " WHERE     "
        sql += vbCrLf & " (P.DataTransazione BETWEEN "
        ' CDate throws on text that is not a date, which is why the button handlers check both
        ' boxes before any query is built.
        sql += vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql += vbCrLf & " AND "
        sql += vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql += vbCrLf & " )"
        sql += vbCrLf & " and "
        ' This restricts the query to the project of the current rrcd1 row; a C_Progetto filter
        ' below is ANDed with it, so a different C_Progetto yields no rows.
        sql += vbCrLf & "  P.idprogettorendiconto= " & IdProgetto

        If Not IsNt(C_Stato) Then
            ' When Check7 is unchecked SediBilAmm is used, otherwise SediBilSoloAmm; both get
            ' alias P and C_Stato, and the result is appended as one more AND condition.
            If Check7.CheckState = 0 Then
                StringaUtile = SediBilAmm("P", C_Stato)
                sql += vbCrLf & " and "
                sql += vbCrLf & StringaUtile
            Else
                StringaUtile = SediBilSoloAmm("P", C_Stato)
                sql += vbCrLf & " and "
                sql += vbCrLf & StringaUtile
            End If
        End If

        ' C_Sede takes precedence over C_Coord. With ConField True, a site matches on either
        ' column, e.g. C_Sede 5 keeps lines with idsedecompetenza 5 or idsedeamm 5.
        If Not IsNt(C_Sede) Then
            sql += vbCrLf & " and ("
            sql += vbCrLf & " P.idsedecompetenza= " & C_Sede

            ' 80000002 Spese del Coordinamento... stesso comportamento della sede (viene filtrato anche sul campo)
            If ConField = True Then
                sql += vbCrLf & " OR P.idsedeamm= " & C_Sede
            End If

            sql += vbCrLf & "   )"

        ElseIf Not IsNt(C_Coord) Then
            ' A coordination selection keeps lines where it is the competence site, the main site
            ' of the administering site's area, or the administering site itself.
            sql += vbCrLf & " and ("
            sql += vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql += vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql += vbCrLf & "  Or "
            sql += vbCrLf & " P.idsedeamm= " & C_Coord
            sql += vbCrLf & "   )"
        End If

        If Not IsNt(C_Progetto) Then
            sql += vbCrLf & " and ("
            sql += vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql += vbCrLf & "   )"
        End If

        ' Id_Area limits the query to the projects listed for that area in AreaBilProgetti,
        ' through a correlated EXISTS.
        If Not IsNt(VariabiliComuni.Id_Area) Then
            sql += vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql += vbCrLf & " where IdAreaBil =" & VariabiliComuni.Id_Area
            sql += vbCrLf & " and  "
            sql += vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql += vbCrLf & "  ) "
        End If

        If Not IsNt(C_Donor) Then
            sql += vbCrLf & " and ( EXISTS"
            sql += vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql += vbCrLf & "    WHERE"
            sql += vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql += vbCrLf & "       and ("
            ' Single quotes in C_Donor are doubled so the name stays inside the LIKE literal; %
            ' and _ in it still act as wildcards.
            sql += vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql += vbCrLf & "   )))  "
        End If

        If Escluso = True Then
            ' The text returned by StampaRicevuta.ESoloLocoRifatta is appended with no connective
            ' of its own, so it must start with one.
            sql = sql & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        End If


        '  Ricevute emesse, NON presenti nell'archivio. Chiusura P
        sql += vbCrLf & "  and ( EXISTS"
        ' Keeps only lines whose transaction, matched by NumeroTransazione and idsede, has at
        ' least one line in group 498001, 782001 or 420001.
        sql += vbCrLf & "  (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql += vbCrLf & "   WHERE"
        sql += vbCrLf & "  B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & "  and B.idsede = P.idsede"
        sql += vbCrLf & "  and ("
        '   aggiunto 19/05/09 
        sql += vbCrLf & "  b.IdGruppo = 498001"
        sql += vbCrLf & "  or"
        '   Fine aggiunto 19/05/09 
        sql += vbCrLf & "  b.IdGruppo = 782001"
        sql += vbCrLf & "  or"
        sql += vbCrLf & "  b.IdGruppo = 420001"
        sql += vbCrLf & "  )))  "

        'elimina i conti di chiusura da quello che è il saldo effettivo. Deve essere almeno uno... (l'uscita sintesi)
        sql += vbCrLf & " and (NOT EXISTS"
        ' Drops every line of any transaction that touches either closing account returned by
        ' Id_contoChiusuraP or Id_contoChiusuraE.
        sql += vbCrLf & " (SELECT  numerotransazione From " & NomeContabilità & "  AS B "
        sql += vbCrLf & "  WHERE"
        sql += vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & " and B.idsede = P.idsede"
        sql += vbCrLf & " and ("
        sql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql += vbCrLf & " or"
        sql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf & " )))  "


        ' Must match the non-aggregate SELECT columns one for one, including the DetField and
        ' DetProj extras, or the database rejects the query.
        sql += vbCrLf & " GROUP BY "
        If DetField = True Then
            sql += vbCrLf & " Com.Città, "
            sql += vbCrLf & " F.Città, "
        End If
        sql += vbCrLf & " OrdineBilancio.Ordine "
        sql += vbCrLf & ", OrdineBilancio.Natura "
        sql += vbCrLf & ", G.IdGruppi "
        sql += vbCrLf & ", G.BudgetItem "
        sql += vbCrLf & ", G.Dettagli "
        sql += vbCrLf & ", G.idGruppo "
        If DetField = True Then
            sql += vbCrLf & ", P.IdSedeCompetenza "
            sql += vbCrLf & ", P.IdSedeAmm "
        End If
        If DetProj = True Then
            sql += vbCrLf & ", P.idprogettorendiconto"
        End If


        ' Lines sort by balance order and nature first, with the cities last when DetField is on;
        ' the project column is not part of the sort.
        sql += vbCrLf & " Order BY "
        sql += vbCrLf & " OrdineBilancio.Ordine "
        sql += vbCrLf & ", OrdineBilancio.Natura "
        sql += vbCrLf & ", G.IdGruppi "
        sql += vbCrLf & ", G.BudgetItem "
        sql += vbCrLf & ", G.Dettagli "
        If DetField = True Then
            sql += vbCrLf & ", Com.Città"
            sql += vbCrLf & ", F.Città "
        End If
        StringaCPTBalanceSelContiCp = sql
    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Both dates must be present and parse as dates; focus goes to the end date whichever one
        ' failed.
        If IsNt(DataInizio.Text) Or Not (IsDate(DataInizio.Text)) Or
            IsNt(DataFine.Text) Or Not (IsDate(DataFine.Text)) Then

            MsgBox(S_SelPeriodo)
            DataFine.Focus()
            Exit Sub
        End If

        ' The flags are cleared before the questions, so values left by an earlier run that
        ' stopped on an error before the final reset do not carry over.
        DetField = False
        ConField = False
        DetProj = False

        ' A No leaves the flag False. DetField adds city and site columns, ConField widens the
        ' site filter to the administering site, and DetProj adds the project column.
        If MsgBox("Vuoi il dettaglio dei fields?", vbYesNo) = vbYes Then
            DetField = True
        End If

        If MsgBox("Vuoi usare il field?", vbYesNo) = vbYes Then
            ConField = True
        End If

        If MsgBox("Vuoi il dettaglio dei progetti?", vbYesNo) = vbYes Then
            DetProj = True
        End If

        GetExcel(NomeFolderTemp & "\Flows.xlsx")

        On Error GoTo errexit
errexit:

        ' NomeContabilità names the ledger table that the query builder puts in its FROM clause
        ' and in both transaction subqueries.
        NomeContabilità = "Partitadoppia"
        rrcd1.Open(NomeContabilità, cn, 2, 3, -1)

        ' A failure to close the recordset is ignored; runtime errors in the exports stop the sub
        ' before the workbook is saved.
        On Error Resume Next
        rrcd1.Close()
        On Error GoTo 0

        ExportRiepEuroCP()
        ExportRiepBilEuroCP()

        xlBook.Application.Visible = False
        ' The file name is the prefix followed by every non-empty selection text with no
        ' separator, e.g. state "A" and project "B" give ListByAccount_CAcc_AB.
        NomeFile = "ListByAccount_CAcc_"
        If Not (IsNt(DCStato.Text)) Then
            NomeFile += DCStato.Text
        End If
        If Not (IsNt(DataSede.Text)) Then
            NomeFile += DataSede.Text
        End If
        If Not (IsNt(DataProgetto.Text)) Then
            NomeFile += DataProgetto.Text
        End If
        If Not (IsNt(DcAreaBil.Text)) Then
            NomeFile += DcAreaBil.Text
        End If

        SalvaXls(NomeFile)

        Close_rrcd()
        DetField = False
        ConField = False
        DetProj = False
    End Sub

    ''' <summary>
    ''' Follows the same steps as the list export, but with project detail always on, only the
    ''' balance export, and the template opened after the ledger step.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsNt(DataInizio.Text) Or Not (IsDate(DataInizio.Text)) Or
            IsNt(DataFine.Text) Or Not (IsDate(DataFine.Text)) Then

            MsgBox(S_SelPeriodo)
            DataFine.Focus()
            Exit Sub
        End If
        DetField = False
        DetProj = False
        ConField = False


        If MsgBox("Vuoi il dettaglio dei fields?", vbYesNo) = vbYes Then
            DetField = True
        End If

        If MsgBox("Vuoi usare il field?", vbYesNo) = vbYes Then
            ConField = True
        End If

        ' DetProj is forced on here instead of being asked.
        DetProj = True

        On Error GoTo errexit
errexit:

        NomeContabilità = "Partitadoppia"
        rrcd1.Open(NomeContabilità, cn, 2, 3, -1)

        On Error Resume Next
        rrcd1.Close()
        On Error GoTo 0


        GetExcel(NomeFolderTemp & "\Flows.xlsx")
        ExportRiepBilEuroCP()

        xlBook.Application.Visible = False
        NomeFile = "TBalance_CAcc_"
        If Not (IsNt(DCStato.Text)) Then
            NomeFile += DCStato.Text
        End If
        If Not (IsNt(DataSede.Text)) Then
            NomeFile += DataSede.Text
        End If
        If Not (IsNt(DataProgetto.Text)) Then
            NomeFile += DataProgetto.Text
        End If
        If Not (IsNt(DcAreaBil.Text)) Then
            NomeFile += DcAreaBil.Text
        End If

        SalvaXls(NomeFile)

        Close_rrcd()
        DetField = False
        ConField = False
        DetProj = False
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The dates, at least one of state, project or site, and a currency are required; each
        ' failure shows S_NonCompleto and stops.
        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNt(C_Stato) And IsNt(C_Progetto) And IsNt(C_Sede) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If


        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        ' A date that does not parse only moves the focus; no message is shown.
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If

        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If


        ' An unselected site, state or project becomes 0 before the report, and the form keeps
        ' these zeros afterwards.
        If IsNt(C_Sede) Then
            C_Sede = 0
        End If

        If IsNt(C_Stato) Then
            C_Stato = 0
        End If
        If IsNt(C_Progetto) Then
            C_Progetto = 0
        End If

        ' An indeterminate Check3 becomes unchecked, leaving only the two plain states.
        If Check3.CheckState <> CheckState.Checked Then
            Check3.CheckState = CheckState.Unchecked
        End If
        ' Only the dates, the site and the DCValute text are passed here; AccessReport then opens
        ' BilancioSedeDonor from the database at Percorso_db with argument 2.
        StampaBilancioSedeDonorInValuta(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, DCValute.Text)

        AccessReport(Percorso_db, "BilancioSedeDonor", 2)

        Me.Cursor = Cursors.Default
    End Sub

End Class
