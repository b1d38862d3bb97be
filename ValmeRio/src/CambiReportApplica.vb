''' <summary>
''' Lets the user pick a project, its report currency and a date range, then shows exchange-rate
''' statistics and the rows whose stored rate TassoPD differs from the InforEuro rate, and applies
''' or unlocks rates on the PartitaDoppia rows. C_progetto, C_valuta and C_quale carry the chosen
''' project, currency and CambiWhat choice between handlers, and most actions refuse to run until
''' IsNt passes on them and both date boxes hold dates. Load fills the combos, reads the project's
''' saved CambiWhat choice through CaricaC_quale and fills DataGrid2 through EstraiTassi, while
''' choosing a project refreshes DataGridCambi through Ridimensiona. The Option radio buttons act as
''' commands that uncheck themselves when done, and some of them hide this form and open another
''' with Ripeti set. Closing can save the choice and the date options to the project, and it drops
''' the per-PC CambiaDiretto tables.
''' </summary>
Public Class CambiReportApplica
 ''' <summary>
 ''' Val_Data and valida are the in/out pair handed to Formatta_data by both date boxes' Enter key
 ''' handlers: the box text goes in, and the formatted text and a validity flag come back.
 ''' </summary>
 Dim Val_Data As String
    Dim valida As Boolean

    Dim C_TempVal As Double
	''' <summary>
	''' C_progetto, C_valuta and C_quale hold the ids of the chosen project, Valute currency and
	''' CambiWhat entry; they are set to 0 to clear a choice, and the Option handlers and unlock
	''' commands test them with IsNt before running.
	''' </summary>
	Dim C_progetto As Double
	Dim C_valuta As Double
	Dim C_quale As Double
	''' <summary>
	''' Command02 feeds DataGrid2 in EstraiTassi on connection cs, and Command03 feeds DataGridCambi
	''' in Ridimensiona on cs2; each is rebuilt from its connection on every refresh, so the New
	''' instances here are replaced before use.
	''' </summary>
	Dim Command02 As New SqlClient.SqlCommand
	Dim Command03 As New SqlClient.SqlCommand
	''' <summary>
	''' C_Dat_L takes the project's DateReportLocked whenever the project dates are loaded from
	''' progetti; F3 and the double-click handlers keep its old value when the field is NULL.
	''' </summary>
	Dim C_Dat_L As Date
	''' <summary>
	''' Keeps the exact SQL text last used to fill DataGrid2.
	''' </summary>
	Dim StringaExportDataGrid2 As String

	Private Sub CommandClose_Click(sender As System.Object, e As System.EventArgs) Handles CommandClose.Click
		'chiude la maschera
		On Error Resume Next
		Me.Close()
	End Sub

	'UPGRADE_WARNING: Event CambiReportApplica.Activate may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
	Private Sub CambiReportApplica_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Ripeti is cleared before reloading, so each time the flag is set it triggers exactly one
        ' reload of C_quale and its check boxes; other activations do nothing.
        If Variabili.Ripeti = True Then
            Variabili.Ripeti = False
            CaricaC_quale()
        End If
	End Sub

	Private Sub CambiReportApplica_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
   Handles Me.FormClosing
        ' The global currency id is reset whatever the user answers below.
        VariabiliComuni.Id_Valuta = 0
        Dim Rif As Object
        ' Nothing is written to the database unless the user answers Yes; the temporary tables are
        ' dropped and Back_Form runs either way.
        If MsgBox(S_AskUpdateParTassi, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If IsNt(C_quale) = False Then
                SalvaQualeCambioProgetto(C_progetto, C_quale)
            End If

            ' For any CambiWhat choice other than 3 and 7 the date options are forced to Check51
            ' and Check2 checked and Check50 cleared before saving, the same state CaricaC_quale
            ' shows for those choices while the boxes are disabled.
            If C_quale <> 3 And C_quale <> 7 Then
                Check50.Checked = 0
                Check51.Checked = 1
                Check2.CheckState = System.Windows.Forms.CheckState.Checked
            End If

            ' SalvaDataCambiProgetto receives the Check51 and Check2 controls themselves, so the
            ' states forced above are what it reads.
            SalvaDataCambiProgetto(C_progetto, Check51, Check2)

            ' The CambiFissi rows are selected by the global VariabiliComuni.Id_Progetto, while
            ' the PROGETTI update below is selected by C_progetto.
            cn.Execute("UPDATE CambiFissi Set  idSedeLocale = " & Id_SedeGlobale & " WHERE IdProgetto=" & VariabiliComuni.Id_Progetto)

            ' FieldPrev becomes 0 when Id_SedeGlobale is 1 and 1 for any other value.
            If Id_SedeGlobale = 1 Then
                cn.Execute("UPDATE PROGETTI Set  FieldPrev =0 WHERE Id=" & C_progetto)
            Else
                cn.Execute("UPDATE PROGETTI Set  FieldPrev =1 WHERE Id=" & C_progetto)
            End If
        End If
        ' From here errors are ignored, so dropping a table that does not exist does not stop the
        ' close.
        On Error Resume Next
        ' The table names end with NomePc, so each computer drops only its own copies.
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)
        Back_Form()

    End Sub
	'UPGRADE_WARNING: Event CambiReportApplica.Load may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub CambiReportApplica_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The AppStarting cursor stays until the reset near the end; with On Error Resume Next
        ' below, a failing step still reaches that reset.
        Cursor = System.Windows.Forms.Cursors.AppStarting

        ' An empty accounting name defaults to Partitadoppia, so the ReportLocked update and
        ' EstraiTassi below have a table name to use.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        ' Every later step runs even if an earlier one fails, so the form can open with partly
        ' filled combos and grids.
        On Error Resume Next
        C_progetto = 0
        C_quale = 0

        ' The CambiWhat text comes from the column named by the client's language code in
        ' Id_LinguaClient, the same column CaricaC_quale reads later.
        sql = "select ID, " & Id_LinguaClient & " as descrizione from CambiWhat order by descrizione"
        CaricaCB(DcQuale, sql, "descrizione", "ID")

        ' Cleared so that no entry shows until CaricaC_quale puts in the project's saved choice.
        DcQuale.Text = ""

        ' Without a global project id C_progetto stays 0, and the project-based steps below find
        ' nothing.
        If IsNt(Id_Progetto) = False Then
            C_progetto = Id_Progetto

        End If

        ' Translation runs before the project title is appended to Label36; in the other order the
        ' translated text would overwrite the title.
        TraduciFormCambiReportApplica()

        AggiornaDataFattura(C_progetto)

        Label36.Text = Label36.Text & " " & F_TitoloProgetto(C_progetto)

        ' C_valuta starts as the project's report currency from F_ValutaReport.
        C_valuta = F_ValutaReport(C_progetto)

        ' Only NULL ReportLocked values on this project change, becoming 0; rows that already hold
        ' a value keep it.
        sql = " Update " & NomeContabilità & " set ReportLocked =0   where    ReportLocked is null "
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  idprogettorendiconto = " & C_progetto
        cn.Execute(sql)


        ' CaricaC_quale sets the check boxes and DataRep that the DataFat and DataRep lines at the
        ' end of Load then read.
        CaricaC_quale()

        ' When the two date boxes do not both hold valid dates, the statistics cover all of the
        ' project's rows.
        EstraiTassi()

        DataDef = Funzioni_datadefinitiva.Id_DataBilancio

        ' CaricaDcProgetti replaces the project list and puts the current project's title back in
        ' the box.
        CaricaDcProgetti()


        sql = "select ID, descrizione from Valute order by descrizione"
        CaricaCB(DCValute, sql, "descrizione", "ID")


        ' The visible texts are set from the ids after both lists are loaded.
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto)
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_valuta)


        ' From here the accounting name is always Partitadoppia, whatever it held when the queries
        ' above were built.
        NomeContabilità = "Partitadoppia"
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        On Error Resume Next
        sql = ""
        ' DataFat follows Check2. DataRep 1 means report date and 0 means summary date, matching
        ' whichever of Check51 and Check50 is checked below.
        DataFat = Check2.CheckState
        DataRep = 1


        ' This is a single-line If: when Check50 is checked DataRep becomes 0; otherwise Check51
        ' is checked and DataRep keeps 1.
        If Check50.CheckState = System.Windows.Forms.CheckState.Checked Then DataRep = 0 Else Check51.CheckState = System.Windows.Forms.CheckState.Checked

        Exit Sub
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub CaricaDcProgetti()
        On Error Resume Next

        ' Only projects with at least one PartitaDoppia row dated after the balance date
        ' Id_DataBilancio are listed; projects whose rows all fall on or before that date are left
        ' out.
        sql = "Select id,titolobreve from progetti PP"
        sql = sql & vbCrLf & "  where exists"
        sql = sql & vbCrLf & "   (select idprogettorendiconto from PartitaDoppia P "
        sql = sql & vbCrLf & "  where P.idprogettorendiconto = PP.id "
        sql = sql & vbCrLf & "  and DataTransazione > " & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & "  ) "
        sql = sql & vbCrLf & "  order by titolobreve"

        CaricaCB3(DcProgettoL, sql, "titolobreve", "id")
        ' The text is set back to the current project's title after reloading, even when that
        ' project is not in the new list.
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto)

    End Sub

    Private Sub DcProgettoL_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        ' With no item selected the handler returns and C_progetto is unchanged.
        If (DcProgettoL.SelectedValue Is Nothing) Then Return
        C_progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)

        Cursor = System.Windows.Forms.Cursors.Default

        ' Ridimensiona fills DataGridCambi for the new project at once.
        Ridimensiona()

        ' The currency is cleared because it belonged to the previous project; moving focus to
        ' DCValute runs its Enter handler, which reloads C_valuta from the new project's report
        ' currency.
        C_valuta = 0

        DCValute.Focus()

    End Sub


    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        ' When IsNt flags the current id, it is normalized to 0 before the title lookup.
        If IsNt(C_progetto) = True Then
            C_progetto = 0
        End If
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto)
        ' Selecting the whole text lets typed characters replace it, ready for an F8 search.
        DcProgettoL.Select(0, Len(DcProgettoL.Text))
    End Sub

    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As KeyPressEventArgs) Handles DcProgettoL.KeyPress
        ' Enter is swallowed, and focus moves to the currency only once a project is chosen.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
            e.Handled = True
            If IsNt(C_progetto) = False Then DCValute.Focus()
        End If

    End Sub

    Private Sub DcProgettoL_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgettoL.Leave
        On Error Resume Next

        ' Leaving the box re-reads the project's CambiWhat choice and, only when DataInizio holds
        ' no valid date, fills both dates from the project's IdDateStart and IdDateProroga; dates
        ' already typed are kept.
        If IsNt(C_progetto) = False Then
            CaricaC_quale()
            If IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then

                With rrcd1
                    .Open("select * from progetti where id = " & C_progetto, cn,
                        ADODB.CursorTypeEnum.adOpenKeyset,
                        ADODB.LockTypeEnum.adLockPessimistic)
                    If Not .EOF Then
                        DataInizio.Text = .Fields("IdDateStart").Value
                        DataFine.Text = .Fields("IdDateProroga").Value
                        C_Dat_L = .Fields("DateReportLocked").Value
                    End If
                    .Close()
                End With
            End If

        End If
    End Sub

    Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        ' Delete clears the project choice, and the title lookup for id 0 then sets the box text.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_progetto = 0
            DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto)
            On Error Resume Next
        End If

        ' Shift = 0 compares the Boolean with 0, so these keys act only without Shift held; F8
        ' lists the projects whose short title contains the typed text.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"


            ' The base query has no WHERE, so this check adds WHERE before the filter.
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' Typing alp and pressing F8 gives LIKE '%alp%'; the typed text passes through
            ' Controlla_Likestringa first.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(Me.DcProgettoL.Text) & "%' "

            sql = sql & vbCrLf & "  order by titolobreve"

            CaricaCB3(DcProgettoL, sql, "TitoloBreve", "id")

            On Error Resume Next

            ' After the list reloads, the box shows the current project's title again, replacing
            ' the search text.
            DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto)
            With DcProgettoL
                .Select(0, Len(.Text))
            End With
        End If

        ' F9 lists the projects that have at least one row with idValuta above 1001 and a
        ' transaction date between the two date boxes; GROUP BY collapses the one row per matching
        ' ledger row that the join produces into one row per project.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            ' cerco solo i progetti che hanno sull'arco in quel periodo una transazione

            sql = "Select id,titolobreve from progetti "
            sql = sql & vbCrLf & " INNER JOIN PARTITADOPPIA ON id = partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " where idValuta > 1001"
            ' StringaData formats each box text for SQL, and BETWEEN includes both ends of the
            ' range.
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
            sql = sql & vbCrLf & " GROUP BY id,titolobreve "
            sql = sql & vbCrLf & " order by titolobreve"

            CaricaCB3(DcProgettoL, sql, "TitoloBreve", "id")

            On Error Resume Next
            DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto)
            With DcProgettoL
                .Select(0, Len(.Text))
            End With
        End If

        ' F3 reloads the date range and C_Dat_L from the project record, overwriting any dates
        ' typed in.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            If IsNt(C_progetto) = False Then
                With rrcd1
                    .Open("select * from progetti where id = " & C_progetto, cn,
                        ADODB.CursorTypeEnum.adOpenKeyset,
                        ADODB.LockTypeEnum.adLockPessimistic)
                    If Not .EOF Then
                        DataInizio.Text = .Fields("IdDateStart").Value
                        DataFine.Text = .Fields("IdDateProroga").Value
                        ' A NULL DateReportLocked leaves C_Dat_L at its previous value.
                        If Not IsDBNull(.Fields("DateReportLocked").Value) Then C_Dat_L = .Fields("DateReportLocked").Value
                    End If
                    .Close()
                End With
            End If

        End If
    End Sub

	''' <summary>
	''' Fills DataGrid2 with the lowest, highest and average TassoCambio for each currency over the
	''' project's rows in the NomeContabilità table.
	''' </summary>
	Private Sub EstraiTassi()

		Dim rsB As DataTable
        ' With no project nothing is queried, and DataGrid2 keeps its previous contents.
        If IsNt(C_progetto) = True Then
            Exit Sub
        End If

        sql = "SELECT     "

        sql += vbCrLf & "  valute.Descrizione, "

        sql = sql & vbCrLf & "  MIN(" & NomeContabilità & ".TassoCambio) AS Min, "
        sql = sql & vbCrLf & "  MAX(" & NomeContabilità & ".TassoCambio) AS Max,"
        sql = sql & vbCrLf & "  AVG(" & NomeContabilità & ".TassoCambio) As Media"

        sql = sql & vbCrLf & "  FROM        " & NomeContabilità & " "
        ' The LEFT JOIN keeps rows whose IdValuta has no Valute entry; they form one group with a
        ' NULL description.
        sql = sql & vbCrLf & "  left JOIN valute ON " & NomeContabilità & ".IdValuta = valute.Id"
        sql = sql & vbCrLf & "  where " & NomeContabilità & ".idprogettorendiconto =" & C_progetto

        ' Rows with a NULL or zero rate are excluded so that an unset rate does not pull MIN to 0
        ' or lower the average: rates 1.10, 0 and 1.30 average 1.20 here instead of 0.80.
        sql += vbCrLf & "  And not (TassoCambio is Null or TassoCambio =0)"

        ' The DataReport period filter applies only when both boxes hold valid dates; otherwise
        ' all of the project's dates count.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If IsDate(DataInizio.Text) And IsDate(DataFine.Text) Then
                sql = sql & vbCrLf & "  and " & NomeContabilità & ".DataReport between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
            End If
        End If

        sql += vbCrLf & "  GROUP BY valute.Descrizione"

        ' Apri_Cs opens cs for the command below, and Cs_close closes it once the table is loaded.
        Call Apri_Cs()

        rsB = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        rsB.Clear()

        ' Load reads the whole result into rsB before the connection is closed, so the grid works
        ' from the in-memory table afterwards.
        rsB.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()

        Dim sourceB As New BindingSource(rsB, Nothing)

        ' The grid is writable only while the new source is bound and the header cells are
        ' replaced, and it is set read-only again below.
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = sourceB

        If DataGrid2.DataSource Is Nothing = False Then
            For Each columnB As DataGridViewColumn In DataGrid2.Columns
                ' Wrapping each header cell in DataGridViewAutoFilterColumnHeaderCell gives every
                ' column a filter drop-down.
                columnB.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(columnB.HeaderCell)
                columnB.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If


        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)

        DataGrid2.ReadOnly = True
        ' Only the column sizing below ignores errors; a failure in the query above goes to the
        ' caller's error handling.
        On Error Resume Next
        'stringa colonne

        DataGrid2.Columns(0).Width = 40

        ' Column 0 is Descrizione; the Min, Max and Media columns after it show four decimals, so
        ' 1.2 appears as 1.2000.
        For i = 1 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next


    End Sub

	Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
		' This runs only on a user click, so DataFat follows what the user clicked.
		DataFat = Check2.CheckState
	End Sub

	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
		With DataFine
			.Select(0, Len(.Text))
		End With
	End Sub
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter passes the typed date through Formatta_data; an invalid date keeps focus in the
        ' box with its text unchanged, and a valid one is written back before focus moves to
        ' DcQuale.
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            eventArgs.Handled = True


            If IsNt(DataFine.Text) = False Then
                Val_Data = DataFine.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then Exit Sub
                DataFine.Text = Val_Data
                DcQuale.Focus()
            End If

        End If
    End Sub
	''' <summary>
	''' Double-clicking resets both dates to the project's own IdDateStart and IdDateProroga and
	''' recomputes DataGrid2 for that span.
	''' </summary>
	Private Sub DataInizio_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataInizio.DoubleClick
		If IsNt(C_progetto) = False Then
			With rrcd1
				.Open("select * from progetti where id = " & C_progetto, cn,
				ADODB.CursorTypeEnum.adOpenKeyset,
				ADODB.LockTypeEnum.adLockPessimistic)
				If Not .EOF Then
					DataInizio.Text = .Fields("IdDateStart").Value
					DataFine.Text = .Fields("IdDateProroga").Value
					If Not IsDBNull(.Fields("DateReportLocked").Value) Then C_Dat_L = .Fields("DateReportLocked").Value
				End If
				.Close()
			End With
			EstraiTassi()
		End If
	End Sub

	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		With DataInizio
			.Select(0, Len(.Text))
		End With
	End Sub
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' This works like DataFine's handler, but a valid date moves focus on to DataFine, so
        ' Enter walks from start date to end date to the CambiWhat choice.
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            eventArgs.Handled = True

            If IsNt(DataInizio.Text) = False Then
                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then Exit Sub
                DataInizio.Text = Val_Data
                DataFine.Focus()
            End If
        End If
    End Sub
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted
        If (DCValute.SelectedValue Is Nothing) Then Return
        ' The chosen currency replaces C_valuta and is copied to C_TempVal; focus then moves to
        ' DataInizio, next in the entry order.
        C_valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        C_TempVal = C_valuta
        Cursor = System.Windows.Forms.Cursors.Default
        DataInizio.Focus()
    End Sub

    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        If IsNt(C_progetto) = False Then
            ' Each time the box is entered with a project set, C_valuta is reloaded from the
            ' project's report currency, so a currency picked earlier is replaced by the project's
            ' own.
            C_valuta = F_ValutaReport(C_progetto)
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_valuta)
        End If

        ' The accounting name is reset here too, because EstraiTassi, which runs when the box is
        ' left, builds its query from it.
        NomeContabilità = "Partitadoppia"
        DCValute.Select(0, Len(DCValute.Text))
    End Sub

    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As KeyPressEventArgs) Handles DCValute.KeyPress
        ' Enter and Tab are swallowed and move on to the dates only once a currency is set.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            If IsNt(C_valuta) = False Then DataInizio.Focus()
        End If
    End Sub
    Private Sub DCValute_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles DCValute.Leave
        On Error Resume Next
        ' Leaving the currency box recomputes DataGrid2; the statistics are grouped by currency
        ' for the whole project rather than limited to C_valuta.
        EstraiTassi()
    End Sub

    Private Sub DCValute_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DCValute.DoubleClick
        ' This does the same reload and recompute as double-clicking DataInizio.
        If IsNt(C_progetto) = False Then
            With rrcd1
                .Open("select * from progetti where id = " & C_progetto, cn,
                ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    DataInizio.Text = .Fields("IdDateStart").Value
                    DataFine.Text = .Fields("IdDateProroga").Value
                    If Not IsDBNull(.Fields("DateReportLocked").Value) Then C_Dat_L = .Fields("DateReportLocked").Value
                End If
                .Close()
            End With
            EstraiTassi()
        End If
    End Sub
    Private Sub DcQuale_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcQuale.SelectionChangeCommitted
        If (DcQuale.SelectedValue Is Nothing) Then Return
        ' The choice is kept in C_quale even when the user declines to save it.
        C_quale = DcQuale.SelectedValue
        DcQuale.Text = DcQuale.GetItemText(DcQuale.SelectedItem)

        If MsgBox(S_AskUpdateDati, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The choice is saved for the chosen project, and only when the user answers Yes.
            SalvaQualeCambioProgetto(C_progetto, C_quale)
        End If


        ' Only choices 3 and 7 let the user change the date options; for any other value the three
        ' boxes are disabled, and their check states are left as they are.
        If C_quale <> 3 And C_quale <> 7 Then
            Check51.Enabled = False
            Check50.Enabled = False
            Check2.Enabled = 0
        Else
            Check51.Enabled = True
            Check50.Enabled = True
            Check2.Enabled = 1
        End If
    End Sub

    Private Sub DcQuale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcQuale.Enter
        On Error Resume Next
        DcQuale.Select(0, Len(DcQuale.Text))
    End Sub

    Private Sub DcQuale_KeyPress(ByVal eventSender As System.Object, ByVal e As KeyPressEventArgs) Handles DcQuale.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            ' Enter or Tab applies the same enabling rule from the current C_quale without asking
            ' to save, and the key is not marked as handled.
            If IsNt(C_quale) = False Then
                If C_quale <> 3 And C_quale <> 7 Then
                    Check51.Enabled = False
                    Check50.Enabled = False
                    Check2.Enabled = 0
                Else
                    Check51.Enabled = True
                    Check50.Enabled = True
                    Check2.Enabled = 1
                End If
            End If
        End If
    End Sub
    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        ' The radio button works as a command: checking it runs the action, and the code then
        ' unchecks it, which raises this event again with Checked False and lands in the empty
        ' Else; every failed check also unchecks it, so the button does not stay selected.
        If eventSender.Checked Then

            If IsNt(C_progetto) = True Then Option1.Checked = False : Exit Sub
            If IsNt(C_valuta) = True Then Option1.Checked = False : Exit Sub
            ' Both boxes must hold valid dates because CDate converts them below.
            If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Or
                IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
                Option1.Checked = False : Exit Sub
            End If

            If MsgBox("InforEuro - " & S_ApplicoCambio, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Option1.Checked = False : Exit Sub

            Cursor = System.Windows.Forms.Cursors.AppStarting

            ProgressBar1.Visible = True
            ProgressBar2.Visible = True
            ' The InforEuro rates are applied first with 1 as the third argument; the report rates
            ' follow, also with 1, only if the user confirms a second question.
            Applica_NewTassiEuro(C_progetto, 0, 1, CDate(DataInizio.Text), CDate(DataFine.Text), False, False, False)

            If MsgBox(S_ApplicoCambioReport, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Applica_NewTassiReport(C_progetto, CDate(DataInizio.Text), CDate(DataFine.Text), 1, DCValute.Text, C_valuta)
            End If

            Option1.Checked = False
            Cursor = System.Windows.Forms.Cursors.Default
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
            MsgBox("Done !!!!")
        Else

        End If
    End Sub

    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        If eventSender.Checked Then
            If IsNt(C_progetto) = True Then Option2.Checked = False : Exit Sub
            If IsNt(C_valuta) = True Then Option2.Checked = False : Exit Sub
            If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Or
                IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
                Option2.Checked = False : Exit Sub
            End If

            If MsgBox(S_ApplicoCambio, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Option2.Checked = False : Exit Sub

            Cursor = System.Windows.Forms.Cursors.AppStarting

            ' CreaCambiIEMedi and CaricaPeriodiInterimInCambiAvgIE run for this project before
            ' both apply steps, which use 6; here the report rates are applied without a second
            ' question.
            CreaCambiIEMedi()
            CaricaPeriodiInterimInCambiAvgIE(C_progetto)
            Applica_NewTassiEuro(C_progetto, 0, 6, CDate(DataInizio.Text), CDate(DataFine.Text), False, False, False)
            Applica_NewTassiReport(C_progetto, CDate(DataInizio.Text), CDate(DataFine.Text), 6, DCValute.Text, C_valuta)

            Option2.Checked = False
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
            Cursor = System.Windows.Forms.Cursors.Default
            MsgBox("Done !!!!")
        End If
    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
        If eventSender.Checked Then

            If IsNt(C_progetto) = True Then Option4.Checked = False : Exit Sub
            If IsNt(C_valuta) = True Then Option4.Checked = False : Exit Sub
            If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Or
                IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
                Option4.Checked = False : Exit Sub
            End If
            If MsgBox(S_ApplicoCambio, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Option4.Checked = False : Exit Sub
            ' This handler keeps the default cursor during the work; both apply steps use 2, and
            ' the report step runs only if the user confirms.
            Cursor = System.Windows.Forms.Cursors.Default
            ProgressBar1.Visible = True
            ProgressBar2.Visible = True
            Applica_NewTassiEuro(C_progetto, 0, 2, CDate(DataInizio.Text), CDate(DataFine.Text), False, False, False)
            If MsgBox(S_ApplicoCambioReport, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Applica_NewTassiReport(C_progetto, CDate(DataInizio.Text), CDate(DataFine.Text), 2, DCValute.Text, C_valuta)
            End If
            Option4.Checked = False
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
            MsgBox("Done !!!!")
        Else

        End If
    End Sub
    Private Sub Option6_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option6.CheckedChanged
        If eventSender.Checked Then

            ' Only the project and currency are checked, because no step in this handler uses the
            ' date boxes.
            If IsNt(C_progetto) = True Then Option6.Checked = False : Exit Sub
            If IsNt(C_valuta) = True Then Option6.Checked = False : Exit Sub

            If MsgBox(S_ApplicoCambio, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Option6.Checked = False : Exit Sub
            NomeContabilità = "Partitadoppia"
            ' The global project id is set just before LoadForm and cleared to 0 right after it,
            ' with Ripeti set before the Cambi form opens.
            Id_Progetto = C_progetto
            Cursor = System.Windows.Forms.Cursors.AppStarting

            Ripeti = True
            LoadForm("Cambi", True)
            ' This form is hidden rather than closed, so its fields keep their values while the
            ' other form is open.
            Me.Hide()
            Cursor = System.Windows.Forms.Cursors.Default
            Id_Progetto = 0
        Else

        End If
    End Sub

    Private Sub Option7_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option7.CheckedChanged
        If eventSender.Checked Then
            If IsNt(C_progetto) = True Then Option7.Checked = False : Exit Sub
            If IsNt(C_valuta) = True Then Option7.Checked = False : Exit Sub
            If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Or
               IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
                Option7.Checked = False : Exit Sub
            End If

            If MsgBox("UN - " & S_ApplicoCambio, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Option7.Checked = False : Exit Sub

            Cursor = System.Windows.Forms.Cursors.AppStarting

            ' From here errors do not escape; Err.Number is checked after each apply step to show
            ' the error, reset the button, progress bar and cursor, and stop.
            On Error Resume Next
            ProgressBar1.Visible = True

            ' Tp is 1, or 2 when F_UsaUic returns True; the report step below always passes 5.
            Dim Tp As Integer = 1
            If F_UsaUic() = True Then Tp = 2

            Applica_NewTassiEuro(C_progetto, 0, Tp, CDate(DataInizio.Text), CDate(DataFine.Text), False, False, False)
            If Err.Number <> 0 Then MsgBox(Err.Description) : Option7.Checked = False : ProgressBar1.Visible = False : Cursor = System.Windows.Forms.Cursors.Default : Exit Sub

            If MsgBox(S_ApplicoCambioReport, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Applica_NewTassiReport(C_progetto, CDate(DataInizio.Text), CDate(DataFine.Text), 5, DCValute.Text, C_valuta)
            End If
            ' Err.Number can be non-zero here only if the report step failed, since an earlier
            ' error already left the handler above.
            If Err.Number <> 0 Then MsgBox(Err.Description) : Option7.Checked = False : ProgressBar1.Visible = False : ProgressBar2.Visible = False : Cursor = System.Windows.Forms.Cursors.Default : Exit Sub
            Option7.Checked = False
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
            Cursor = System.Windows.Forms.Cursors.Default
            MsgBox("Done !!!!")
        Else

        End If
    End Sub
    Private Sub Option8_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option8.CheckedChanged
        If eventSender.Checked Then

            If IsNt(C_progetto) = True Then Option8.Checked = False : Exit Sub
            If IsNt(C_valuta) = True Then Option8.Checked = False : Exit Sub
            If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Or
                IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
                Option8.Checked = False : Exit Sub
            End If


            ' Id_Progetto is set before the confirmation, so it stays set even when the user
            ' answers No.
            Id_Progetto = C_progetto
            If MsgBox(S_ApplicoCambio, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Option8.Checked = False : Exit Sub

            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
            ' CBool(Check2.CheckState) is True for a checked box and False for an unchecked one,
            ' and DataRep passes the report or summary date choice kept by Check50 and Check51.
            GiraImportiInValutaDiRendicontazione(CDate(DataInizio.Text), CDate(DataFine.Text), CBool(Check2.CheckState), DataRep, C_progetto, C_valuta)

            If IsNt(C_progetto) = False Then
                Id_Progetto = C_progetto
            End If

            Ripeti = True
            ' CambiTabella is opened with Ripeti set and this form is hidden; the button is
            ' unchecked only after that.
            LoadForm("CambiTabella", True)
            Me.Hide()
            Option8.Checked = False

        Else

        End If
    End Sub

    Private Sub Option9_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option9.CheckedChanged
        If eventSender.Checked Then
            If IsNt(C_progetto) = True Then Option9.Checked = False : Exit Sub
            If IsNt(C_valuta) = True Then Option9.Checked = False : Exit Sub
            If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Or
                IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
                Option9.Checked = False : Exit Sub
            End If

            If MsgBox(S_ApplicoCambio, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Option9.Checked = False : Exit Sub

            ' CaricaPeriodiInterimInCambiFissi runs right after the confirmation, before the
            ' conversion and before the CambiFissi form opens.
            CaricaPeriodiInterimInCambiFissi(C_progetto, C_valuta)

            Cursor = System.Windows.Forms.Cursors.AppStarting

            NomeContabilità = "Partitadoppia"
            ProgressBar1.Visible = True


            ' The button is unchecked before the conversion, so an error exit below still leaves
            ' it unselected.
            Option9.Checked = False
            Cursor = System.Windows.Forms.Cursors.Default
            On Error Resume Next
            ' The parentheses around C_valuta pass a copy, so the called routine cannot change
            ' this form's currency even through a ByRef parameter.
            GiraImportiInValutaDiRendicontazione(CDate(DataInizio.Text), CDate(DataFine.Text), CBool(Check2.CheckState), DataRep, C_progetto, (C_valuta))
            ' On failure the error is shown and the handler stops before opening CambiFissi.
            If Err.Number <> 0 Then MsgBox(Err.Description) : ProgressBar1.Visible = False : Exit Sub

            If IsNt(C_progetto) = False Then
                Id_Progetto = C_progetto
            End If

            If IsNt(C_valuta) = False Then
                Id_Valuta = C_valuta
            End If

            If IsNt(C_progetto) = True Then Exit Sub
            If IsNt(C_valuta) = True Then Exit Sub

            Id_Progetto = C_progetto
            Ripeti = True
            LoadForm("cambiFissi", True)
            ' Once LoadForm has run, the CambiFissi form receives this form's date range and
            ' Check2 state, and its Option50 and Option51 mirror Check50 and Check51.
            CambiFissi.DataInizio.Text = DataInizio.Text
            CambiFissi.DataFine.Text = DataFine.Text
            CambiFissi.Check2.CheckState = Check2.CheckState
            If Check50.CheckState = System.Windows.Forms.CheckState.Checked Then
                CambiFissi.Option50.Checked = 1
            Else
                CambiFissi.Option50.Checked = 0
            End If
            If Check51.CheckState = System.Windows.Forms.CheckState.Checked Then
                CambiFissi.Option51.Checked = 1
            Else
                CambiFissi.Option51.Checked = 0
            End If
            Cursor = System.Windows.Forms.Cursors.Default
            Option9.Checked = False

            Cursor = System.Windows.Forms.Cursors.Default
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False
            Cursor = System.Windows.Forms.Cursors.Default

            Me.Hide()

        Else

        End If
    End Sub

    Private Sub Check51_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Check51.Click

        ' Check50 and Check51 are kept opposite: checking one clears the other and unchecking one
        ' checks the other, so exactly one is checked after any click; DataRep is 1 with Check51
        ' and 0 with Check50.
        If (Check51.CheckState = System.Windows.Forms.CheckState.Checked) Then
            'periodo doc.
            Check50.CheckState = System.Windows.Forms.CheckState.Unchecked
            DataRep = 1

        Else
            Check50.CheckState = System.Windows.Forms.CheckState.Checked
            DataRep = 0

        End If
    End Sub
    Private Sub Check50_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Check50.Click

        ' This mirrors Check51_Click with the roles of the two boxes swapped.
        If (Check50.CheckState = System.Windows.Forms.CheckState.Checked) Then
            'periodo doc.
            Check51.CheckState = System.Windows.Forms.CheckState.Unchecked
            DataRep = 0

        Else
            Check51.CheckState = System.Windows.Forms.CheckState.Checked
            DataRep = 1

        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' sblocca le partite del progetto
        ' che sono sul periodo specificato
        If IsNt(C_progetto) = True Then DcProgettoL.Focus() : Exit Sub
        ' Both dates are required, though only by IsNt; with either one missing, focus goes to
        ' DataInizio and nothing is updated.
        If IsNt(DataInizio.Text) = True Or
            IsNt(DataFine.Text) = True Then
            DataInizio.Focus()
            Exit Sub
        End If

        ' Only locked rows change: rows with Definito, Correzione or SezIva set, and rows dated on
        ' or before the balance date, stay as they are.
        sql = "UPDATE Partitadoppia set ReportLocked =0"
        sql = sql & vbCrLf & " where IdProgettorendiconto = " & C_progetto & ""
        sql += vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql += vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql += vbCrLf & " And (ReportLocked=1)"
        sql += vbCrLf & " And DataTransazione > " & StringaData(Id_DataBilancio)
        sql += vbCrLf & " And  (SezIva =0 Or SezIva Is null) "

        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            'periodo doc.
            If (Check51.CheckState = System.Windows.Forms.CheckState.Checked) Then
                sql = sql & vbCrLf & " AND DataReport Between " & StringaData(DataInizio.Text)
            Else
                sql = sql & vbCrLf & " AND DataTransazione Between " & StringaData(DataInizio.Text)
            End If

            ' Both branches share this closing bound, giving AND DataReport Between <start> AND
            ' <end> when Check51 is checked and AND DataTransazione Between <start> AND <end>
            ' otherwise.
            sql = sql & vbCrLf & " AND " & StringaData(DataFine.Text)
        End If

        ' After the update, Ridimensiona refreshes DataGridCambi so the unlocked rows show their
        ' new state.
        cn.Execute(sql)


        ' ridimensiona
        Ridimensiona()
    End Sub

    Private Sub Ridimensiona()
        ' Reads the TassoPbBloccato rows of C_progetto whose TassoPD differs from InforEuro, with
        ' the gap as a percentage of TassoPD rounded to three places; TassoPD 1.25 and InforEuro
        ' 1.20 give (0.05 / 1.25) × 100 = 4.000, and equal rates give 0, so that row is left out.
        sql = " SELECT       "
        sql = sql & vbCrLf & "  Project"
        sql = sql & vbCrLf & " , Curr"
        sql = sql & vbCrLf & " , ReportLocked"
        sql = sql & vbCrLf & " , Periodo"
        sql = sql & vbCrLf & " , DataDoc"
        sql = sql & vbCrLf & " , TassoPD"
        sql = sql & vbCrLf & " , InforEuro"
        sql = sql & vbCrLf & " , ROUND(((TassoPD - InforEuro) / TassoPD)*100, 3) AS Scostamento"
        sql = sql & vbCrLf & " , Definito"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , IdProgettoRendiconto"
        sql = sql & vbCrLf & " FROM   TassoPbBloccato"

        sql = sql & vbCrLf & " WHERE IdProgettoRendiconto = " & C_progetto

        sql = sql & vbCrLf & " AND ROUND(((TassoPD - InforEuro) / TassoPD)*100, 3)<>0"


        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "  Project"
        sql = sql & vbCrLf & " , Curr"
        sql = sql & vbCrLf & " , Periodo"
        sql = sql & vbCrLf & " , DataDoc"


        Call Apri_Cs2()

        Dim rsB As DataTable
        rsB = New DataTable
        Command03 = cs2.CreateCommand
        Command03.CommandText = sql
        ' SalvaInTxtComando receives the query text before it runs.
        SalvaInTxtComando(sql)
        rsB.Clear()

        ' As in EstraiTassi, the table is fully loaded before Cs_close shuts cs2, so the grid
        ' keeps its rows.
        rsB.Load(Command03.ExecuteReader)
        Command03.Dispose()

        DataGridCambi.InitializeLifetimeService()

        Dim sourceB As New BindingSource(rsB, Nothing)

        DataGridCambi.ReadOnly = False
        DataGridCambi.DataSource = sourceB

        If DataGridCambi.DataSource Is Nothing = False Then
            For Each columnB As DataGridViewColumn In DataGridCambi.Columns
                columnB.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(columnB.HeaderCell)
                columnB.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next

        End If
        DataGridCambi.RowTemplate.Height = 19
        Cs_close(cs2, Command03)

        'stringa colonne

        DataGridCambi.Columns(0).Width = 180
        ' Column positions follow the SELECT order, from 0 Project to 7 Scostamento; columns 8 to
        ' 10 (Definito, IdValuta, IdProgettoRendiconto) stay in the table but are hidden, and
        ' reordering the SELECT would shift every width, header and format below.
        DataGridCambi.Columns(1).Width = 40
        DataGridCambi.Columns(2).Width = 50
        DataGridCambi.Columns(3).Width = 50
        DataGridCambi.Columns(4).Width = 50
        DataGridCambi.Columns(5).Width = 60
        DataGridCambi.Columns(6).Width = 60
        DataGridCambi.Columns(7).Width = 60
        DataGridCambi.Columns(8).Visible = 0
        DataGridCambi.Columns(9).Visible = 0
        DataGridCambi.Columns(10).Visible = 0

        DataGridCambi.Columns(0).HeaderText = "Progetto"
        DataGridCambi.Columns(1).HeaderText = "Curr"
        DataGridCambi.Columns(2).HeaderText = "Locked"
        DataGridCambi.Columns(3).HeaderText = "Data Rep."
        DataGridCambi.Columns(4).HeaderText = "Data Doc"
        DataGridCambi.Columns(5).HeaderText = "Tasso PD"
        DataGridCambi.Columns(6).HeaderText = "InforEuro"
        DataGridCambi.Columns(7).HeaderText = "Diff %"
        ' The Libero header belongs to the hidden Definito column.
        DataGridCambi.Columns(8).HeaderText = "Libero"

        For i = 0 To DataGridCambi.Columns.Count - 1
            DataGridCambi.Columns(i).ReadOnly = 1
        Next

        ' Columns 5 and 6, the two rates, use two decimals, and column 7, the percentage gap, uses
        ' three to match the ROUND in the query.
        For i = 5 To 6 Step 1
            DataGridCambi.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCambi.Columns(i).Width = 60
            DataGridCambi.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next
        For i = 7 To 7 Step 1
            DataGridCambi.Columns(i).DefaultCellStyle.Format = "#,##0.000"
            DataGridCambi.Columns(i).Width = 60
            DataGridCambi.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

    End Sub

    Private Sub CaricaC_quale()
        ' Reads the project's saved IdWhat into C_quale, shows its CambiWhat text, and sets the
        ' three date-option boxes and DataRep from it.
        If IsNt(C_progetto) = True Then Exit Sub
        DcQuale.Text = ""
        sql = "select * from progetti where id = " & C_progetto
        rrcd0.Open(sql, cn,
                ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockPessimistic)
        ' Finally closes rrcd0 even when reading IdWhat fails, so the shared recordset can be
        ' opened again by the next call, while the error still reaches the caller.
        Try
            C_quale = rrcd0.Fields("IdWhat").Value
        Finally
            rrcd0.Close()
        End Try

        ' The text comes from the CambiWhat column named by Id_LinguaClient, the same column the
        ' DcQuale list uses.
        DcQuale.Text = CaricaValore("CambiWhat", Id_LinguaClient, "id", C_quale)

        ' Setting CheckState from code does not raise Click, so DataFat keeps its previous value
        ' here, and DataRep is set beside Check51 and Check50.
        If (C_quale <> 3) And (C_quale <> 7) Then
            ' For choices other than 3 and 7, the boxes are disabled and fixed with Check51 and
            ' Check2 checked and Check50 cleared.
            Check51.Enabled = False
            Check50.Enabled = False
            Check2.Enabled = 0
            Check50.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check51.CheckState = System.Windows.Forms.CheckState.Checked
            DataRep = 1
            Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            Check51.Enabled = True
            Check50.Enabled = True
            Check2.Enabled = 1


            ' For choices 3 and 7 the project record is read again for its saved flags: UseDDoc 0
            ' clears Check2 and any other value leaves it as it was, while UseDReport 0 selects
            ' Check50 and any other value selects Check51.
            TblInput = "select * from progetti where id = " & C_progetto
            rrcd0.Open(TblInput, cn,
                    ADODB.CursorTypeEnum.adOpenKeyset,
                    ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.Fields("UseDDoc").Value = 0 Then

                Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            If rrcd0.Fields("UseDReport").Value = 0 Then
                Check50.CheckState = System.Windows.Forms.CheckState.Checked
                Check51.CheckState = System.Windows.Forms.CheckState.Unchecked
                DataRep = 0
            Else
                Check50.CheckState = System.Windows.Forms.CheckState.Unchecked
                Check51.CheckState = System.Windows.Forms.CheckState.Checked
                DataRep = 1
            End If
            rrcd0.Close()
        End If

    End Sub

	''' <summary>
	''' F12 resets the row height, the open-bracket key lists the commands, Ctrl+R unlocks the
	''' selected row's period and Ctrl+T unlocks the whole date range. Both unlock commands work on
	''' C_progetto, the project shown in the grid.
	''' </summary>
	Private Sub DataGridCambi_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridCambi.KeyUp
		' rimette a 19 altezza riga
		On Error Resume Next

		If DataGridCambi Is Nothing = True Then Exit Sub

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then 'rimette a 19 la riga
			DataGridCambi.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGridCambi.Rows
				r.Height = 19
			Next
			Exit Sub
		End If
		If eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Then 'comando
			MsgBox("<Ctrl> + R - Unlock Period" & vbCrLf & "<Ctrl> + T - Unlock All Periods" & vbCrLf)
			Exit Sub
		End If

		If eventArgs.KeyCode = System.Windows.Forms.Keys.R And eventArgs.Control Then
			' Periodo and DataDoc are read as text, with the first two characters as the month and
			' the last four as the year, so a Periodo starting with 03 gives month 3; the update
			' then unlocks the rows whose DataReport is in Periodo's month and year and whose
			' DataFattura is in DataDoc's.
			If Not IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("Periodo").Value) Then
				Dim Appl As String
				Dim ValMese As Integer ' mese del cambio di testa al report
				Dim ValMese1 As Integer ' mese fattura

				Dim ValAnno As Integer ' anno del cambio di testa al report
				Dim ValAnno1 As Integer ' anno fattura
                Appl = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("Periodo").Value
                If IsNt(Appl) = True Then Exit Sub

                ValMese = Strings.Left(Appl, 2)
                ValAnno = Strings.Right(Appl, 4)
                If IsNt(ValMese) = True Then Exit Sub
                If IsNt(ValAnno) = True Then Exit Sub



                Appl = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("DataDoc").Value
                If IsNt(Appl) = True Then Exit Sub
                ValMese1 = Strings.Left(Appl, 2)
                ValAnno1 = Strings.Right(Appl, 4)

                If IsNt(ValMese1) = True Then Exit Sub
                If IsNt(ValAnno1) = True Then Exit Sub

				' These are the same row filters as Button1, with
				' Funzioni_datadefinitiva.Id_DataBilancio as the cutoff date.
				sql = "UPDATE Partitadoppia set ReportLocked =0"
				sql = sql & vbCrLf & " where IdProgettorendiconto = " & C_progetto & ""
				sql += vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
				sql += vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
				sql += vbCrLf & " And (ReportLocked=1)"
				sql += vbCrLf & " And DataTransazione > " & StringaData(Funzioni_datadefinitiva.Id_DataBilancio)
				sql += vbCrLf & " And  (SezIva =0 Or SezIva Is null) "


				sql += vbCrLf & " AND Month(DataReport) =" & ValMese
                sql += vbCrLf & " AND Year(DataReport) =" & ValAnno

                sql += vbCrLf & " AND Month(DataFattura) =" & ValMese1
                sql += vbCrLf & " AND Year(DataFattura) =" & ValAnno1


                cn.Execute(sql)
            End If
			' Ridimensiona runs even when the current row has no Periodo, so the grid is refreshed
			' either way.
			Ridimensiona()
		End If

		If eventArgs.KeyCode = System.Windows.Forms.Keys.T And eventArgs.Control Then  ' sblocca tutt ie partite del progetto
			' Ctrl+T needs a current row with Periodo and DataDoc and parses them as Ctrl+R does,
			' but the update filters only on DataReport between the two date boxes, and only when
			' both are filled; with either one empty, every matching row of the project is
			' unlocked.
			If Not IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("Periodo").Value) Then
				Dim Appl As String
				Dim ValMese As Integer
				Dim ValMese1 As Integer

				Dim ValAnno As Integer
				Dim ValAnno1 As Integer

                Appl = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("Periodo").Value
                If IsNt(Appl) = True Then Exit Sub

                ValMese = Strings.Left(Appl, 2)
                ValAnno = Strings.Right(Appl, 4)
                If IsNt(ValMese) = True Then Exit Sub
                If IsNt(ValAnno) = True Then Exit Sub


                Appl = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("DataDoc").Value
                If IsNt(Appl) = True Then Exit Sub
                ValMese1 = Strings.Left(Appl, 2)
                ValAnno1 = Strings.Right(Appl, 4)

                If IsNt(ValMese1) = True Then Exit Sub
                If IsNt(ValAnno1) = True Then Exit Sub


                sql = "UPDATE Partitadoppia set ReportLocked =0"
                sql = sql & vbCrLf & " where IdProgettorendiconto = " & C_progetto & ""
                sql += vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
                sql += vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
                sql += vbCrLf & " And (ReportLocked=1)"
                sql += vbCrLf & " And DataTransazione > " & StringaData(Funzioni_datadefinitiva.Id_DataBilancio)
                sql += vbCrLf & " And  (SezIva =0 Or SezIva Is null) "

                If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
                    'periodo doc.

                    sql = sql & vbCrLf & " AND DataReport Between " & StringaData(DataInizio.Text)
                    sql = sql & " AND " & StringaData(DataFine.Text)
                End If


                cn.Execute(sql)
            End If
            Ridimensiona()
        End If
    End Sub

	Private Sub TraduciFormCambiReportApplica()
        'in base alla lingua carica i testi

        On Error Resume Next

        ' Id_LinguaClient picks the texts: EN, ES, PO and FR have their own sets, and any other
        ' code gets the Case Else set; the Label36 text set here is later extended with the
        ' project title by Load.
        Select Case Id_LinguaClient

            Case "EN"

                Button1.Text = "Unlock Reports"
                Label2.Text = "Project"
                Label26.Text = "Ready for FiFo"
                Label29.Text = "Use Doc. Date"
                Label31.Text = "Currency"


                Label36.Text = "Apply Exchange R"
                Label50.Text = "Use Summary Date"
                Label51.Text = "Use Report Date"

                Label6.Text = "From                     until"
                Option1.Text = "InforEuro"
                Option2.Text = "Average InforEuro"
                Option3.Text = "Fi.Fo.- Only Euro"
                Option4.Text = "Banca d'Italia"
                Option6.Text = "Average Exch.Rate"
                Option7.Text = "UN"
                Option8.Text = "Fixed to Euro"
                Option9.Text = "Fixed Other Currencies"

            Case "ES"

                Button1.Text = "Desbloquear informes"
                Label2.Text = "Proyecto"
                Label26.Text = "Pronto para FiFo"
                Label29.Text = "Utilice Documento Fecha"
                Label31.Text = "Moeda"

                Label36.Text = "Aplicar cambio"
                Label50.Text = "Uso Fecha Balance"
                Label51.Text = "Usar Fecha de informe"

                Label6.Text = "De            a"
                Option1.Text = "InforEuro"
                Option2.Text = "Média InfoEuro"
                Option3.Text = "Fi.Fo.- Somente Euro"
                Option4.Text = "Banca d'Italia"
                Option6.Text = "Tasa de cambio promedio"
                Option7.Text = "UN"
                Option8.Text = "Fixado em Euro"
                Option9.Text = "Outras moedas fixas"

            Case "PO"

                Button1.Text = "Desbloquear relatórios"
                Label2.Text = "Projeto"
                Label26.Text = "Listo para FiFo"
                Label29.Text = "Use Document Data"
                Label31.Text = "Divisa"
                Label36.Text = "Aplicar cambio"
                Label50.Text = "Use Data Balanço"
                Label51.Text = "Use data relatório"
                Label6.Text = "De         Para"
                Option1.Text = "InforEuro"
                Option2.Text = "InfoEuro medio"
                Option3.Text = "Fi.Fo.- Sólo Euro"
                Option4.Text = "Banca d'Italia"
                Option6.Text = "Taxa de câmbio média"
                Option7.Text = "UN"
                Option8.Text = "Fijo en euros"
                Option9.Text = "Otras monedas fijas"

            Case "FR"
                Button1.Text = "Déverrouiller les rapports"
                Label2.Text = "Projet"
                Label26.Text = "Prêt pour FiFo"
                Label29.Text = "Utilisez Document Date"
                Label31.Text = "Devise"
                Label36.Text = "Appliquer Echangè r"
                Label50.Text = "Utiliser la date Bilan"
                Label51.Text = "Utilisation date de Rapport"
                Label6.Text = "Du               Au"
                Option1.Text = "InforEuro"
                Option2.Text = "Moyenne InforEuro"
                Option3.Text = "Fi.Fo.- Uniquement en euros"
                Option4.Text = "Banca d'Italia"
                Option6.Text = "Taux de change moyen"
                Option7.Text = "UN"
                Option8.Text = "Fixé en Euro"
                Option9.Text = "Autres devises fixes"
            Case Else
                Button1.Text = "Sblocca Report"
                Label2.Text = "Progetto"
                Label26.Text = "Ready for FiFo"
                Label29.Text = "Usa Data Documento"
                Label31.Text = "Valuta"

                Label36.Text = "Applica Cambio Rendiconto"
                Label50.Text = "Usa Data Bilancio"
                Label51.Text = "Usa Data Report"

                Label6.Text = "Dal                  Al"

                Option1.Text = "InforEuro"
                Option2.Text = "Average InforEuro"
                Option3.Text = "Fi.Fo.- Only Euro"
                Option4.Text = "Banca d'Italia"
                Option6.Text = "Average Exch.Rate"
                Option7.Text = "UN"
                Option8.Text = "Cambio fisso a Euro"
                Option9.Text = "T.cambio Fisso Valute"
        End Select

    End Sub

End Class
