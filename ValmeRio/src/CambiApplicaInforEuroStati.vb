''' <summary>
''' Applies InforEuro exchange rates to every site of one chosen country over a date range. The
''' country combo sets C_stato, and Enter moves through country, start date, end date and the apply
''' button, with each date checked by Formatta_data first. Command110 reads every site id of the
''' country from elencosedi and calls NuovaApplCambi.Applica_NewTassiEuro once per site. The start
''' date is never earlier than F_DataEsercizio(). Closing the form drops two work tables whose names
''' end in NomePc, then calls Back_Form.
''' </summary>
Friend Class CambiApplicaInforEuroStati
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Read back after each Formatta_data call to decide whether the typed date is accepted or the
    ''' field is reselected for correction.
    ''' </summary>
    Dim valida As Boolean
    Dim Val_Data As String
    ''' <summary>
    ''' Id of the selected country; the combo handlers reset it to 0 when IsNt reports it empty, and
    ''' every apply run needs it set.
    ''' </summary>
    Dim C_stato As Double
    ''' <summary>
    ''' Holds the site being processed during the per-site loop in Command110.
    ''' </summary>
    Dim C_sede As Double
    Dim Stringa As String
    Private Sub Command110_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command110.Click
        ' Without a country nothing runs, and a blank start date only returns focus to the field.
        If IsNothing.IsNt(C_stato) Then Exit Sub
        If IsNothing.IsNt(Datainizio.Text) Then
            Datainizio.Focus()
        Else
            If Not IsDate(Datainizio.Text) Then Exit Sub
            If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            Cursor = System.Windows.Forms.Cursors.AppStarting
            ProgressBar1.Visible = True
			Cursor = System.Windows.Forms.Cursors.AppStarting
			ProgressBar1.Visible = True
			' The DataRep flag is set from the option pair before any site is processed: Option51
			' (report date) sets it, otherwise it stays False.
			CambiManuali.AggiornaDataFatturaNull()
			DataRep = False
			If Option51.Checked Then DataRep = True
			' The lower bound starts at F_DataEsercizio() and is replaced by the typed start date
			' only if that date is later, so an earlier date typed by the user is ignored.
			Dim minData As String = CStr(F_DataEsercizio())
			If Not IsNothing.IsNt(Datainizio.Text) Then
				If CDate(Datainizio.Text) > CDate(minData) Then
					minData = Datainizio.Text
				End If
			End If
			' When the end field is blank, maxData is passed on as an empty string.
			Dim maxData As String = ""
			If Not IsNothing.IsNt(Datafine.Text) Then
				maxData = Datafine.Text
			End If
			Dim libero1 As Integer = 1
			NuovaApplCambi.UsaSedeI = False
			' Sedi starts with one slot, so Sedi(0) exists even when the query returns no rows and
			' keeps its default value for the check after the query.
			Dim Sedi() As Double = New Double(0) {}
			Dim N_indice As Integer = 0
			Dim Indice As Integer
            With rrcd0
                sql = "Select idSede from elencosedi where IdStato =" & C_stato
                ' The country id is joined straight into the SQL text as a Double.
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' The first row fills slot 0, and each later row grows the array by one with ReDim
                ' Preserve, so N_indice ends as the last valid index. For three sites, N_indice is
                ' 2.
                If Not .EOF Then Sedi(0) = .Fields("IdSede").Value
                If Not .EOF Then .MoveNext()
                Do While Not .EOF
                    N_indice = N_indice + 1
                    ReDim Preserve Sedi(N_indice)
                    Sedi(N_indice) = .Fields("IdSede").Value
                    .MoveNext()
                Loop
                .Close()
            End With
			' Only the first site decides the early exit, which also restores the cursor and hides
			' the progress bar; later sites are checked one by one in the loop.
			C_sede = Sedi(0)
            If IsNothing.IsNt(C_sede) Then
                Cursor = System.Windows.Forms.Cursors.Default
                ProgressBar1.Visible = False
                Exit Sub
            End If
            ' Applica_NewTassiEuro is called once per site with the same date range. The leading
            ' 0, libero1 = 1 and the three Boolean flags are the same on every call.
            For Indice = 0 To N_indice
                C_sede = Sedi(Indice)
                If Not IsNothing.IsNt(C_sede) Then
                    NuovaApplCambi.Applica_NewTassiEuro(0, C_sede, libero1, minData, maxData, False, True, False)
                End If
            Next
            MsgBox("Done")
            Cursor = System.Windows.Forms.Cursors.Default
            ProgressBar1.Visible = False
            ' Cursor and progress bar are reset only on this normal path. Close_rrcd runs after
            ' the final MsgBox.
            Close_rrcd()
        End If
    End Sub
    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
    End Sub
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
        Stringa = DataStartElaborazione()
        ' Entering an empty field fills it with the day after LaDataDef(). A date typed earlier
        ' is kept when the field is re-entered.
        If IsNothing.IsNt(Datainizio.Text) Then
            Datainizio.Text = CStr(System.DateTime.FromOADate(LaDataDef().ToOADate + 1))
        End If
        With Datainizio
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        ' Key code 13 is Enter. Enter is consumed here so the field does not beep, and a blank
        ' field just keeps focus.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(Datainizio.Text) Then
                Val_Data = Datainizio.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    With Datainizio
                        .Select(0, Len(.Text))
                    End With
                    Datainizio.Focus()
                Else
                    ' The text written back is Val_Data as returned by Formatta_data, so the field
                    ' shows the formatted date.
                    Datainizio.Text = Val_Data
                    Datainizio.Text = Val_Data
                    Datafine.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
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
            ' Unlike the start field, Enter on a blank end date leaves focus where it is, because
            ' an open end date is allowed.
            If IsNothing.IsNt(Datafine.Text) Then Exit Sub
            Val_Data = Datafine.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                With Datafine
                    .Select(0, Len(.Text))
                End With
                Datafine.Focus()
            Else
                Datafine.Text = Val_Data
                Datafine.Text = Val_Data
                Command110.Focus()
            End If
        End If
    End Sub
    Private Sub CambiApplicaInforEuroStati_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are ignored so that a missing work table does not stop the form from closing, and
        ' Back_Form still runs.
        On Error Resume Next
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)
        Back_Form()
    End Sub
	Private Sub CaricaDcStati()
		' Fills the combo with all countries ordered by description. It then shows the description
		' of C_stato, which is 0 on first load.
		If IsNothing.IsNt(C_stato) Then
			C_stato = 0
		End If
		sql = "SELECT  "
		sql = sql & vbCrLf & " IdStato"
		sql = sql & vbCrLf & " ,DescStato"
		sql = sql & vbCrLf & " From Stati"
		sql = sql & vbCrLf & " order by DescStato"
		CaricaCB(DCStato, sql, "DescStato", "idStato")
		On Error Resume Next
        DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_stato)
    End Sub

    Private Sub DCStato_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCStato.SelectionChangeCommitted

        ' A commit with no selected value leaves C_stato unchanged.
        If DCStato.SelectedValue Is Nothing Then Exit Sub


        ' C_stato takes the combo's value member, idStato, as set up in CaricaDcStati.
        C_stato = DCStato.SelectedValue
        DCStato.Text = DCStato.GetItemText(DCStato.SelectedItem)
        If Not IsNothing.IsNt(C_stato) Then

            DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_stato)
        End If
        Datainizio.Focus()

    End Sub

    Private Sub DCStato_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCStato.KeyPress
        ' Enter (13) and Tab (9) both confirm the current country and move to the start date, but
        ' only once C_stato is set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_stato) Then
                DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_stato)
                Datainizio.Focus()
            End If
        End If
    End Sub



    Private Sub DCStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCStato.Enter
        ' Entering the combo redisplays the description of the stored country and selects it, so
        ' typing replaces the whole text.
        If IsNothing.IsNt(C_stato) Then
            C_stato = 0
        End If
        DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_stato)
		With DCStato
			.Select(0, Len(DCStato.Text))
		End With
	End Sub
	Private Sub CambiApplicaInforEuroStati_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Labels are translated before the combo is filled. The On Error Resume Next here also
        ' covers failures in CaricaDcStati.
        TraduciFormCambiApplicaInforEuroStati()
		CaricaDcStati()
	End Sub
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        ' Only checking the box calls E_UpdateDataFattura; unchecking it does nothing.
        If Check2.CheckState = CheckState.Checked Then
            E_UpdateDataFattura()
        End If
    End Sub
    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged
        ' Option50 and Option51 are kept mutually exclusive by hand: checking one unchecks the
        ' other, and the unchecking event is ignored because Checked is then False.
        If eventSender.Checked Then
            If Option50.Checked = True Then
                Option51.Checked = False
            End If
        End If
    End Sub
    Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
        If eventSender.Checked Then
            If Option51.Checked = True Then
                Option50.Checked = False
            End If
        End If
    End Sub
    Private Sub TraduciFormCambiApplicaInforEuroStati()
        On Error Resume Next
        ' Any language code other than EN, ES, PO or FR falls through to the Italian labels.
        Select Case Id_LinguaClient
            Case "EN"
                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"
                Etichetta8.Text = "Country"
                Label23.Text = "Use Doc. Date"
                Label25.Text = "Conversion InforEuro"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"
            Case "ES"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "Del"
                Etichetta8.Text = "Pays"
                Label23.Text = "Utilice Documento Fecha"
                Label25.Text = "InforEuro conversión"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"
            Case "PO"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"
                Etichetta8.Text = "Paìs"
                Label23.Text = "Use Document Data"
                Label25.Text = "InforEuro Conversion"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"
            Case "FR"
                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"
                Etichetta8.Text = "Pays"
                Label23.Text = "Utilisez Document Date"
                Label25.Text = "Conversion InforEuro"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"
            Case Else
                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"
                Etichetta8.Text = "Stato"
                Label23.Text = "Usa Data Documento"
                Label25.Text = "Conversione InforEuro"
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"
        End Select
    End Sub
End Class
