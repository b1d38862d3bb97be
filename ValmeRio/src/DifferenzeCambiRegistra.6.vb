' Computes exchange-rate differences on foreign-currency postings in PartitaDoppia over a date
' range and keeps them in a work table named per PC. Load sets the filters and default dates, and
' Shown fills the lookups. If any of six configured accounts is still empty, Shown opens
' Scegli_Conto and hides this form. The calculate button checks the dates and the rate source,
' sums postings into PartitaDoppiaDiffCambi plus NomePc, revalues them and keeps only rows whose
' difference is not zero. C_Progetto, C_Sede and C_Valuta are shared filters, set by the lookups
' and read while the SQL is built.
Partial Friend Class DifferenzeCambiRegistra
	Inherits System.Windows.Forms.Form

	Private Sub DifferenzeCambiRegistra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormDifferenzeCambiRegistra()

		On Error Resume Next

		' Errore starts out True and is cleared only when a calculation in DCCommand1_Click
		' finishes.
		Errore = True

		C_Progetto = 0
		If IsNt(Id_Progetto) = False Then
			C_Progetto = Id_Progetto
		End If

		' Site and account filters always start at 0 on load, while the project filter comes from
		' Id_Progetto when that has a value.
		C_Sede = 0
		CP_Conto = 0

		If V_vellalor Then Option4.Checked = True

		CreaTabellaDifCambi()

		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

		CaricaBItemDC()

		RidimensionaDCambi()

		' Lists only accounts with these fixed project and mastro values whose group starts with
		' D., E. or B.14, sorted by name.
		sql = "Select idconto, NomeConto from conti"
		sql = sql & vbCrLf & " where idprogetto = 10000001 and idmastro = 4 "
		sql = sql & vbCrLf & " and (idgruppi like 'D.%' OR idgruppi like 'E.%' or Idgruppi like 'B.14%') "
		sql = sql & vbCrLf & " ORDER BY NomeConto"

		CaricaCB3(DGADCBItem, sql, "Nomeconto", "idconto")

		NomeTabella = "TMPArrotonda" & NomePc

		Dim DataDefinitiva As Date
		DataDefinitiva = F_DataBilancio()

		' Defaults cover the whole year after the balance date, so a balance date in year Y gives
		' 1 January to 31 December of Y+1; values already typed are kept.
		If IsNt(DataFine.Text) Then DataFine.Text = DateSerial(Year(DataDefinitiva) + 1, 12, 31)

		' data inizio 
		If IsNt(DataInizio.Text) Then DataInizio.Text = DateSerial(Year(DataDefinitiva) + 1, 1, 1)

		DataInizio.Focus()
	End Sub
	Private Sub DifferenzeCambiRegistra_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Resize
		On Error Resume Next

		TabControl1.Width = Me.Width - 29

		DataGrid1.Width = TabControl1.Width - 25
		DGADataGrid1.Width = TabControl1.Width - 25

		Label21.Width = Me.Width

		' Height is left out of BoundsSpecified, so only the position and width of the label
		' change and its height is kept.
		Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

		TabControl1.Height = Me.Height - TabControl1.Top - 50


		' Grids are sized from the tab control, so the tab control must be resized first.
		DataGrid1.Height = TabControl1.Height - DataGrid1.Top - 35
		DGADataGrid1.Height = TabControl1.Height - DGADataGrid1.Top - 35

		ProgressBar1.Width = TabControl1.Width
	End Sub
	Private Sub DifferenzeCambiRegistra_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Back_Form()
	End Sub
	Private Sub DataValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataValute.SelectionChangeCommitted
		If DataValute.SelectedValue Is Nothing Then Exit Sub


		C_Valuta = DataValute.SelectedValue

		' The second assignment overwrites this text with the description read from the valute
		' table for the chosen id.
		DataValute.Text = DataValute.GetItemText(DataValute.SelectedItem)
		DataValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

		RidimensionaDCambi()

	End Sub
	Private Sub CaricaValute()
		' Only currencies used by at least one PartitaDoppia posting are offered, sorted by
		' description.
		sql = "select ID, descrizione from valute PP where exists (select idValuta from PartitaDoppia P where P.idValuta = PP.id)  order by descrizione"

		CaricaCB3(DataValute, sql, "Descrizione", "ID")

		On Error Resume Next
		DataValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

	End Sub
	Private Sub DataValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataValute.Enter
		DataValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

		DataValute.Select(0, Len(DataValute.Text))
	End Sub
	Private Sub DataValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataValute.KeyPress
		' Enter is marked handled so the box does no default processing of it, and the view
		' refreshes only when a currency is set.
		If Asc(e.KeyChar) = 13 Then
			e.Handled = True
			If IsNt(C_Valuta) = False Then
				DataValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

				On Error Resume Next

				RidimensionaDCambi()


			End If
		End If
	End Sub
	Private Sub DataValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataValute.KeyUp
		If eventArgs.KeyCode = Keys.Delete Then
			' Delete clears the currency filter to 0.
			C_Valuta = 0
			DataValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

			On Error Resume Next

			' Scroll position and current row are saved before the refresh; if there is no current
			' row the error is ignored and PosDgv1 stays 0.
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0

			PosDgv1 = DataGrid1.CurrentRow.Index

			RidimensionaDCambi()


		End If
	End Sub
	Private Sub DifferenzeCambiRegistra_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

		If IsNt(Id_Progetto) = False Then
			C_Progetto = Id_Progetto
		End If

		' accetta SOLO_AANTprogetto & sede

		CaricaDcSedi()
		CaricaDcProgetti()

		CaricaValute()

		CaricaBItemDC()


		On Error Resume Next
		' Null contacts are set to 0 before the grouped insert reads IDContatto; errors are
		' ignored so a failure here doesn't stop the form from appearing.
		EseguiSqlComm(" update PartitaDoppia set idcontatto = 0 where idcontatto is null")

		On Error GoTo ErrExit

		On Error Resume Next
		' Errors are ignored from here on, so with no current row PosDgv1 stays 0.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index


		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

		RidimensionaDCambi()

		' Accounts are checked one at a time in this order; the first empty one opens Scegli_Conto
		' with its row number and hides this form, so later checks wait until Shown runs again.
		If IsNt(Id_contoDiffCambioA) Then

			Scegli_Conto.N_riga.Text = "18"
			Scegli_Conto.NomeTabella.Text = "tabellacontiutili"
			LoadForm("Scegli_Conto", False)
			Me.Hide()
			Exit Sub
		End If
		If IsNt(Id_contoDiffCambioP) Then

			Scegli_Conto.N_riga.Text = "19"
			Scegli_Conto.NomeTabella.Text = "tabellacontiutili"
			LoadForm("Scegli_Conto", False)
			Me.Hide()
			Exit Sub
		End If
		If IsNt(Id_contoRischiCambioNReal) Then

			Scegli_Conto.N_riga.Text = "27"
			Scegli_Conto.NomeTabella.Text = "tabellacontiutili"
			LoadForm("Scegli_Conto", False)
			Me.Hide()
			Exit Sub
		End If

		If IsNt(Id_contoFdoRischiCambioP) Then

			Scegli_Conto.N_riga.Text = "26"
			Scegli_Conto.NomeTabella.Text = "tabellacontiutili"
			LoadForm("Scegli_Conto", False)
			Me.Hide()
			Exit Sub
		End If


		If IsNt(Id_contoSpravvRischiCambioA) Then

			Scegli_Conto.N_riga.Text = "29"
			Scegli_Conto.NomeTabella.Text = "tabellacontiutili"
			LoadForm("Scegli_Conto", False)
			Me.Hide()
			Exit Sub
		End If
		If IsNt(Id_contoSpravvRischiCambioP) Then

			Scegli_Conto.N_riga.Text = "28"
			Scegli_Conto.NomeTabella.Text = "tabellacontiutili"
			LoadForm("Scegli_Conto", False)
			Me.Hide()
			Exit Sub
		End If

		' Reached only when all six accounts have values.
		WindowState = FormWindowState.Normal

		Exit Sub

