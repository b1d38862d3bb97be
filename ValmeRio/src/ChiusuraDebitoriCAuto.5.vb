' Flags rows of the work table named in NomeTabella and then posts closing entries for the flagged
' ones. Choosing a project, contact or competence site rebuilds the spunta flags with SQL updates,
' grid clicks toggle one transaction or a whole contact, and each change is followed by
' CalcolaTotali and Ridimensiona. Command3 checks the description and dates, walks the flagged
' rows in contact order, calls ChiudiSaldi for rows whose keys differ from the closing target, and
' deletes handled rows. The filters and grid positions live in shared fields rather than
' parameters, so each handler depends on what earlier ones left there.
Option Strict Off
Option Explicit On
Partial Friend Class ChiusuraDebitoriCAuto
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Clears the project, competence and contact filters, their combo texts and N_riga. It does
	''' nothing while ApriDbSede.Errore is still set, so after a failed check in Command3 the
	''' filters stay as they were.
	''' </summary>
	Private Sub Prepara_inserimento()
		If ApriDbSede.Errore = True Then Exit Sub
		C_ProgettoComp = 0
		C_FiltraComp = 0
		C_Contatto = 0
		Me.DcProgettoL.Text = ""
		Me.DcSedi.Text = ""
		Me.DataCombo2.Text = ""
		N_riga = 0
	End Sub
	
	''' <summary>
	''' Reloads the grid through CaricaChiusureNew and then refreshes the totals and layout.
	''' </summary>
	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		CaricaChiusureNew()
		CalcolaTotali()
		Ridimensiona()
	End Sub
	
	Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
		' A contact must be chosen first; its id is handed to the loaded form through the shared
		' Id_Fornitore field.
		If IsNothing.IsNt(C_Contatto) Then Exit Sub
		Id_Fornitore = C_Contatto
		TreatForms.LoadForm("MovimentiFiltri_Pd", True)
	End Sub
	
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNothing.IsNt(Descrizione.Text) Then
            ApriDbSede.Errore = True
            Descrizione.Focus()
            Exit Sub
        End If
        ' Both dates must be present and parse as dates before the close can run; each failure
        ' sets the shared error flag and focuses the field at fault.
        If IsNothing.IsNt(Data.Text) = True Or IsDate(Data.Text) = False Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataReg.Text) = True Or IsDate(DataReg.Text) = False Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Data.Text) = True Or IsDate(Data.Text) = False Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataReg.Text) = True Or IsDate(DataReg.Text) = False Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
        ' From here on, errors do not stop the method; the loop relies on Err.Number to skip rows
        ' whose fields cannot be read.
        On Error Resume Next
        Dim data1 As Date
        Dim data2 As Date
        Dim valuta1 As Double
        ' Both bounds given to ControllaDate come from DataReg, so only the registration date is
        ' checked against the site given by Id_SedeGlobale.
        data1 = DataReg.Text
        data2 = DataReg.Text
        valuta1 = 10000001
        If Not ControllaDate(data1, data2, valuta1, Id_SedeGlobale) Then
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Me.DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        DataGrid1.Rows(0).Selected = True

        SalvaSC = True
        SalvaSA = False
        ProgressBar1.Visible = True
        ' Only flagged rows are closed, grouped by contact.
        sql = "select * from " & NomeTabella & " where spunta = 1 order by idcontatto"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With nothing flagged the cursor is closed and the filters are reset without touching the
        ' progress bar.
        If rrcd0.EOF Then
            Close_rrcd()
            Prepara_inserimento()
            Exit Sub
        Else
            ' Moving to the last row first makes RecordCount complete before the bar step is
            ' derived; MoveFirst then returns to the first row.
            rrcd0.MoveLast()
            Inizio = 0
            ' Step per row: a bar maximum of 100 with 3 rows gives 33.33.
            PassiBarra = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
            PosizioneBarra = 0
            rrcd0.MoveFirst()

            ' This recordset on partitadoppia is opened once, before the loop, and is not reopened
            ' for each row.
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Do Until rrcd0.EOF
                Err.Clear()
                C_Valuta = 1001
                ' Because C_Progetto is set to the same constant the test compares against, the
                ' first branch is taken, so competence and administrative site are both 1.
                C_Progetto = 10000001
                If C_Progetto = 10000001 Then
                    C_Comp = 1
                    C_Amm = C_Comp
                Else
                    C_Comp = Sede_progetto(C_Progetto)
                    C_Amm = C_Comp
                End If
                ' A row already carrying exactly the target project, currency and both sites needs
                ' no closing and jumps to the progress and delete step.
                If rrcd0("idprogettorendiconto").Value = C_Progetto Then
                    If rrcd0("IdValuta").Value = C_Valuta Then
                        If rrcd0("IdSedeCompetenza").Value = C_Comp Then
                            If rrcd0("IdSedeAmm").Value = C_Amm Then
                                GoTo avanti
                            End If
                        End If
                    End If
                End If
                ' Each balance is withdrawals minus deposits: prelievi 150 and depositi 100 give
                ' importo 50. A negative result means deposits exceed withdrawals.
                importo = (rrcd0("importoprelievi").Value - rrcd0("importodepositi").Value)
                Euro = (rrcd0("europrelievi").Value - rrcd0("eurodepositi").Value)
                DValuta = (rrcd0("AValuta").Value - rrcd0("DValuta").Value)
                ' A failed field read leaves Err.Number set, so that row is neither closed here
                ' nor deleted below.
                If Err.Number = 0 Then ChiudiSaldi(C_Progetto, C_Comp, C_Amm, C_Valuta)
