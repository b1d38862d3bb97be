' Applies InforEuro exchange rates to PartitaDoppia entries for one branch over a date range
' chosen on this form. On load, the labels are translated and the branch combo is filled with
' branches that have PartitaDoppia rows, joined on IdSede or IdSedeCompetenza depending on
' Id_Scelta. The user picks a branch and dates, pressing Enter to validate each one, and then
' confirms with Command110, which passes the work to Applica_NewTassiEuro.
' Compute_Accounting_InforEuro rewrites the euro amounts directly in SQL, one UPDATE per rate row.
' The code relies on the shared globals Id_sede, sql, cn and rrcd20, and per-PC temporary tables
' are dropped when the form closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class CambiApplicaInforEuroSedi
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set by Formatta_data to report whether the typed date was accepted.
	''' </summary>
	Dim valida As Boolean
	''' <summary>
	''' Working copy of the date being validated, shared by both date KeyPress handlers; it is
	''' written back to the textbox once validation succeeds.
	''' </summary>
	Private Val_Data As String
	Dim Stringa As String
	''' <summary>
	''' Rate multiplied by 1,000,000 and rounded to a whole number, so the SQL text contains an
	''' integer with no decimal separator.
	''' </summary>
	Dim TassoCalcolato As Double
	Private Sub CambiApplicaInforEuroSedi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
        TraduciFormCambiApplicaInforEuroSedi()
        CaricaDcSedi()
	End Sub


	Private Sub CambiApplicaInforEuroSedi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Errors are ignored so that a temporary table that is already gone does not stop the
		' other drop or Back_Form.
		On Error Resume Next
		' Table names carry NomePc, so each workstation drops only its own copies.
		sql = "DROP TABLE   CambiaDirettoReport" & NomePc
        cn.Execute(sql)
		sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)
		Back_Form()
		
		
	End Sub
	Private Sub Command110_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command110.Click
		' Both a branch and a valid start date are required; with no start date, focus returns to
		' the start field.
		If IsNt(Id_sede) = True Then Exit Sub
		If IsNt(Datainizio.Text) = True Then
			Datainizio.Focus()
			Exit Sub
		End If
		If IsDate(Datainizio.Text) = False Then Exit Sub
		
		If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		ProgressBar1.Visible = True
		AggiornaDataFatturaNull()
        DataRep = False
		If Option51.Checked = True Then DataRep = True
		' The effective start is the later of the fiscal-year start and the typed date: with a
		' year start of 01/01 and 15/03 typed, 15/03 is used.
		Dim Stringa_Data As String = F_DataEsercizio
		If IsNt(Datainizio.Text) = False Then If CDate(Datainizio.Text) > CDate(Stringa_Data) Then Stringa_Data = Datainizio.Text
		Dim StringFinale As String = ""
		
		' An empty end date is passed as "".
		If IsNt(Datafine.Text) = False Then StringFinale = Datafine.Text
		Dim Test As Integer = 1
        ' UsaSedeI picks which of the two boolean flags is True; it is cleared afterwards, so the
        ' next run uses the second form unless something sets it again.
        If UsaSedeI = True Then
            Applica_NewTassiEuro(0, Id_sede, Test, Stringa_Data, StringFinale, True, False, False)
        Else
            Applica_NewTassiEuro(0, Id_sede, Test, Stringa_Data, StringFinale, False, True, False)
        End If
        UsaSedeI = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		MsgBox("Done")
		Me.Cursor = System.Windows.Forms.Cursors.Default
		ProgressBar1.Visible = False
		Close_rrcd()
	End Sub
	
	Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Each InforEuro rate row matching the branch's currencies produces one UPDATE that converts
	''' withdrawals and deposits to euro with that row's rate.
	''' </summary>
	Private Sub Compute_Accounting_InforEuro()
		Dim Stringa_Data As String
		If IsNt(Id_sede) = True Then Exit Sub
        Stringa_Data = DataStartElaborazioneCambi

		sql = "SELECT     "
		sql = sql & vbCrLf & " TOP 100 PERCENT "
		sql = sql & vbCrLf & " CambiInfoEuro.IsoValuta, "
		sql = sql & vbCrLf & " CambiInfoEuro.Inizio, "
		sql = sql & vbCrLf & " CambiInfoEuro.Fine, "
		sql = sql & vbCrLf & " PartitaDoppia.IdValuta, "
		sql = sql & vbCrLf & " valute.descrizione, "
		sql = sql & vbCrLf & " CambiInfoEuro.Tasso,"
		sql = sql & vbCrLf & " PartitaDoppia.IdSedeCompetenza"
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & " CambiInfoEuro "
		sql = sql & vbCrLf & " INNER JOIN"
		sql = sql & vbCrLf & " valute  ON CambiInfoEuro.IsoValuta = valute.Descrizione"
		sql = sql & vbCrLf & " INNER JOIN"
		sql = sql & vbCrLf & " PartitaDoppia ON PartitaDoppia.IdValuta = valute.Id"
		sql = sql & vbCrLf & " INNER JOIN"
		' The same IdSedeCompetenza-or-IdSede choice driven by Id_Scelta is made in CaricaDcSedi
		' and in the UPDATE below.
		If IsNt(Id_Scelta) = True Then
			sql = sql & vbCrLf & " elencosedi ON PartitaDoppia.IdSedeCompetenza = elencosedi.IdSede "
		Else
			sql = sql & vbCrLf & " elencosedi ON PartitaDoppia.IdSede = elencosedi.IdSede "
		End If
		sql = sql & vbCrLf & " Where (ElencoSedi.IdSede =" & Id_sede & ")"
		' Unchecked selects rates whose Inizio falls inside the typed range; checked selects rates
		' starting after the branch's accounting start date and later matches them to DataFattura.
		If Check2.CheckState <> System.Windows.Forms.CheckState.Checked Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " ( "
			sql = sql & vbCrLf & " inizio "
			sql = sql & vbCrLf & " between  " & StringaData(CDate(Datainizio.Text)) & " and " & StringaData(CDate(Datafine.Text))
			sql = sql & vbCrLf & ")"
		Else
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " ( "
			sql = sql & vbCrLf & " inizio "
			sql = sql & vbCrLf & " >  " & MaggioreStringaData(F_DateStartContabSede(Id_sede))
			sql = sql & vbCrLf & ")"
		End If
		' Rate rows that start on the 31st of a month are left out.
		sql = sql & vbCrLf & " and Not Day(inizio) = 31"
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " PartitaDoppia.IdValuta, "
		sql = sql & vbCrLf & " valute.Descrizione, "
		sql = sql & vbCrLf & " CambiInfoEuro.IsoValuta, "
		sql = sql & vbCrLf & " CambiInfoEuro.Inizio,"
		sql = sql & vbCrLf & " CambiInfoEuro.Fine,"
		sql = sql & vbCrLf & " CambiInfoEuro.Tasso,"
		sql = sql & vbCrLf & " PartitaDoppia.IdSedeCompetenza"
		sql = sql & vbCrLf & " ORDER BY CambiInfoEuro.IsoValuta, CambiInfoEuro.Inizio"
        rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		Passi = 0
		Passo_attuale = 0
		' RecordCount is read after MoveLast and the cursor is then rewound; Passi is the bar
		' increment per row, for example a Maximum of 100 over 8 rows gives 12.5.
		If rrcd20.EOF = False Then
			rrcd20.MoveLast()
			Passi = rrcd20.RecordCount
			Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
			rrcd20.MoveFirst()
		End If


		Do While rrcd20.EOF = False
			Id_Valuta = CDbl(rrcd20.Fields("IdValuta").Value)
            ' A null or empty rate falls back to 1, which keeps the amounts unchanged.
            If IsDBNull(rrcd20.Fields("Tasso").Value) Then TassoCalcolato = 1 Else TassoCalcolato = CDbl(rrcd20.Fields("Tasso").Value)
            If IsNt(TassoCalcolato) Then TassoCalcolato = 1
            ' Example: a rate of 1.2345678 becomes 1234568; 100 withdrawn becomes
            ' round(100*1000000/1234568, 2) = 81.00, and tassocambio becomes 1.2346.
            TassoCalcolato = Int(Math.Round(TassoCalcolato * 1000000, 0))

            sql = " update PartitaDoppia set  "
            sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & TassoCalcolato & ", 2),"
            sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & TassoCalcolato & ", 2)"
            sql = sql & vbCrLf & ", tassocambio = round(" & TassoCalcolato & "/1000000.0, 4)"
			sql = sql & vbCrLf & " where "
			' Without Id_Scelta, the update targets the competence branch of the current rate row;
			' otherwise it targets the selected branch.
			If IsNt(Id_Scelta) = True Then
				sql = sql & vbCrLf & " ( idsedecompetenza = " & rrcd20.Fields("idsedecompetenza").Value & ") "
			Else
				sql = sql & vbCrLf & " ( idsede = " & Id_sede & ") "
			End If
			sql = sql & vbCrLf & " and ( "
            ' Option51 filters on DataReport; otherwise it filters on datatransazione.
            If Option51.Checked = True Then
                sql = sql & vbCrLf & " DataReport"
            Else
                sql = sql & vbCrLf & " datatransazione"
            End If
            sql = sql & vbCrLf & " between  " & StringaData(CDate(Datainizio.Text)) & " and " & StringaData(CDate(Datafine.Text))
			sql = sql & vbCrLf & ") "
			Dim dal As Date = CDate(rrcd20.Fields("Inizio").Value)
			Dim Al As Date = CDate(rrcd20.Fields("Fine").Value)
			
			' With Check2 checked, only entries whose DataFattura lies inside this rate's
			' Inizio–Fine period get this rate.
			If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & " ( "
				sql = sql & vbCrLf & " DataFattura "
				sql = sql & vbCrLf & " between  " & StringaData(dal) & " and " & StringaData(Al)
				sql = sql & vbCrLf & ")"
			End If

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & "  DataTransazione  > " & Stringa_Data
            sql = sql & vbCrLf & ")"


			' Entries flagged Definito, Correzione or SezIva are left unchanged, and only rows in
			' this rate's currency are touched.
			sql = sql & vbCrLf & " and (Definito =0 or Definito is null) "
            sql = sql & vbCrLf & " and (Correzione =0 or Correzione is null) "
            sql = sql & vbCrLf & " and  (SezIva =0 or SezIva is null) "
            sql = sql & vbCrLf & " and  (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
			' From here on, a failed UPDATE shows its message and Resume Next continues, so the
			' loop goes on to the next rate.
			On Error GoTo Err_

            cn.Execute(sql)

			Passo_attuale = Passo_attuale + Passi
			' Rounding can push the running total past Maximum, for example 6 rows × 16.666667 =
			' 100.000002, so the value is clamped.
			If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
			ProgressBar1.Value = Passo_attuale
			
			rrcd20.MoveNext()
		Loop 
L0: 
		ProgressBar1.Visible = False
		Close_rrcd()
		Exit Sub
		Resume L0

Err_: 
		MsgBox(Err.Description)
		Resume Next
	End Sub
	
	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
		Dim SConto1 As Double
		' Stringa holds the result of DataStartElaborazione.
		Stringa = DataStartElaborazione()
		' Entering an empty field fills it with the day after LaDataDef; a typed date is kept.
		If IsNt(Datainizio.Text) Then
			SConto1 = LaDataDef.ToOADate + CDbl(1)
			Datainizio.Text = CStr(Date.FromOADate(SConto1))
		End If
		With Datainizio
			' Selecting the whole text means typing replaces the date rather than appending to it.
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) is consumed; with an empty field it does nothing.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNt(Datainizio.Text) = False Then
				Val_Data = Datainizio.Text
				' On failure the text is reselected and focus stays in the field; on success the
				' value left by Formatta_data is written back and focus moves to the end date.
				Formatta_data(Val_Data, valida)
				If valida = False Then
					With Datainizio
						.Select(0, Len(.Text))
					End With
					Datainizio.Focus()
					Exit Sub
				Else
					Datainizio.Text = Val_Data
					Datainizio.Text = Val_Data
					Datafine.Focus()
				End If
			End If
		End If
	End Sub
	
	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter
		With Datafine
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNt(Datafine.Text) = False Then
				Val_Data = Datafine.Text
				' Same validation as the start date; success moves focus to the apply button.
				Formatta_data(Val_Data, valida)
				If valida = False Then
					With Datafine
						.Select(0, Len(.Text))
					End With
					Datafine.Focus()
					Exit Sub
				Else
					Datafine.Text = Val_Data
					Datafine.Text = Val_Data
					Command110.Focus()
				End If
			End If
		End If
	End Sub
	
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        ' Id_sede takes the idsede value bound by CaricaCB, and the combo shows the matching city.
        Id_sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        Datainizio.Focus()
	End Sub
	
	
	Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
		' A missing branch id defaults to 0 before the city lookup.
		If IsNt(Id_sede) = True Then Id_sede = 0
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", Id_sede)
		With DCSede
			DCSede.Select(0, Len(DCSede.Text))
		End With
	End Sub
	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		' Enter or Tab moves to the start date only after a branch has been set.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(Id_sede) = True Then Exit Sub
			Datainizio.Focus()
		End If
	End Sub
	
	
	
	Private Sub CaricaDcSedi()
		If IsNt(Id_sede) = True Then Id_sede = 0
		' GROUP BY gives one combo entry per branch that has PartitaDoppia rows, sorted by city.
		sql = "SELECT E.idsede, città From elencosedi E "
		sql = sql & vbCrLf & " INNER JOIN PARTITADOPPIA p ON "
		If IsNt(Id_Scelta) = False Then
			sql = sql & vbCrLf & " P.IDSEDE "
		Else
			sql = sql & vbCrLf & " P.IDSEDECOMPETENZA "
		End If
		sql = sql & vbCrLf & " = E.IDSEDE GROUP BY E.idsede, città ORDER BY città"
		CaricaCB(DCSede, sql, "Città", "idsede")
		' Errors in the city lookup are ignored once the combo is filled.
		On Error Resume Next
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", Id_sede)
		
	End Sub
	
	Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
		' Checking the box runs E_UpdateDataFattura; unchecking it runs nothing.
		If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            E_UpdateDataFattura()
		End If
	End Sub
	
	Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged
		'UPGRADE_WARNING: Couldn't resolve default property of object sender. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If eventSender.Checked Then
			' The two options exclude each other; with Option Strict Off, CheckState.Unchecked
			' converts to False.
			If Option50.Checked Then Option51.Checked = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
	
	Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
		'UPGRADE_WARNING: Couldn't resolve default property of object sender. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		If eventSender.Checked Then
			If Option51.Checked Then Option50.Checked = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
	
    Private Sub TraduciFormCambiApplicaInforEuroSedi()

        On Error Resume Next
        ' EN, ES, PO and FR get their own captions; any other code gets the Italian ones.
        Select Case Id_LinguaClient
            Case "EN"
                DatafinetransEtichetta.Text = "To" 'Analisi cambi da al
                DatainiziotransEtichetta.Text = "From"
                Etichetta8.Text = "Branch" 'sede
                Label23.Text = "Use Doc. Date"
                Me.Label25.Text = "Conversion InforEuro"
                Me.Option50.Text = "Use Summary Date"
                Me.Option51.Text = "Use Report Date"
            Case "ES"
                DatafinetransEtichetta.Text = "A" 'Analisi cambi da al
                DatainiziotransEtichetta.Text = "Del"
                Etichetta8.Text = "Rama" 'sede
                Label23.Text = "Utilice Documento Fecha"
                Me.Label25.Text = "InforEuro conversión"
                Me.Option50.Text = "Uso Fecha Balance"
                Me.Option51.Text = "Usar Fecha de informe"
            Case "PO"
                DatafinetransEtichetta.Text = "A" 'Analisi cambi da al
                DatainiziotransEtichetta.Text = "De"
                Etichetta8.Text = "Filial" 'sede
                Label23.Text = "Use Document Data"
                Me.Label25.Text = "InforEuro Conversion"
                Me.Option50.Text = "Use Data Balanço"
                Me.Option51.Text = "Use data relatório"
            Case "FR"
                DatafinetransEtichetta.Text = "Un" 'Analisi cambi da al
                DatainiziotransEtichetta.Text = "De"
                Etichetta8.Text = "Branche" 'sede
                Label23.Text = "Utilisez Document Date"
                Me.Label25.Text = "Conversion InforEuro"
                Me.Option50.Text = "Utiliser la date Bilan"
                Me.Option51.Text = "Utilisation date de Rapport"
            Case Else
                DatafinetransEtichetta.Text = "Al" 'Analisi cambi da al
                DatainiziotransEtichetta.Text = "Dal"
                Etichetta8.Text = "Sede" 'sede
                Label23.Text = "Usa Data Documento"
                Me.Label25.Text = "Conversione InforEuro"
                Me.Option50.Text = "Usa Data Bilancio"
                Me.Option51.Text = "Usa Data Report"
        End Select
    End Sub
	
	
End Class