ErrExit:
		MsgBox(Err.Description)
		Resume Next
	End Sub

	Private Sub DCCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand1.Click

		Errore = True


		' An empty date or one that is not a valid date stops the calculation and returns focus to
		' that field.
		If (IsNt((DataInizio.Text)) Or (IsDate((DataInizio.Text)) = False)) Then
			DataInizio.Focus()
			Exit Sub
		End If

		If IsNt((DataFine.Text)) Or (IsDate((DataFine.Text)) = False) Then
			DataFine.Focus()
			Exit Sub
		End If


		On Error Resume Next

		' The shared recordset is closed first so it can be reopened for the rate check.
		Close_rrcd()


		' With the InforEuro source, a missing rate for the end date asks the user; answering No
		' aborts before anything is written.
		If Option1.Checked = True Then

			sql = "select inizio as Datareport from cambiinfoeuro "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " inizio = " & StringaData(DataFine.Text)

			rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

			If rrcd0.EOF Then

				If MsgBox(S_InfoRateMissing(), MsgBoxStyle.YesNo) = MsgBoxResult.No Then

					rrcd0.Close()
					Exit Sub

				End If
			End If

			rrcd0.Close()


		End If

		If Option4.Checked = True Then

			sql = "select inizio as Datareport from cambiUIC "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " inizio = " & StringaData(DataFine.Text)

			rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

			If rrcd0.EOF Then

				If MsgBox(S_InfoRateMissing(), MsgBoxStyle.YesNo) = MsgBoxResult.No Then

					rrcd0.Close()
					Exit Sub

				End If
			End If

			rrcd0.Close()


		End If

		' Errors while the work table is created show a message and continue.
		On Error GoTo ErrAggiorna

		CreaTabellaDifCambi()

		On Error GoTo Errdata


		Dim Start As DateTime
		Dim Finish As DateTime