avanti:
                ' The bar wraps to zero instead of reaching the maximum: with a step of 33.33 the
                ' positions run 33.33, 66.67, then 0.
                If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                    PosizioneBarra += PassiBarra
                Else
                    PosizioneBarra = 0
                End If
                ProgressBar1.Value = CInt(PosizioneBarra)

                ' Every visited row that raised no error leaves the work table, whether it was
                ' closed or skipped, so a second run does not handle it again.
                If Err.Number = 0 Then rrcd0.Delete()
                rrcd0.MoveNext()
            Loop
            Close_rrcd()


            ' Inizio was reset to 0 before the loop; the message shows it together with the
            ' current value of Fine.
            MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)
            Sede_Passaggio = 0
            ProgressBar1.Visible = False
            Prepara_inserimento()
            CalcolaTotali()
            Ridimensiona()
        End If
    End Sub
	
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		C_ProgettoComp = 0
		C_Contatto = 0
		
		CaricaChiusureNew()
		CalcolaTotali()
		Ridimensiona()
	End Sub
	
	Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
		' Delete without Shift clears the contact filter before asking, so the rebuilt flags use
		' only the project and competence filters.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			C_Contatto = 0
			If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
			
			' All flags are cleared first, so only rows matching the current filters end up
			' flagged.
			sql = "update " & NomeTabella & " set spunta = 0 "
			
			EseguiSqlComm(sql)
			
			' The filters are joined with AND, and the search for "where" decides whether a
			' condition opens or extends the clause. For example, project 12 with competence 3
			' gives "where T.idprogettorendiconto = 12 and ( T.idsedecompetenza =3 )". With no
			' filter set, every row is flagged.
			sql = "update " & NomeTabella & " set spunta = 1 "
			If Not IsNothing.IsNt(C_ProgettoComp) Then
				sql = sql & vbCrLf & " where "
				sql = sql & NomeTabella & ".idprogettorendiconto = "
				sql = sql & C_ProgettoComp
			End If
			
			If Not IsNothing.IsNt(C_Contatto) Then
				If InStr(1, sql, "where") = 0 Then
					sql = sql & vbCrLf & " where "
				Else
					sql = sql & vbCrLf & " and "
				End If
				sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
				sql = sql & vbCrLf & " ) "
			End If
			
			If Not IsNothing.IsNt(C_FiltraComp) Then
				If InStr(1, sql, "where") = 0 Then
					sql = sql & vbCrLf & " where "
				Else
					sql = sql & vbCrLf & " and "
				End If
				sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
				sql = sql & vbCrLf & " ) "
			End If
			EseguiSqlComm(sql)
			CalcolaTotali()
			Ridimensiona()
		End If
	End Sub
	
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
        ' Both dates must be filled before a project can be applied; otherwise focus moves to the
        ' empty one and nothing is stored.
        If IsNothing.IsNt(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataReg.Text) Then
            DataReg.Focus()
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.Default

        C_ProgettoComp = CDbl(DcProgettoL.SelectedValue)
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)

        ' Answering No keeps the chosen project in C_ProgettoComp but leaves the existing flags
        ' untouched.
        If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        sql = "update " & NomeTabella & " set spunta = 0 "
        EseguiSqlComm(sql)
        sql = "update " & NomeTabella & " set spunta = 1 "
        If Not IsNothing.IsNt(C_ProgettoComp) Then
            sql = sql & vbCrLf & " where "
            sql = sql & NomeTabella & ".idprogettorendiconto = "
            sql = sql & C_ProgettoComp
        End If
        If Not IsNothing.IsNt(C_Contatto) Then
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
            sql = sql & vbCrLf & " ) "
        End If
        If Not IsNothing.IsNt(C_FiltraComp) Then
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
            sql = sql & vbCrLf & " ) "
        End If
        EseguiSqlComm(sql)
        CalcolaTotali()
        Ridimensiona()
    End Sub
	
	Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
		' Entering the combo clears the project filter and shows the text CaricaValore returns for
		' id 0, selected so typing replaces it.
		C_ProgettoComp = 0
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoComp)
		DcProgettoL.Select(0, Len(DcProgettoL.Text))
	End Sub
	
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		' Shared position fields are cleared before closing so the next opening starts fresh.
		N_transizione = 0
		Sede_Passaggio = 0
		N_riga = 0
		Me.Close()
	End Sub
	
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        If DataGrid1 Is Nothing Then Exit Sub
        Dim NomeForm As String
        ' The grid is copied through the clipboard into the ExpForm sheet of a workbook in the
        ' temp folder, then saved under the form's name.
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        xlSheet.Range("A1").Activate()

        xlSheet.Paste()
        xlSheet.Cells.Select()
        ' A fixed row height is set before the autofit passes, which then resize every row and
        ' column to the pasted content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()
        ' The first pasted column is removed and the remaining columns shift left.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        NomeForm = Me.Name
        SalvaXls(NomeForm)
    End Sub
	
	Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
		
		Cursor = System.Windows.Forms.Cursors.Default
		
		' An empty date defaults to December 31 of the year after the balance year: a balance date
		' in year Y gives December 31 of Y+1.
		If IsNothing.IsNt(Data.Text) Then Data.Text = DateSerial(Year(F_DataBilancio) + 1, 12, 31)
		
		With Data
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Then
			If Not IsNothing.IsNt(Data.Text) Then
				Val_Data = Data.Text
				' Formatta_data normalises Val_Data in place and reports through valida whether it
				' is a usable date.
				Formatta_data(Val_Data, valida)
				If valida = False Then
					Data.SelectionStart = 0
					Data.SelectionLength = Len(Data.Text)
					Data.Focus()
				Else
					Data.Text = Val_Data
					' The accepted date is copied to the registration date too, which the user can
					' then change.
					DataReg.Text = Val_Data
					
					' The view runs from January 1 of the year after the balance year up to the
					' entered date.
					CreaViewConta(DateSerial(Year(F_DataBilancio) + 1, 1, 1), CDate(Data.Text), 0)
					
					DataReg.Focus()
				End If
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		' Non-numeric selected values are ignored, so a selection that has no id does not change
		' the contact filter.
		If IsNumeric(DataCombo2.SelectedValue) = False Then Exit Sub
		
        On Error Resume Next
        C_Contatto = CDbl(DataCombo2.SelectedValue)
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		
		
		If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		
		sql = "update " & NomeTabella & " set spunta = 0 "
		
		EseguiSqlComm(sql)
		
		sql = "update " & NomeTabella & " set spunta = 1 "
		If Not IsNothing.IsNt(C_ProgettoComp) Then
			sql = sql & vbCrLf & " where "
			sql = sql & NomeTabella & ".idprogettorendiconto = "
			sql = sql & C_ProgettoComp
		End If
		
		If Not IsNothing.IsNt(C_Contatto) Then
			If InStr(1, sql, "where") = 0 Then
				sql = sql & vbCrLf & " where "
			Else
				sql = sql & vbCrLf & " and "
			End If
			sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
			sql = sql & vbCrLf & " ) "
		End If
		
		If Not IsNothing.IsNt(C_FiltraComp) Then
			If InStr(1, sql, "where") = 0 Then
				sql = sql & vbCrLf & " where "
			Else
				sql = sql & vbCrLf & " and "
			End If
			sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
			sql = sql & vbCrLf & " ) "
		End If
		
		EseguiSqlComm(sql)
		CalcolaTotali()
		Ridimensiona()
	End Sub
	
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		With DataCombo2
			.Select(0, Len(DataCombo2.Text))
		End With
	End Sub
	
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		If Asc(eventArgs.KeyChar) = 13 Then
			' Enter reapplies the flags only when a contact is already chosen, then moves focus to
			' the date.
			If Not IsNothing.IsNt(C_Contatto) Then
				If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
				
				sql = "update " & NomeTabella & " set spunta = 0 "
                
                EseguiSqlComm(sql)
				
				sql = "update " & NomeTabella & " set spunta = 1 "
				If Not IsNothing.IsNt(C_ProgettoComp) Then
					sql = sql & vbCrLf & " where "
					sql = sql & NomeTabella & ".idprogettorendiconto = "
					sql = sql & C_ProgettoComp
				End If
				
				If Not IsNothing.IsNt(C_Contatto) Then
					If InStr(1, sql, "where") = 0 Then
						sql = sql & vbCrLf & " where "
					Else
						sql = sql & vbCrLf & " and "
					End If
					sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
					sql = sql & vbCrLf & " ) "
				End If
				
				If Not IsNothing.IsNt(C_FiltraComp) Then
					If InStr(1, sql, "where") = 0 Then
						sql = sql & vbCrLf & " where "
					Else
						sql = sql & vbCrLf & " and "
					End If
					sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
					sql = sql & vbCrLf & " ) "
				End If
				
                EseguiSqlComm(sql)
				CalcolaTotali()
				Ridimensiona()
				Data.Focus()
			End If
		End If
    End Sub
	
	Private Sub DataGrid1_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.ColumnHeaderMouseClick
		' Clicking a column header clears the stored grid row index.
		PosDgv1 = 0
	End Sub
	
	Private Sub DataGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNothing.IsNt(Me.DataGrid1.Rows.Count) Then Exit Sub

        ' Saves the scroll position and current row index in shared fields, and clears the contact
        ' filter.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_Contatto = 0

    End Sub
	
	Private Sub DataGrid1_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        Dim Colvisibile As Short
        On Error Resume Next
        If IsNothing.IsNt(Me.DataGrid1.Rows.Count) Then Exit Sub
        If DataGrid1.CurrentRow Is Nothing Then Exit Sub

        ' Header clicks have a row index of -1 and are ignored.
        If e.RowIndex >= 0 Then
            Dim c As DataGridViewImageCell
            ' The first cell is used as an image cell; if it is not one, the assignment raises and
            ' execution continues under Resume Next.
            c = DataGrid1.Rows(e.RowIndex).Cells(0)
            c.ImageLayout = DataGridViewImageCellLayout.Zoom
            c.Selected = False
            Dim nomefield As String
            nomefield = CStr(DataGrid1.Columns(e.ColumnIndex).Name)


            Select Case nomefield
                Case "Spunta"
                    PosStart1 = 0
                    PosDgv1 = 0


                    ' The value ControllaCheckCell returns for the clicked column becomes the new
                    ' spunta value written to the table.
                    Colvisibile = ControllaCheckCell(DataGrid1, (e.ColumnIndex))
                    PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                    PosDgv1 = DataGrid1.CurrentRow.Index


                    ' No updates only the clicked transaction; Yes applies the same value to every
                    ' row of that row's contact.
                    If MsgBox(S_InfoCtrl_FlagtAll, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        sql = "update " & NomeTabella & " set spunta = " & Colvisibile
                        sql = sql & vbCrLf & " where idtransazione = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdTransazione").Value
                    Else
                        sql = "update " & NomeTabella & " set spunta = " & Colvisibile
                        sql = sql & vbCrLf & " where idcontatto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
                    End If
                    EseguiSqlComm(sql)
                    Ridimensiona()
                    CalcolaTotali()
            End Select
        End If

    End Sub
End Class
