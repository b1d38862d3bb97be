' Fills a set of filter combo boxes from the database and builds the SQL for an opening
' carry-forward row. The selected filter values are kept in shared variables (C_tipo, C_Conto,
' P_Badge, C_Progetto, C_Valuta, C_Sede, C_SedeAmm). Each loader builds its query in the shared
' sql string, hands it to CaricaValoriControlli.CaricaCB with display and value column names, then
' sets the combo text from the stored value. Committing or confirming an account reloads badges,
' seats, currencies and projects, in that order, so those lists narrow to the account. SElab
' returns either an empty string or a SELECT ending in UNION, and Command1 passes the current grid
' row to the Sm_Conti form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class MovimentiBadge_filtra
	Inherits System.Windows.Forms.Form
    Public WithEvents DataGridSaldiCB As System.Windows.Forms.DataGridView
    Public WithEvents Command24 As System.Windows.Forms.Button
    Public WithEvents CheckBiB As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Lists every registry type ordered by name, then shows the text that matches the current
    ''' C_tipo.
    ''' </summary>
    Private Sub CaricaTipoAnagrafica()
        ' Errors from either call are skipped, so on a database failure the combo can stay empty
        ' or keep its previous text.
        On Error Resume Next
        CaricaValoriControlli.CaricaCB(DCTipoAnagrafica, "select * from Tipoanagrafica order by TipoAnagrafe", "TipoAnagrafe", "IdTipoAnagrafica")
        DCTipoAnagrafica.Text = CaricaValoriControlli.CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo)

    End Sub
    ''' <summary>
    ''' Lists the accounts that have a contibadge row. When C_tipo is set, only accounts linked to
    ''' that registry type through tipoanagrafica.IDConto are listed.
    ''' </summary>
    Private Sub CaricaContoBadge()

        On Error Resume Next

        sql = "SELECT "
        sql = sql & vbCrLf & "  C.IdConto, "
        sql = sql & vbCrLf & "  nomeconto + ' ' + contoreport as NomeConto "
        sql = sql & vbCrLf & "  From "
        sql = sql & vbCrLf & "  conti C"
        sql = sql & vbCrLf & "  inner join contibadge  CC on CC.idconto = c.idconto"
        ' The join and the WHERE below test the same condition, so IdTipoAnagrafica is filtered
        ' only when its table is joined. For example, C_tipo = 3 adds the join and "Where
        ' IdTipoAnagrafica =3".
        If IsNt(C_tipo) = False Then
            sql = sql & vbCrLf & "   INNER JOIN  tipoanagrafica     ON tipoanagrafica.IDConto = C.IdConto"
        End If
        If IsNt(C_tipo) = False Then
            sql = sql & vbCrLf & "   Where IdTipoAnagrafica =" & C_tipo
        End If
        ' Grouping collapses the duplicates that the joins produce when an account has several
        ' contibadge or tipoanagrafica rows.
        sql = sql & vbCrLf & "  group by  "
        sql = sql & vbCrLf & "  C.IdConto, "
        sql = sql & vbCrLf & "  nomeconto + ' ' + contoreport "
        sql = sql & vbCrLf & "  order by  "
        sql = sql & vbCrLf & "  NomeConto "
        CaricaValoriControlli.CaricaCB(DataContoBadge, sql, "nomeconto", "idconto")
        DataContoBadge.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

    End Sub
    ''' <summary>
    ''' Lists the contacts whose badge appears in partitadoppia, optionally narrowed by account and
    ''' registry type.
    ''' </summary>
    Private Sub CaricaBadge()

        'PER IL CARICAMENTO DEI BADGE SE SCELTO PRIMA UN CONTO
        On Error Resume Next
        sql = "SELECT  "
        sql = sql & vbCrLf & "  C.IdContatto, "
        sql = sql & vbCrLf & "  NomeSocietà + ' ' + C.Badge as Badge "
        sql = sql & vbCrLf & "  From contatti C inner join partitadoppia P on p.badge = C.badge"
        If IsNt(C_Conto) = False Then
            sql = sql & vbCrLf & "  where P.idconto=" & C_Conto
        End If
        If IsNt(C_tipo) = False Then
            ' Whether the query already holds "where" decides between opening the clause and
            ' adding "and". With no account and C_tipo = 2, the result is "where
            ' C.IdTipoAnagrafica =2".
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & "  and "
            Else
                sql = sql & vbCrLf & "  where "
            End If
            sql = sql & vbCrLf & "   C.IdTipoAnagrafica =" & C_tipo
        End If
        sql = sql & vbCrLf & "  group by "
        sql = sql & vbCrLf & "  C.IdContatto, "
        sql = sql & vbCrLf & "  NomeSocietà + ' ' + C.Badge "
        sql = sql & vbCrLf & "  ORDER BY NomeSocietà  + ' ' + C.Badge"
        CaricaValoriControlli.CaricaCB(DataCombo3, sql, "Badge", "idcontatto")
        ' The current badge is matched by its badge text in P_Badge, not by IdContatto. SElab also
        ' compares P_Badge with p.badge as text.
        DataCombo3.Text = CaricaValoriControlli.CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "Badge", P_Badge)

    End Sub
    ''' <summary>
    ''' Lists the projects referenced by rows of the accounting table whose name is held in
    ''' NomeContabilità, restricted to C_Conto when one is set. GROUP BY leaves one entry per
    ''' project.
    ''' </summary>
    Private Sub CaricaProgetti()
        On Error Resume Next
        sql = "SELECT id, titolobreve from progetti as V "
        sql = sql & vbCrLf & "  inner join " & NomeContabilità & " as P  ON P.Idprogettorendiconto  = V.Id "
        If IsNt(C_Conto) = False Then
            sql = sql & vbCrLf & "  where P.idconto=" & C_Conto
        End If
        sql = sql & vbCrLf & "  group by id, titolobreve "
        sql = sql & vbCrLf & "  order by titolobreve "
        CaricaValoriControlli.CaricaCB(DataCombo1, sql, "titolobreve", "id")
        DataCombo1.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)

    End Sub
    ''' <summary>
    ''' Lists the distinct currencies used by accounting rows for the selected account and project.
    ''' The LEFT JOIN keeps rows whose IdValuta has no valute entry, with a null description.
    ''' </summary>
    Private Sub CaricaValute()
        'CARICA IL PROGETTO E LA VALUTA A SECONDO DEL CONTO SELEZIONATO
        On Error Resume Next
        sql = " SELECT  P.IdValuta as idValuta ,"
        sql = sql & vbCrLf & "  valute.Descrizione as descrizione"
        sql = sql & vbCrLf & "  FROM  " & NomeContabilità & " as p  left JOIN"
        sql = sql & vbCrLf & "  valute ON valute.Id = P.IdValuta"
        If IsNt(C_Conto) = False Then
            sql = sql & vbCrLf & "  where P.idconto=" & C_Conto
        End If
        If IsNt(C_Progetto) = False Then
            ' Same rule as the other loaders: the project condition opens WHERE only if the
            ' account filter did not already do so.
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & "  and "
            Else
                sql = sql & vbCrLf & "  where "
            End If
            sql = sql & vbCrLf & "  idprogettorendiconto = "
            sql = sql & C_Progetto
        End If
        sql = sql & vbCrLf & "  GROUP BY P.IdValuta, "
        sql = sql & vbCrLf & "  valute.Descrizione"
        sql = sql & vbCrLf & "  ORDER BY "
        sql = sql & vbCrLf & "  P.IdValuta, "
        sql = sql & vbCrLf & "  valute.Descrizione"

        CaricaValoriControlli.CaricaCB(DCValute, sql, "descrizione", "idValuta")
        DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)

    End Sub
    ''' <summary>
    ''' Lists seats from elencosedi joined three times to the accounting table, on the competence,
    ''' ordinary and administrative seat columns. Without an account every seat is listed. With an
    ''' account, the WHERE on P.idconto keeps only seats used as competence seat for that account.
    ''' P1 and P2 add no columns, and GROUP BY removes the repeated rows they create.
    ''' </summary>
    Private Sub CaricaSedi()
        On Error Resume Next
        sql = "SELECT  V.idsede,Città from elencosedi as V "
        sql = sql & vbCrLf & "  left join " & NomeContabilità & " as P  ON P.Idsedecompetenza  = V.idsede "
        sql = sql & vbCrLf & "  left join " & NomeContabilità & " as P1  ON P1.Idsede  = V.idsede "
        sql = sql & vbCrLf & "  left join " & NomeContabilità & " as P2  ON P2.Idsedeamm  = V.idsede "
        If IsNt(C_Conto) = False Then
            sql = sql & vbCrLf & "  where P.idconto=" & C_Conto
        End If
        sql = sql & vbCrLf & "  group by V.idsede,Città "
        sql = sql & vbCrLf & "  order by città "

        ' One query fills both the competence combo and the administrative combo. Each combo then
        ' shows its own stored value, C_Sede or C_SedeAmm.
        CaricaValoriControlli.CaricaCB(DataCombo2, sql, "Città", "idsede")
        CaricaValoriControlli.CaricaCB(DataCombo4, sql, "Città", "idsede")

        DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "Città", "idsede", C_Sede)
        DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "Città", "idsede", C_SedeAmm)

    End Sub
    ''' <summary>
    ''' Refreshes the text of every filter combo from the stored ids without reloading any list.
    ''' </summary>
    Private Sub VisualizzaFiltri()
        On Error Resume Next
        DCTipoAnagrafica.Text = CaricaValoriControlli.CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo)

        DataContoBadge.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        DataCombo3.Text = CaricaValoriControlli.CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "Badge", P_Badge)

        DataCombo1.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)

        DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)

        DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "Città", "idsede", C_Sede)
        DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "Città", "idsede", C_SedeAmm)
    End Sub
    ''' <summary>
    ''' Runs only when the user commits a choice. An empty selection leaves every filter unchanged.
    ''' </summary>
    Private Sub DataContoBadge_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataContoBadge.SelectionChangeCommitted
        If DataContoBadge.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' Option Strict is off, so the selected value is converted to the type of C_Conto at run
        ' time.
        C_Conto = DataContoBadge.SelectedValue
        DataContoBadge.Text = DataContoBadge.GetItemText(DataContoBadge.SelectedItem)
        ' The text is replaced by the name looked up from C_Conto, so the combo shows the same
        ' account-name-plus-report form used when loading.
        If IsNt(C_Conto) = False Then
            DataContoBadge.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        End If
        ' These lists depend on C_Conto, so it must be assigned before they reload. Focus then
        ' moves to the badge combo.
        CaricaBadge()
        CaricaSedi()
        CaricaValute()
        CaricaProgetti()
        DataCombo3.Focus()
    End Sub
    ''' <summary>
    ''' On entering the combo, shows the current account name and selects all of it, so typing
    ''' replaces it.
    ''' </summary>
    Private Sub DataContoBadge_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataContoBadge.Enter

        DataContoBadge.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        With DataContoBadge
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub DataContoBadge_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataContoBadge.KeyPress
        ' Keys.Enter and the Enter key character share code 13. The typed text is not read: the
        ' combo reverts to the C_Conto name and the dependent lists reload.
        If Asc(e.KeyChar) = Keys.Enter Then
            DataContoBadge.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            CaricaBadge()
            CaricaSedi()
            CaricaValute()
            CaricaProgetti()
            DataCombo3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when ContoEconomico() is true, when Ricalcolo is false, or when the
    ''' start date is the day after F_DataBilancio. Otherwise returns a one-row SELECT summing
    ''' amounts for the period before the start date, followed by UNION.
    ''' </summary>
    Private Function SElab() As String ' costruzione della query string
        sql = ""
        Dim SqlFindID As String = ""

        If ContoEconomico() Then
            Return SqlFindID
        End If
        If Not Ricalcolo Then Return SqlFindID
        ' An empty start date is set to F_DataBilancio, so the test below always sees a date.
        If IsNt(DataInizio.Text) Then DataInizio.Text = F_DataBilancio()

        If IsNt(DataInizio.Text) = False Then
            ' DateSerial rolls a day past the month end into the next month. If F_DataBilancio is
            ' the last day of a year, the comparison date is the first day of the next year, and
            ' starting there gives no carry-forward row.
            If CDate(DataInizio.Text) <> DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio) + 1) Then
                SqlFindID = SqlFindID & "SELECT "
                ' The constant columns give the summary row the same column count and order as the
                ' SELECT placed after the closing UNION. Both lists must change together.
                SqlFindID = SqlFindID & " 0 as IDTransazione, "
                SqlFindID = SqlFindID & " " & StringaData(CDate(DataInizio.Text)) & " AS DataTransazione,"
                SqlFindID = SqlFindID & " " & StringaData(CDate(DataInizio.Text)) & " AS Datareport, "
                SqlFindID = SqlFindID & " 0 as Spunta, "
                SqlFindID = SqlFindID & " 0 As NumeroTransazione,"
                SqlFindID = SqlFindID & " '' as Città,"
                SqlFindID = SqlFindID & " 'Riporto dal periodo precedente' as Description,"
                SqlFindID = SqlFindID & " '' as Badge, "
                SqlFindID = SqlFindID & " 0 as IdValuta, "
                SqlFindID = SqlFindID & " '' as Descrizione, "
                ' Amounts are summed over the filtered rows and cast to decimal(18,2), so the
                ' carry-forward totals have two decimals.
                SqlFindID = SqlFindID & " cast(Sum(P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
                SqlFindID = SqlFindID & " cast(Sum(P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
                SqlFindID = SqlFindID & " cast(Sum(P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
                SqlFindID = SqlFindID & " cast(Sum(P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
                SqlFindID = SqlFindID & " 0 as Tasso,"
                SqlFindID = SqlFindID & " 0 as idprogettorendiconto,"
                SqlFindID = SqlFindID & "  '' as Progetto, "
                SqlFindID = SqlFindID & " 0 as IdSede, "
                SqlFindID = SqlFindID & "'' as Competenza, ''as Amm,"
                SqlFindID = SqlFindID & " 1 as seziva, "
                SqlFindID = SqlFindID & " '' as NumeroFatturaAcquisto,"
                SqlFindID = SqlFindID & " '' as DataFattura,'' as Ref_Nr"
                SqlFindID = SqlFindID & " FROM "
                SqlFindID = SqlFindID & " " & NomeContabilità & " AS P "
                ' The SELECT text holds no "where" until the first filter, so that filter opens
                ' the clause and later ones add "and".
                If IsNt(C_Conto) = False Then
                    If InStr(1, SqlFindID, "where") Then
                        SqlFindID = SqlFindID & vbCrLf & "  and "
                    Else
                        SqlFindID = SqlFindID & vbCrLf & "  where "
                    End If
                    SqlFindID = SqlFindID & vbCrLf & "  P.idconto = " & C_Conto
                End If

                ' With CheckBox4 checked, excludes every row whose transaction number and seat
                ' also appear on a row of either closing account.
                If CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If InStr(1, SqlFindID, "where") Then
                        SqlFindID = SqlFindID & vbCrLf & "  and "
                    Else
                        SqlFindID = SqlFindID & vbCrLf & "  where "
                    End If
                    SqlFindID = SqlFindID & " (NOT EXISTS"
                    SqlFindID = SqlFindID & " (SELECT  * FROM  " & NomeContabilità & " AS B "
                    SqlFindID = SqlFindID & "  WHERE"
                    SqlFindID = SqlFindID & " (B.NumeroTransazione = P.NumeroTransazione"
                    SqlFindID = SqlFindID & " and B.idsede = P.idsede)"
                    SqlFindID = SqlFindID & " and ("
                    SqlFindID = SqlFindID & " b.idconto = " & Id_contoChiusuraE()
                    SqlFindID = SqlFindID & " or"
                    SqlFindID = SqlFindID & " b.idconto = " & Id_contoChiusuraP()
                    SqlFindID = SqlFindID & "))) "
                End If

                ' Check1 restricts the sum to rows without a badge and then ignores P_Badge.
                ' Otherwise P_Badge, with quotes doubled, selects a single badge.
                If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If InStr(1, SqlFindID, "where") Then
                        SqlFindID = SqlFindID & vbCrLf & "  and "
                    Else
                        SqlFindID = SqlFindID & vbCrLf & "  where "
                    End If
                    SqlFindID = SqlFindID & " p.badge is null  "
                Else

                    If IsNt(P_Badge) = False Then
                        If InStr(1, SqlFindID, "where") Then
                            SqlFindID = SqlFindID & vbCrLf & "  and "
                        Else
                            SqlFindID = SqlFindID & vbCrLf & "  where "
                        End If
                        SqlFindID = SqlFindID & " ( p.badge = '"
                        SqlFindID = SqlFindID & Replace(P_Badge, "'", "''")
                        SqlFindID = SqlFindID & "' "
                        SqlFindID = SqlFindID & ") "
                    End If

                End If

                If IsNt(DataInizio.Text) = False Then
                    If InStr(1, SqlFindID, "where") Then
                        SqlFindID = SqlFindID & vbCrLf & "  and "
                    Else
                        SqlFindID = SqlFindID & vbCrLf & "  where "
                    End If
                    ' Check2 chooses whether the period is measured on the transaction date or the
                    ' report date.
                    If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                        SqlFindID = SqlFindID & " datatransazione  "
                    Else
                        SqlFindID = SqlFindID & " DataReport  "
                    End If
                    Dim strdat As Date
                    strdat = CDate(DataInizio.Text)
                    ' After the balance date, the range runs from the balance date to the start
                    ' date. Otherwise it runs from the first of January of the start date's year
                    ' to the start date.
                    If strdat > F_DataBilancio() Then
                        SqlFindID = SqlFindID & "  between " & MinoreStringaData(F_DataBilancio()) & " and " & MaggioreStringaData(CDate(DataInizio.Text))
                    Else
                        SqlFindID = SqlFindID & "  between " & StringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1)) & " and " & MaggioreStringaData(CDate(DataInizio.Text))
                    End If

                End If
                ' Narrows the carry-forward row to the project held in Id_Progetto.
                If IsNt(Id_Progetto) = False Then

                    If InStr(1, SqlFindID, "where") Then
                        SqlFindID = SqlFindID & vbCrLf & "  and "
                    Else
                        SqlFindID = SqlFindID & vbCrLf & "  where "
                    End If
                    SqlFindID = SqlFindID & " idprogettorendiconto = "
                    SqlFindID = SqlFindID & Id_Progetto

                End If

                ' The competence seat and administrative seat filters are independent. When both
                ' are set, a row must match both.
                If IsNt(C_Sede) = False Then
                    If InStr(1, SqlFindID, "where") Then
                        SqlFindID = SqlFindID & vbCrLf & "  and "
                    Else
                        SqlFindID = SqlFindID & vbCrLf & "  where "
                    End If

                    SqlFindID = SqlFindID & " ( idsedecompetenza = "
                    SqlFindID = SqlFindID & C_Sede
                    SqlFindID = SqlFindID & " )"

                End If

                If IsNt(C_SedeAmm) = False Then
                    If InStr(1, SqlFindID, "where") Then
                        SqlFindID = SqlFindID & vbCrLf & "  and "
                    Else
                        SqlFindID = SqlFindID & vbCrLf & "  where "
                    End If

                    SqlFindID = SqlFindID & "  (P.idsedeamm = "
                    SqlFindID = SqlFindID & C_SedeAmm
                    SqlFindID = SqlFindID & ") "

                End If
                ' The returned text ends in UNION, so the caller must append a SELECT with
                ' matching columns.
                SqlFindID = SqlFindID & " UNION "
            End If
        End If
        Return SqlFindID

    End Function

    ''' <summary>
    ''' Leaves when the row count fails the IsNt test.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        On Error Resume Next
        ' Saves the scroll position and current row index in PosStartR and PosDgvR before leaving
        ' the form.
        PosStartR = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgvR = DataGrid1.CurrentRow.Index

        Cursor = System.Windows.Forms.Cursors.AppStarting ' trasforma il cursore

        ' The transaction number and seat of the current row are handed over through N_transizione
        ' and Sede_Passaggio before Sm_Conti opens. Because errors are skipped, they can keep
        ' earlier values if there is no current row.
        N_transizione = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        On Error Resume Next
        Sede_Passaggio = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        LoadForm("Sm_Conti", True)
        ' The form is hidden, not closed, so its filters and grid position remain available.
        Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Closes the form, discarding it, unlike the Hide used when opening Sm_Conti.
    ''' </summary>
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click

        Close()

    End Sub
End Class