ControllaImplicites:

		' One summary row is written per group of account, contact, currency, projects, group and
		' sites. It has transaction number -1, date and report date equal to the end date,
		' Id_SedeGlobale as site, flags at 0 and rate 1.
		sql = " INSERT INTO "
		sql = sql & " PartitaDoppiaDiffCambi" & NomePc

		sql = sql & " ("

		sql = sql & "  NumeroTransazione, "
		sql = sql & "  DataTransazione,"

		sql = sql & "  IDConto, "
		sql = sql & "  IDContatto, "
		sql = sql & "  IdValuta, "
		sql = sql & "  ImportoDepositi,"
		sql = sql & "  ImportoPrelievi,"
		sql = sql & "  Description,"

		sql = sql & "  EuroDepositi, "
		sql = sql & "  EuroPrelievi,"
		sql = sql & "  IdProgetto,"
		sql = sql & "  DataReport, "
		sql = sql & "  IdSede,"
		sql = sql & "  Spunta,"
		sql = sql & "  Correzione,"
		sql = sql & "  Definito,"

		sql = sql & "  idprogettorendiconto, "
		sql = sql & "  idgruppo,"

		sql = sql & "  TassoCambio,"
		sql = sql & "  IdSedeCompetenza,"
		sql = sql & "  IdSedeAmm"

		' The badge column is added to the column list, the select list and the GROUP BY under the
		' same test, so all three stay the same length.
		If F_UsaBadge(0) Then
			sql = sql & ", badge "
		End If

		sql = sql & " )"

		sql = sql & " SELECT "
		sql = sql & "  -1, "
		sql = sql & StringaData(DataFine.Text) & ","

		sql = sql & "  IDConto, "
		sql = sql & "  IDContatto, "
		sql = sql & "  IdValuta, "
		sql = sql & "  Sum(ImportoDepositi) as ImportoDepositi,"
		sql = sql & "  sum(ImportoPrelievi) as ImportoPrelievi,"
		sql = sql & "  'Riepilogo Saldi in Valuta',"
		sql = sql & "  Sum(EuroDepositi) as EuroDepositi,"
		sql = sql & "  sum(EuroPrelievi) as EuroPrelievi,"
		sql = sql & "  IdProgetto,"
		sql = sql & StringaData(DataFine.Text) & " , "
		sql = sql & Id_SedeGlobale & "  ,"

		sql = sql & "  0, "
		sql = sql & "  0, "
		sql = sql & "  0, "
		sql = sql & "  idprogettorendiconto, "
		sql = sql & "  idgruppo,"

		sql = sql & "  1,"
		sql = sql & "  IdSedeCompetenza,"
		sql = sql & "  IdSedeAmm"

		If F_UsaBadge(0) Then
			sql = sql & ", badge "
		End If

		sql = sql & " FROM partitadoppia "
		sql = sql & " where "
		sql = sql & " DataTransazione between  " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
		' Only postings whose currency id is above 1001 are summed.
		sql = sql & " and idValuta > 1001"

		' Each filter is added only when it has a value, so with no site, project or currency
		' chosen every one of them is included.
		If IsNt(C_Sede) = False Then sql = sql & " and  idsedecompetenza=" & C_Sede

		If IsNt(C_Progetto) = False Then sql = sql & " and  idprogettorendiconto=" & C_Progetto
		If IsNt(C_Valuta) = False Then sql = sql & " and  idvaluta=" & C_Valuta

		' Escludo i conti utili e le perdite relative al Cambio.
		sql = sql & " and exists (select idgruppo from gruppicoge G where g.idgruppo = partitadoppia.idgruppo and g.idmacro between 2 and 3)"

		' Postings on the two exchange-difference accounts, the outgoing-transfer account and the
		' transfers account are left out of the totals.
		sql = sql & vbCrLf & "  AND NOT (PartitaDoppia.idconto =" & Id_contoDiffCambioA() & "  ) "

		sql = sql & vbCrLf & "  AND NOT (PartitaDoppia.idconto =" & Id_contoDiffCambioP() & "  ) "

		sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & F_ContoInvii() & ")" ' ERRORE CHE NON INSERIVO LE partite relative ai bonifici..In tal modo escluiamo anche quelli in invio

		sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & F_ContoTransfers() & ")"

		sql = sql & "  GROUP BY "

		sql = sql & "  IDConto, "
		sql = sql & "  IDContatto, "
		sql = sql & "  IdValuta, "
		sql = sql & "  IdProgetto,"


		sql = sql & "  idprogettorendiconto, "
		sql = sql & "  idgruppo,"

		sql = sql & "  IdSedeCompetenza,"
		sql = sql & "  IdSedeAmm"

		If F_UsaBadge(0) Then
			sql = sql & ", badge "
		End If


		On Error GoTo ErrExit

