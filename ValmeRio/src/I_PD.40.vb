' Handles data entry on this form by moving focus across fields when Enter or Tab is pressed, and
' by checking each field before it moves on. Dates go through Formatta_data and ControllaDate, and
' amounts go through ControllaVirgola and FormatNumber. Picking a project fills the shared
' PD_ProgR, PD_SedeCom and PD_SedeAmm values and loads the site names. The two dates
' RADataPercipienti and RADataReport have to be filled before the project box can be used, because
' the project checks read both of them. The shared variables ImportoConVirgola, sql, Errore, rrcd0
' and cn are also used by other methods of the form.
Option Strict Off
Option Explicit On
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	'Importo con virgola (vecchio con punto)

	Private Sub RANrPr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RANrPr.Enter
		' Selects the whole text on entry, so typing replaces the old value. Many Enter handlers
		' below do the same.
		With RANrPr
			.Select(0, Len(.Text))
		End With
	End Sub
	

	Private Sub RADataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADataGrid1.DoubleClick
        ' From here on, runtime errors are skipped and the next statement runs, so the detail is
        ' still loaded even if a step fails.
        On Error Resume Next

        ' Leaves early when IsNt judges the grid's row count.
        If IsNt(RADataGrid1.Rows.Count) Then Exit Sub
        ' Saves the first visible row and the current row index in shared fields before
        ' RAVisualizza_dettaglio runs.
        RAPosStart1 = RADataGrid1.FirstDisplayedScrollingRowIndex
        RAPosDgv1 = RADataGrid1.CurrentRow.Index

        RAVisualizza_dettaglio()
        ' Editing resumes from the item combo once the detail has been loaded.
        RADcBItem.Enabled = True

        RADcBItem.Focus()
	End Sub
	
	Private Sub RADataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RADataGrid1.KeyUp
        On Error Resume Next
        Dim KeyCode As Short = eventArgs.KeyCode

        If RADataGrid1 Is Nothing Then Exit Sub

        If KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            RADataGrid1.RowTemplate.Height = 19
            ' RowTemplate only affects rows created after this point, so each existing row is also
            ' set by hand.
            For Each r As DataGridViewRow In RADataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub

    Private Sub RANumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RANumeroFattura.Enter
        With RANumeroFattura
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RANumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RANumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            ' 13 is carriage return (Enter) and 9 is Tab. Setting Handled keeps the key from
            ' reaching the control, and focus is moved by code instead.
            Case 13, 9
                eventArgs.Handled = True

                RADcProgetto.Focus()

        End Select
    End Sub


    Private Sub RADataDoc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADataDoc.Enter
        ' An empty document date starts from the RADataPercipienti date.
        If IsNt(RADataDoc.Text) Then RADataDoc.Text = RADataPercipienti.Text
        With RADataDoc
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RADataDoc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RADataDoc.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim data_ok As Boolean
        Dim Appoggio As String
        Select Case KeyAscii
            Case 13, 9
                eventArgs.Handled = True

                Appoggio = RADataDoc.Text
                ' The text is copied into Appoggio, and Appoggio and data_ok are read back after
                ' the call. On success the reformatted copy replaces the text. On failure the text
                ' is selected again and focus stays in the field.
                Formatta_data(Appoggio, data_ok)
                If data_ok = False Then
                    With RADataDoc
                        .Select(0, Len(.Text))
                    End With

                    RADataDoc.Focus()
                    Exit Sub
                Else
                    RADataDoc.Text = Appoggio
                End If

                ' The focus chain runs report date, then document date, then invoice number, then
                ' project.
                RANumeroFattura.Focus()

        End Select
    End Sub


    Private Sub RADataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADataReport.Enter
        ' An empty report date is filled from RADataPercipienti, as the document date is.
        If IsNt(RADataReport.Text) Then RADataReport.Text = RADataPercipienti.Text

        With RADataReport
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RADataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RADataReport.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim data_ok As Boolean
        Dim Data_Documento_app As Date
        Dim Data_report_app As Date
        Dim appoggio As String
        Select Case KeyAscii
            Case 13, 9
                eventArgs.Handled = True


                appoggio = RADataReport.Text
                Formatta_data(appoggio, data_ok)
                If data_ok = False Then
                    With RADataReport
                        .Select(0, Len(.Text))
                    End With

                    RADataReport.Focus()
                    Exit Sub
                Else
                    RADataReport.Text = appoggio

                    ' ControllaDate receives the RADataPercipienti date as the document date, the
                    ' report date, the current project PD_ProgR and Id_SedeGlobale.
                    Data_Documento_app = CDate(RADataPercipienti.Text)
                    Data_report_app = CDate(RADataReport.Text)

                    If ControllaDate(Data_Documento_app, Data_report_app, PD_ProgR, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        ' When the check fails, the project box text is cleared and focus goes
                        ' back to the report date.
                        RADcProgetto.Text = ""
                        RADataReport.Focus()
                        Exit Sub
                    End If
                End If

                RADataDoc.Focus()

        End Select
    End Sub

    Private Sub RADataPag_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADataPag.Enter
        ' An empty payment date also starts from RADataPercipienti.
        If IsNt(RADataPag.Text) Then RADataPag.Text = RADataPercipienti.Text
        With RADataPag
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RADataPag_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RADataPag.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim data_ok As Boolean
        Dim Appoggio As String
        Dim Data_Documento_app As Date
        Dim Data_report_app As Date
        Select Case KeyAscii
            Case 13, 9
                eventArgs.Handled = True


                Appoggio = RADataPag.Text
                Formatta_data(Appoggio, data_ok)
                If data_ok = False Then
                    With RADataPag
                        .Select(0, Len(.Text))
                    End With

                    RADataPag.Focus()
                    Exit Sub
                Else
                    RADataPag.Text = Appoggio
                    ' Both dates given to ControllaDate here come from RADataPag.
                    Data_Documento_app = CDate(RADataPag.Text)
                    Data_report_app = CDate(RADataPag.Text)

                    If ControllaDate(Data_Documento_app, Data_report_app, PD_ProgR, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        RADataPag.Focus()
                        Exit Sub
                    End If
                End If
                ' A valid payment date moves focus to RACommand2.
                RACommand2.Focus()
        End Select
    End Sub
	
	Private Sub RAAlIrpef_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RAAlIrpef.Enter
		' The default uses a comma as the decimal sign, so it matches the format FormatNumber
		' gives below.
		If IsNt(RAAlIrpef.Text) Then RAAlIrpef.Text = "0,00"
		With RAAlIrpef
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub RAAlIrpef_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RAAlIrpef.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Select Case KeyAscii
			
			Case 13, 9
				eventArgs.Handled = True
				
				' An empty or non-numeric rate keeps focus in the field with its text selected.
				If RAAlIrpef.Text = "" Then
					With RAAlIrpef
						.Select(0, Len(.Text))
					End With
					
					RAAlIrpef.Focus()
				ElseIf IsNumeric(RAAlIrpef.Text) = False Then 
					With RAAlIrpef
						.Select(0, Len(.Text))
					End With
					
					RAAlIrpef.Focus()
				Else 
					' ImportoConVirgola is shared and passed to ControllaVirgola before
					' formatting. FormatNumber with 2 then shows exactly two decimals, so for
					' example 20 becomes 20,00 when the decimal sign is a comma.
					ImportoConVirgola = RAAlIrpef.Text
					ControllaVirgola(ImportoConVirgola)
					RAAlIrpef.Text = FormatNumber(ImportoConVirgola, 2)
	
					' The description field is enabled only after a valid rate has been entered.
					RADescription.Enabled = True
	                RADescription.Focus()
				End If
				
		End Select
	End Sub
	
	Private Sub RAImporto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RAImporto.Enter
		With RAImporto
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub RAImporto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RAImporto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Select Case KeyAscii
			
			Case 13, 9
				eventArgs.Handled = True
				
				If RAImporto.Text = "" Then
					With RAImporto
						.Select(0, Len(.Text))
					End With
					
					RAImporto.Focus()
				ElseIf IsNumeric(RAImporto.Text) = False OrElse CDbl(RAImporto.Text) = 0 Then 
					With RAImporto
						.Select(0, Len(.Text))
					End With
					
					RAImporto.Focus()
				Else 
					ImportoConVirgola = RAImporto.Text
					ControllaVirgola(ImportoConVirgola)
					RAImporto.Text = FormatNumber(ImportoConVirgola, 2)
					
					' The rate field is enabled only once a valid, non-zero amount exists.
					RAAlIrpef.Enabled = True
					RAAlIrpef.Focus()
				End If
		End Select
	End Sub
	
	Private Sub RAIrpef_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RAIrpef.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Select Case KeyAscii
			
			Case 13, 9
				eventArgs.Handled = True
				
				' Unlike the amount fields, bad input does not block here: it becomes 0,00 and the
				' flow continues.
				If IsNumeric(RAIrpef.Text) = True Then
					ImportoConVirgola = RAIrpef.Text
					ControllaVirgola(ImportoConVirgola)
					RAIrpef.Text = FormatNumber(ImportoConVirgola, 2)
				Else 
					RAIrpef.Text = "0,00"
				End If
				' The value is saved first and the totals are recalculated before focus leaves, so
				' the totals include the new value.
				RASalvaIrpefTemp()
				
				RATotale_Percipienti()
				RACommand2.Focus()
		End Select
	End Sub
	
	Private Sub RARef_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RARef_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Select Case KeyAscii
			
			Case 13, 9
				eventArgs.Handled = True
				' Cuts the reference to its first 50 characters before saving. The Leave handler
				' does the same when the field is left another way.
				If Len(RARef_Nr.Text) > 50 Then
					RARef_Nr.Text = Mid(RARef_Nr.Text, 1, 50)
				End If
				' Errore is cleared before RASalvaDett, so only a failure from this save is seen.
				' On success the detail is emptied and a new entry is prepared. Either way focus
				' returns to the item combo.
				Errore = False
				RASalvaDett()
				
				If Errore = False Then
					RAAzzera_dettaglio()
					RAPrepara_inserimento()
					
					RADcBItem.Enabled = True
					
					RADcBItem.Focus()
				Else 
					RADcBItem.Enabled = True
					
					RADcBItem.Focus()
				End If
				
		End Select
	End Sub
	
	Private Sub RARef_Nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RARef_Nr.Leave
		On Error Resume Next
		If Len(RARef_Nr.Text) > 50 Then
			RARef_Nr.Text = Mid(RARef_Nr.Text, 1, 50)
		End If
	End Sub
	
	Private Sub RADcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles RADcProgetto.SelectionChangeCommitted
        ' Nothing happens when the committed selection has no value.
        If RADcProgetto.SelectedValue Is Nothing Then Exit Sub

        ' PD_ProgR takes the selected project id, and the box shows the matching item text.
        PD_ProgR = RADcProgetto.SelectedValue
        RADcProgetto.Text = RADcProgetto.GetItemText(RADcProgetto.SelectedItem)

        ' From here on, runtime errors, such as CDate on an empty date, are skipped and the next
        ' statement runs.
        On Error Resume Next
        Dim Data_Documento_app As Date
        Dim Data_Report_app As Date
        If IsNt(PD_ProgR) = False Then
            Data_Documento_app = CDate(RADataPercipienti.Text)
            Data_Report_app = CDate(RADataReport.Text)

            If ControllaDate(Data_Documento_app, Data_Report_app, PD_ProgR, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                RADcProgetto.Text = ""
                ' A failed date check drops the project and both sites. The administrative site
                ' falls back to Id_SedeGlobale when that value is above 1.
                PD_ProgR = 0
                PD_SedeCom = 0
                PD_SedeAmm = 0
                If Id_SedeGlobale > 1 Then
                    PD_SedeAmm = Id_SedeGlobale
                End If
                RADataPercipienti.Focus()
                Exit Sub
            End If
        Else
            RADataPercipienti.Focus()
        End If

        ' A project outside its validity dates only gives a warning; the selection is kept.
        If DataValiditaProgetto(CDate(RADataReport.Text), PD_ProgR) = False Then
            MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
        End If

        If IsNt(PD_ProgR) = False Then
            RACaricaBItem()
            ' For ids above 10000001 the operating site comes from the project through
            ' Sede_progetto. Lower ids, including 10000001 itself, go to the contact-based branch.
            If PD_ProgR > 10000001 Then
                RADcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

                PD_SedeCom = Sede_progetto(PD_ProgR)

                If IsNt(PD_SedeCom) = False Then
                    ' An empty administrative site defaults to Id_SedeGlobale in this branch.
                    If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
                    ' CaricaValore looks up the città column of elencosedi by idsede, to show site
                    ' names.
                    RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                    RADcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)

                    ' UsaSedeAmm decides whether the administrative site combo is enabled and
                    ' focused, or whether focus skips to RANrPr.
                    If UsaSedeAmm() = True Then
                        RADcSedeAmm.Enabled = True
                        RADcSedeAmm.Focus()
                    Else
                        RANrPr.Focus()
                    End If
                End If
            Else
                If IsNt(PD_Contatto) = False Then

                    ' The contact's idsede becomes the operating site. When it is empty,
                    ' Id_SedeGlobale is used instead.
                    rrcd0.Open("select idsede from contatti where idcontatto = " & PD_Contatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    If IsNt(rrcd0.Fields("idsede").Value) = False Then
                        PD_SedeCom = rrcd0.Fields("idsede").Value
                    Else
                        PD_SedeCom = Id_SedeGlobale
                    End If
                    rrcd0.Close()

                    ' In this branch an empty administrative site defaults to the operating site,
                    ' not to Id_SedeGlobale.
                    If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom

                    RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                    RADcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)

                    RADcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    RADcSede.Focus()
                End If

            End If
        End If
    End Sub

    Private Sub RADcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADcProgetto.Enter
        ' Entering the project box sends focus back to the first empty date, so both dates exist
        ' before a project is checked.
        If IsNt(RADataPercipienti.Text) Then
            RADataPercipienti.Focus()
        Else
            If IsNt(RADataReport.Text) Then
                RADataReport.Focus()
            Else
                With RADcProgetto
                    RADcProgetto.Select(0, Len(RADcProgetto.Text))
                End With
            End If
        End If
    End Sub

    Private Sub RADcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RADcProgetto.KeyUp
        ' Shift is a Boolean, so comparing it with 0 means the Shift key is not held. Delete
        ' clears the project and sites in the same way a failed date check does.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            PD_ProgR = 0
            PD_SedeCom = 0
            PD_SedeAmm = 0
            If Id_SedeGlobale > 1 Then
                PD_SedeAmm = Id_SedeGlobale
            End If
        End If

        ' F8 reloads the list with open projects (chiuso 0 or null) whose short title contains the
        ' typed text, passed through Controlla_Likestringa. It then shows the name of the current
        ' PD_ProgR again.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(RADcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(RADcProgetto, sql, "titolobreve", "id")

            On Error Resume Next
            RADcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)

            With RADcProgetto
                .Select(0, Len(.Text))
            End With
        End If

        ' F9 reloads every project, closed ones included, ordered by short title.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(RADcProgetto, sql, "titolobreve", "id")

            On Error Resume Next
            RADcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)

            With RADcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub RADcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RADcProgetto.KeyPress
        Dim Data_Documento_app As Date
        Dim Data_Report_app As Date
        ' Enter and Tab are ignored until a project id is set.
        If IsNt(PD_ProgR) Then Exit Sub
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            Data_Documento_app = CDate(RADataPercipienti.Text)
            Data_Report_app = CDate(RADataReport.Text)

            If ControllaDate(Data_Documento_app, Data_Report_app, PD_ProgR, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                RADcProgetto.Text = ""
                RADataPercipienti.Focus()
                Exit Sub
            End If

            If DataValiditaProgetto(CDate(RADataReport.Text), PD_ProgR) = False Then
                MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
            End If

            RACaricaBItem()
            ' Only id 10000001 lets the user pick the site by hand. Every other id disables the
            ' site combo and moves focus on to RANrPr.
            If PD_ProgR = 10000001 Then
                RADcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                RADcSede.Enabled = True
                RADcSede.Focus()
            Else
                RADcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                RADcSede.Enabled = False
                RANrPr.Focus()
            End If
        End If
    End Sub
	
	''' <summary>
	''' Fills RADcRitenuta with accounts whose idgruppi starts with D.XI., whose idmastro is 2 and
	''' whose Number is positive. Each entry shows the account name joined to its report name, and
	''' errors are skipped.
	''' </summary>
	Private Sub CaricaContiIrpef()
		On Error Resume Next
		sql = " select Idconto, "
		sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto from conti"
		
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " idgruppi like 'D.XI.%'"
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " idmastro = 2"
		
		sql = sql & vbCrLf & " AND Number > 0 "
		sql = sql & vbCrLf & " order by NomeConto + ' ' + ContoReport "
		CaricaCB(RADcRitenuta, sql, "NomeConto", "idconto")
        On Error Resume Next

    End Sub

    ''' <summary>
    ''' RAOption10, RAOption11 and RAOption12 work as one exclusive group: checking one unchecks the
    ''' other two and reloads the items for the new choice.
    ''' </summary>
    Private Sub RAOption10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RAOption10.Click
        If eventSender.Checked Then
            RAOption11.Checked = False
            RAOption12.Checked = False
            RACaricaBItem()
        End If
    End Sub

    Private Sub RAOption11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RAOption11.Click
        If eventSender.Checked Then
            RAOption10.Checked = False
            RAOption12.Checked = False
            RACaricaBItem()
        End If
    End Sub

    Private Sub RAOption12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RAOption12.Click
        If eventSender.Checked Then
            RAOption10.Checked = False
            RAOption11.Checked = False
            RACaricaBItem()
        End If
    End Sub
End Class
