' Holds the button and field handlers that post closing entries for the rows flagged in the
' working table, export the grid to Excel, and keep the date and account fields in step. Both
' posting buttons follow the same path. They validate each flagged row's project against the
' registration date, ask for confirmation, then check the form fields. Next they walk the
' nonzero-spunta rows, moving the progress bar as they go, and finish by updating the series with
' Inizio and Fine, resetting the form and reloading the list. The handlers share the recordsets
' rrcd0, rrcd3 and rrcd4 on connection cn. Each one must be closed before another handler opens it
' again.
Imports ADODB
Imports Microsoft.Office.Interop
Partial Friend Class ChiusuraPatrimoniali
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Posts one entry per flagged row through ChiudiAONG(1, 1, 1001), after loading that row's net
	''' amounts into importo, Euro and DValuta.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click

        With rrcd3
            ' First pass, made before any posting. At the first flagged row whose project fails
            ' ControllaDate for DataReg, it shows that project's short title and jumps to uscita.
            ' The recordset is closed before the jump because ADO refuses to open a recordset that
            ' is already open.
            .Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            While Not .EOF
                C_ProgettoTemp = .Fields("idprogettorendiconto").Value
                ' -1 is the checked value of Spunta. VB And does not short-circuit, so
                ' ControllaDate runs for every row, flagged or not.
                If .Fields("Spunta").Value = -1 And (ControllaDate((DataReg.Text), (DataReg.Text), C_ProgettoTemp, 0) = False) Then
                    MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                    DataReg.Focus()

                    .Close()
                    GoTo uscita
                End If
                .MoveNext()
            End While
            .Close()
        End With

        ' Confirmation is asked only after every flagged row has passed the date check.
        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

        ' An empty description only moves focus, with no message. A bad Data or DataReg shows
        ' S_WrongDate and sets Errore.
        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
        ElseIf IsNt(Data.Text) Or IsDate(Data.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
        ElseIf IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
        Else
            On Error Resume Next
            On Error Resume Next
            ' From here to the end of the handler, errors are skipped rather than raised.
            Ridimensiona()

            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            ' PosDgv1 is zeroed first, so it stays 0 when CurrentRow is Nothing and the next line
            ' is skipped.
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            Id_Progetto = 10000001
            ' The registration date is also checked against the fixed id 10000001 before anything
            ' is posted.
            If ControllaDate((DataReg.Text), (DataReg.Text), Id_Progetto, 0) = False Then
                MsgBox(S_WrongDate)
                DataReg.Focus()
            Else

                ProgressBar1.Visible = True
                ' Every row with a nonzero spunta is posted. When none exist, the form is only
                ' reset.
                sql = "select * from " & NomeTabella & " where not spunta = 0"
                rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd0.EOF Then
                    Close_rrcd()
                    Me.Prepara_inserimento()
                Else
                    ' Inizio and Fine start at 0 for this run. After the loop they go to
                    ' P_AggiornaLocoSerie and appear in the closing message.
                    Inizio = 0
                    Fine = 0
                    ' Opened once, before the loop, and held open while each ChiudiAONG call runs.
                    Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                    rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    While Not rrcd0.EOF

                        ' Net amounts are withdrawals minus deposits, so the sign gives the
                        ' direction. For example, importoprelievi 150 and importodepositi 200 give
                        ' importo -50.
                        importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
                        Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
                        DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value

                        ChiudiAONG(1, 1, 1001)

                        ' The bar wraps instead of overflowing. With Maximum 100 and step 30 it
                        ' goes 30, 60, 90, and then 120 is not below 100, so it returns to 0.
                        If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                            PosizioneBarra += PassiBarra
                        Else
                            PosizioneBarra = 0
                        End If
                        ProgressBar1.Value = PosizioneBarra

                        rrcd0.MoveNext()


                    End While
                    Close_rrcd()

                    P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
                    Sede_Passaggio = 0
                    MsgBox(S_InfoRegTra() & Inizio & S_InfoAnd() & Fine)
                    ProgressBar1.Visible = False
                    Prepara_inserimento()

                    CaricaChiusure()
                End If
            End If
        End If

uscita:
    End Sub

	''' <summary>
	''' Same flow as Command5, but each row is posted through Estingui using the row's
	''' IdSedeCompetenza and the form's dates and description. The record count is shown in
	''' Nr_RecordT.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click

        With rrcd3
            .Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            While Not .EOF
                C_ProgettoTemp = .Fields("idprogettorendiconto").Value
                If .Fields("Spunta").Value = -1 And (ControllaDate((DataReg.Text), (DataReg.Text), C_ProgettoTemp, 0) = False) Then
                    MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                    DataReg.Focus()

                    .Close()
                    GoTo uscita
                End If
                .MoveNext()
            End While
            .Close()

        End With

        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
        ' Here Inizio and Fine are reset before the field checks, not after them.
        Inizio = 0
        Fine = 0

        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
        ElseIf IsNt(Data.Text) Or IsDate(Data.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
        ElseIf IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
        Else
            On Error Resume Next
            Ridimensiona()

            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            Id_Progetto = 10000001
            If ControllaDate((DataReg.Text), (DataReg.Text), Id_Progetto, 0) = False Then
                MsgBox(S_WrongDate)
                DataReg.Focus()
            Else

                ProgressBar1.Visible = True
                sql = "select * from " & NomeTabella & " where not spunta = 0"
                rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd0.EOF Then
                    Close_rrcd()
                    Me.Prepara_inserimento()
                Else
                    While Not rrcd0.EOF

                        importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
                        Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
                        DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
                        ' Reset for each row, so Nr_RecordT shows the value left after the latest
                        ' Estingui call.
                        Nr_Rec = 0
                        Dim CReg As Double
                        CReg = rrcd0.Fields("IdSedeCompetenza").Value

                        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                        ' Unlike Command5, partitadoppia is opened anew for each row.
                        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        ' Rows whose Euro difference counts as empty under IsNt are skipped, but
                        ' the progress bar still advances for them.
                        If IsNt(Euro) = False Then
                            Estingui(CReg, CReg, importo, Euro, DValuta, (Data.Text), (DataReg.Text), (Descrizione.Text), Name, Nr_Rec, (Check2.CheckState), Inizio, Fine)
                        End If
                        Nr_RecordT.Text = Nr_Rec
                        If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                            PosizioneBarra += PassiBarra
                        Else
                            PosizioneBarra = 0
                        End If
                        ProgressBar1.Value = PosizioneBarra

                        rrcd0.MoveNext()

                    End While

                    Close_rrcd()

                    P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
                    Sede_Passaggio = 0
                    MsgBox(S_InfoRegTra() & Inizio & S_InfoAnd() & Fine)
                    ProgressBar1.Visible = False

                    Me.Prepara_inserimento()

                    CaricaChiusure()
                End If
            End If
        End If

uscita:
	End Sub

    '**********************************************************
    'routine per esportare in excel il contenuto delle griglie
    '**********************************************************
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        Dim NomeForm As String

        If DataGrid1 Is Nothing Then Exit Sub

        ' Opens ExpForm.xlsx in the temp folder and shows Excel so the pasted grid is visible.
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        ' GetClipboardContent copies only the selected cells, so the whole grid is selected first.
        ' This replaces the user's clipboard.
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        xlSheet.Range("A1").Activate()

        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select
        ' Removes the first pasted column and shifts the rest left.
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        NomeForm = Me.Name

        ' The workbook is saved under this form's name.
        SalvaXls(NomeForm)
    End Sub

	Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

		' Selecting all the text on entry lets typing replace the old date.
		Me.Cursor = System.Windows.Forms.Cursors.Default

		With Data
			.Select(0, Len(.Text))
		End With

	End Sub
	Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
		' Only Enter is handled. An empty field is ignored.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then


			If IsNt(Data.Text) = False Then

				Val_Data = Data.Text

				' Formatta_data rewrites Val_Data and reports through valida. An invalid date
				' stays selected for retyping.
				Formatta_data(Val_Data, valida)
				If valida = False Then
					With Data
						.Select(0, Len(.Text))
					End With
					Data.Focus()
				Else
					' A valid date is copied into DataReg as well, so both dates start equal, and
					' focus moves on to DcProgettoL.
					Data.Text = Val_Data
					DataReg.Text = Val_Data
					DcProgettoL.Focus()

				End If

			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' Nothing arrives when no item is chosen. Leaving here keeps C_Conto unchanged.
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        C_Conto = DataCombo2.SelectedValue


        ' The text is synced to the chosen item's display text before the closures are reloaded
        ' for the new account.
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        CaricaChiusure()
        DataReg.Focus()

    End Sub
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter

		With DataCombo2
			.Select(0, Len(.Text))
		End With

	End Sub
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		' On Enter, the closures are reloaded only when an account is set and Data is not empty.
		' The user is then sent to DataReg if it is empty or not a date.
		If Asc(e.KeyChar) = 13 Then
            If IsNt(C_Conto) = False Then

                If IsNt(Data.Text) Then
                    Exit Sub
                End If
                CaricaChiusure()

                If IsNt(DataReg.Text) Then
                    DataReg.Focus()
                ElseIf IsDate(DataReg.Text) = False Then
                    MsgBox(S_WrongDate)
                    DataReg.Focus()
                End If
            End If

        End If

    End Sub

End Class