EseguiInsert:
		cn.Execute(sql)


		' Recalculates the book euro values in the work table before it is revalued.
		AggiornaValoriDC()

		' Clears the revalued columns first, so that rows the rate routines leave untouched stay
		' at 0 instead of carrying old values.
		sql = "UPDATE  PartitaDoppiaDiffCambi" & NomePc & " Set EuroDepositiInforEuro=0, EuroPrelieviInforEuro=0, DiffCambioInforEuro =0 "
		cn.Execute(sql)

		'Applica i cambi in EuroI e quelli in InforEuro

		If Option4.Checked = True Then

			Start = CDate(DataInizio.Text)
			Finish = CDate(DataFine.Text)

			Applica_UICDifC(Start, Finish, 0)

		End If

		If Option1.Checked = True Then

			' The variables are filled in reverse, so the call below still gets the start date
			' first and the end date second.
			Finish = CDate(DataInizio.Text)
			Start = CDate(DataFine.Text)

			Applica_InforEuroDifC(Finish, Start, 0, C_Sede)


		End If

		' The first condition added gets "where" and the next one "and". With site 3 and project 7
		' this gives "where idSedeCompetenza = 3 and idprogettorendiconto = 7".
		sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set DiffCambioInforEuro = 0"

		If IsNt(C_Sede) = False Then
			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If
			sql = sql & vbCrLf & "  idSedeCompetenza = " & C_Sede
		End If
		If IsNt(C_Progetto) = False Then

			If InStr(1, sql, "where") Then
				sql = sql & vbCrLf & " and "
			Else
				sql = sql & vbCrLf & " where "
			End If
			sql = sql & vbCrLf & "  idprogettorendiconto = " & C_Progetto
		End If

		cn.Execute(sql)


		' ripulisce le colonne in valuta e si occupa comunque dei NULL
		sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroDepositi= 0 where EuroDepositi is null"
		' In SQL any arithmetic with NULL gives NULL, so the four amount columns are zeroed here.
		' Otherwise the difference below would be NULL and the delete would not remove those rows.
		cn.Execute(sql)

		sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroPrelievi= 0 where EuroPrelievi is null"
		cn.Execute(sql)

		'  ripulisce le colonne in inforEuro e si occupa comunque dei NULL
		sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroDepositiInforEuro= 0 where EuroDepositiInforEuro is null"
		cn.Execute(sql)

		sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroPrelieviInforEuro= 0 where EuroPrelieviInforEuro is null"
		cn.Execute(sql)

		' Difference is the revalued net minus the book net. InforEuro deposits 1200 and
		' withdrawals 200 against book 900 and 0 give 1000 − 900 = 100.
		sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set Seleziona =0,  DiffCambioInforEuro = (EuroDepositiInforEuro-EuroPrelieviInforEuro)-(EuroDepositi-EuroPrelievi)"
		cn.Execute(sql)

		' Rows with no exchange difference are removed, so only rows to be posted stay in the
		' table.
		sql = "Delete FROM  PartitaDoppiaDiffCambi" & NomePc & " WHERE  DiffCambioInforEuro =0"
		cn.Execute(sql)

		ProgressBar1.Visible = False
		Me.Cursor = Cursors.Default

		' Reached only after every statement has run.
		Errore = False

		Close_rrcd()

		On Error Resume Next
		RidimensionaDCambi()

		Exit Sub


' From here on, any error shows its number and text and leaves.
ErrExit:

		MsgBox(CStr(Err.Number) & " " & Err.Description)
		Err.Clear()
		Exit Sub

' An error while the statement is being built is logged with the SQL text, and the calculation
' ends, leaving Errore set.
Errdata:
		Err.Clear()
		SalvaInTxtComando(sql)
		Exit Sub
ErrAggiorna:
		MsgBox(Err.Description)
		Resume Next
	End Sub
End Class
