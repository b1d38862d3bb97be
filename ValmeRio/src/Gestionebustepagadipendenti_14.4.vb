' Event handlers for the payslip entry form, covering confirm, delete of a detail row, cancel, and
' the Return-key path through the date, employee, description and amount fields. The confirm
' handler first checks each of the eight tax slots and the two seat ids, validates the dates, and
' refreshes the detail row's percentage. It then calls Registra and, unless Errore_Dati is set,
' stamps the highest project id found among the slip's detail accounts onto the ledger transaction
' and the slip header. Choosing an employee in DataCombo1 preloads the first tax accounts and the
' employee's accounts that the date field later requires. The handlers share form-level state such
' as C_Contatto, C_Conto, Id_Busta, C_ProgettoRendiconto and the ArrContoIrpef slots.
Partial Class Gestionebustepagadipendenti_14
	Inherits System.Windows.Forms.Form
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' A slot with an amount but no account sends focus to its account combo and stops the
        ' save. A slot with no amount gets account 0, so it counts as empty. Slots 1 to 7 repeat
        ' this pair.
        If Not IsNt(ImpIrpef0.Text) And IsNt(ArrContoIrpef0) Then DCIrpef0.Focus() : Exit Sub
        If IsNt(ImpIrpef0.Text) And Not IsNt(ArrContoIrpef0) Then ArrContoIrpef0 = 0

        If Not IsNt(ImpIrpef1.Text) And IsNt(ArrContoIrpef1) Then DCIrpef1.Focus() : Exit Sub
        If IsNt(ImpIrpef1.Text) And Not IsNt(ArrContoIrpef1) Then ArrContoIrpef1 = 0

        If Not IsNt(ImpIrpef2.Text) And IsNt(ArrContoIrpef2) Then DCIrpef2.Focus() : Exit Sub
        If IsNt(ImpIrpef2.Text) And Not IsNt(ArrContoIrpef2) Then ArrContoIrpef2 = 0

        If Not IsNt(ImpIrpef3.Text) And IsNt(ArrContoIrpef3) Then DCIrpef3.Focus() : Exit Sub
        If IsNt(ImpIrpef3.Text) And Not IsNt(ArrContoIrpef3) Then ArrContoIrpef3 = 0

        If Not IsNt(ImpIrpef4.Text) And IsNt(ArrContoIrpef4) Then DCIrpef4.Focus() : Exit Sub
        If IsNt(ImpIrpef4.Text) And Not IsNt(ArrContoIrpef4) Then ArrContoIrpef4 = 0

        If Not IsNt(ImpIrpef5.Text) And IsNt(ArrContoIrpef5) Then DCIrpef5.Focus() : Exit Sub
        If IsNt(ImpIrpef5.Text) And Not IsNt(ArrContoIrpef5) Then ArrContoIrpef5 = 0

        If Not IsNt(ImpIrpef6.Text) And IsNt(ArrContoIrpef6) Then DCIrpef6.Focus() : Exit Sub
        If IsNt(ImpIrpef6.Text) And Not IsNt(ArrContoIrpef6) Then ArrContoIrpef6 = 0

        If Not IsNt(ImpIrpef7.Text) And IsNt(ArrContoIrpef7) Then DCIrpef7.Focus() : Exit Sub
        If IsNt(ImpIrpef7.Text) And Not IsNt(ArrContoIrpef7) Then ArrContoIrpef7 = 0

        ' Totals are recomputed only after all eight slots pass the check.
        Totale_busta()

        ' When only the competence seat is known, it is copied into the administrative seat and
        ' shown, and the handler stops so the user can confirm. A second click then finds both
        ' seats set and goes on to save.
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
            C_SedeAmm = C_SedeCompetenza
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        End If

        ' A missing competence seat always stops the save. A missing administrative seat stops it
        ' too, with focus on its own combo only when UsaSedeAmm is true.
        If IsNt(C_SedeCompetenza) Then ComboSede.Focus() : Exit Sub
        If IsNt(C_SedeAmm) Then
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        End If

        Me.Cursor = Cursors.AppStarting

        Errore_Dati = False

        ' A failed ControllaDate restores the cursor and aborts. A failed DataValiditaProgetto
        ' only warns, and saving continues.
        If ControllaDate(CDate(Databusta.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then Me.Cursor = Cursors.Default : MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Databusta.Focus() : Exit Sub
        If DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) = False Then MsgBox(S_NonElDate, MsgBoxStyle.Critical)

        ' The detail row's share is its eurodepositi as a percentage of the gross pay. For
        ' example, eurodepositi 500 with Emolumentolordo "2000" stores 25.
        If Not IsNt(Emolumentolordo.Text) And Not IsNt(Id_busta_dettaglio) Then
            sql = "Select * from " & Tabella_Buste & " where id =" & Id_busta_dettaglio
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            While Not rrcd0.EOF
                rrcd0.Fields("percentualeprogetto").Value = rrcd0.Fields("eurodepositi").Value * 100 / CDbl(Emolumentolordo.Text)
                rrcd0.Update()
                rrcd0.MoveNext()
            End While
            rrcd0.Close()
        End If

        Registra()
        Me.Cursor = Cursors.Default

        ' Errore_Dati is cleared just before Registra. When Registra sets it, the form stays open
        ' and the project and seat updates are skipped.
        If Errore_Dati = True Then Exit Sub

        ' Takes the highest conti.idprogetto among the slip's detail rows. For example, accounts
        ' on projects 10000001 and 10000005 give 10000005. A null result, or exactly 10000001,
        ' leaves C_ProgettoRendiconto unchanged.
        sql = "SELECT "
        sql = sql & vbCrLf & " max(conti.idprogetto) as Progettorendiconto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " bustedettaglio AS T inner join conti on t.idconto = conti.idconto"
        sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta
        rrcd10.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If rrcd10.EOF = False Then
            rrcd10.MoveLast()
            If IsNt(rrcd10.Fields("Progettorendiconto").Value) = False Then
                If Not rrcd10.Fields("Progettorendiconto").Value = 10000001 Then
                    C_ProgettoRendiconto = rrcd10.Fields("Progettorendiconto").Value
                End If
            End If
        End If
        rrcd10.Close()

        ' The project goes to every ledger row of transaction N_transizione at seat Sede_Passaggio
        ' and to the slip header, whether or not the query changed it.
        TblOutput = "update PartitaDoppia  set idprogettorendiconto =" & C_ProgettoRendiconto
        TblOutput = TblOutput & " WHERE NumeroTransazione = "
        TblOutput = TblOutput & N_transizione
        TblOutput = TblOutput & " and idsede = "
        TblOutput = TblOutput & Sede_Passaggio
        EseguiSqlComm(TblOutput)


        TblOutput = "update bustetesta  set idprogetto =" & C_ProgettoRendiconto
        TblOutput = TblOutput & " where idbusta=" & Id_Busta
        EseguiSqlComm(TblOutput)

        ' Only a project above 10000001 moves the competence seat. The seat comes from
        ' Sede_progetto and is written to the same ledger rows and the slip header.
        If C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            TblOutput = "update PartitaDoppia  set idsedecompetenza =" & C_SedeCompetenza
            TblOutput = TblOutput & " WHERE NumeroTransazione = "
            TblOutput = TblOutput & N_transizione
            TblOutput = TblOutput & " and idsede = "
            TblOutput = TblOutput & Sede_Passaggio
            EseguiSqlComm(TblOutput)


            TblOutput = "update bustetesta  set idsede =" & C_SedeCompetenza
            TblOutput = TblOutput & " where idbusta=" & Id_Busta
            EseguiSqlComm(TblOutput)


            Id_Progetto = 0
        End If

        ' Open recordsets are closed and Ref_Nr is cleared before the form closes.
        Call Close_rrcd()

        Ref_Nr.Text = ""
        Me.Close()

	End Sub
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' Deleting needs the AB_Cancella permission and a Yes answer.
        If Not AB_Cancella = True Then MsgBox(S_NonAutorizzato) : Exit Sub

        If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        ' Errors are swallowed from here. If the delete itself fails, Err is set and the handler
        ' exits without refreshing the detail view.
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' The row to delete is chosen by the id cell of the grid's current row.
        cn.Execute("delete from bustedettaglio where id=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value)
        If Err.Number <> 0 Then Exit Sub
        On Error Resume Next
        ' Runs only when the delete raised no error. The scroll and row positions saved above stay
        ' in shared fields.
        Ridimensiona_dettaglio()
        Azzera_dettaglio()
        St_TotaleEmolumento()
        DCBItem.Enabled = True
        DCBItem.Focus()
	End Sub
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Call Close_rrcd()
        Me.Close()
	End Sub
	Private Sub Databusta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Databusta.Enter
        With Databusta
            .Select(0, Len(.Text))
        End With
	End Sub
	Private Sub Databusta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Databusta.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = System.Windows.Forms.Keys.Return Then
			eventArgs.Handled = True
			' C_Conto is set when an employee is chosen, so a slip date cannot be accepted before
			' that.
			If IsNt(C_Conto) Then
                Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
				DataCombo1.Focus()
				Exit Sub
			End If

			Dim data_corretta As Boolean
            Dim testoData As String = Databusta.Text
            ' Formatta_data returns the reformatted text and a validity flag through its ByRef
            ' arguments. An invalid date is reselected for retyping.
            Formatta_data(testoData, data_corretta)

			If data_corretta = False Then
                With Databusta
                    .Select(0, Len(.Text))
                End With
                Databusta.Focus()
                Exit Sub
            End If

            Databusta.Text = testoData
            ' A date rejected by DataDefinitivaLeggi blocks the entry.
            If DataDefinitivaLeggi(CDate(Databusta.Text)) = False Then MsgBox(S_WrongDate) : Databusta.Focus() : Exit Sub
            Frame1.Visible = True
            Frame2.Visible = True
            Frame3.Visible = True
			Prepara_inserimento()
			DataReport.Enabled = True
			DataReport.Focus()
			Combo1.Enabled = True
			Databusta.Enabled = True
			' Focus passes through Databusta and ends on DataReport, the next field to fill.
			Databusta.Focus()
			DataReport.Focus()

		End If
	End Sub
    Private Sub Databusta_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Databusta.Leave
        DataReport.Enabled = True
    End Sub
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DataCombo1.SelectedValue()

        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        If IsNt(C_Contatto) Then Exit Sub
        ' Slot 0 always takes FF_Irpef. Slots 1 and 2 take FF_IrpefReg and FF_IrpefCom only when
        ' these differ from slot 0's account, and otherwise keep their previous values.
        ArrContoIrpef0 = FF_Irpef(C_Contatto)
        If FF_Irpef(C_Contatto) <> FF_IrpefReg(C_Contatto) Then ArrContoIrpef1 = FF_IrpefReg(C_Contatto)
        If FF_Irpef(C_Contatto) <> FF_IrpefCom(C_Contatto) Then ArrContoIrpef2 = FF_IrpefCom(C_Contatto)
        DCIrpef0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef0)
        DCIrpef1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef1)
        DCIrpef2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef2)

        ' C_Conto and c_conto1 are looked up from the chosen contact through Variabile_passaggio.
        Variabile_passaggio = C_Contatto
        C_Conto = IdContoRiLeggi(Variabile_passaggio)
        c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)

        On Error Resume Next

        Frame1.Enabled = True
        Frame2.Enabled = True
        Frame3.Enabled = True

        Combo1.Visible = True
        Combo1.Enabled = True

        Databusta.Enabled = True
            Databusta.Focus()


    End Sub
    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp

        ' Down without Shift redisplays the name of the contact already chosen.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Down And eventArgs.Shift = 0 Then

            On Error Resume Next

            If IsNt(C_Contatto) Then Exit Sub

            If Not IsNt(C_Contatto) Then DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto) : Databusta.Focus()
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Up And eventArgs.Shift = 0 Then
            On Error Resume Next
            ' Up without Shift takes the typed text as a contact id and shows that contact's name.
            C_Contatto = DataCombo1.Text
            If Not IsNt(C_Contatto) Then DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto) : Databusta.Focus()
        End If

        ' F3 clears the supplier and contact ids, opens the anagrafica form and hides this form.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then

            Me.Cursor = Cursors.AppStarting
            Id_Fornitore = 0
            C_Contatto = 0
            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = Cursors.Default

        End If
    End Sub
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        If IsNt(C_Contatto) = True Then
            DataCombo1.Refresh()
        End If
    End Sub
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            e.Handled = True
            On Error Resume Next
            If Not IsNt(C_Contatto) Then
                DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                Databusta.Focus()
            End If
        End If
    End Sub
    Private Sub DescrBusta_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescrBusta.Enter
        With DescrBusta
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DescrBusta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DescrBusta.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            e.Handled = True

            ' An empty description is ignored, so focus stays here.
            If IsNt(DescrBusta.Text) Then Exit Sub

            Cd_descrizione = DescrBusta.Text

            Ref_Nr.Focus()
        End If
    End Sub
    Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Return Then
            eventArgs.Handled = True
            TotaleImponibile.Enabled = True
            TotaleImponibile.Focus()
        End If
    End Sub
    Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        With NrPr
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Trims Cd_descrizione to its first 60 characters. For example, a 75-character description
    ''' keeps characters 1 to 60.
    ''' </summary>
    Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error Resume Next

        If Len(Cd_descrizione) <> 0 Then
            Cd_descrizione = Mid(Cd_descrizione, 1, 60)
        End If
    End Sub
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        ' Saves the scroll and row positions, then shows the double-clicked row in the detail
        ' fields.
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        Visualizza_dettaglio()
        DCBItem.Enabled = True
        DCBItem.Focus()
    End Sub
    Private Sub DataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReport.Enter
        ' An empty reference date defaults to the slip date.
        If IsNt(DataReport.Text) = True Then DataReport.Text = Databusta.Text
        With DataReport
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim data_corretta As Boolean
        ' Key 9 (Tab) keeps focus here. Key 13 (Return) validates the date.
        If KeyAscii = 9 Then
            DataReport.Focus()
        ElseIf KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim testoData As String = DataReport.Text
            Formatta_data(testoData, data_corretta)
            If data_corretta = False Then
                With DataReport
                    .Select(0, Len(.Text))
                End With
                DataReport.Focus()
                Exit Sub
            End If
            DataReport.Text = testoData

            ' This check passes seat 0, while the confirm button passes Id_SedeGlobale. On failure
            ' focus goes back to the slip date.
            If ControllaDate(CDate(Databusta.Text), CDate(DataReport.Text), C_ProgettoRendiconto, 0) = False Then MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Databusta.Focus() : Exit Sub
            If DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) = False Then MsgBox(S_NonElDate, MsgBoxStyle.Critical)


            Frame1.Visible = True
            Frame2.Visible = True
            Frame3.Visible = True


            DcProgetto.Focus()

        End If
        Exit Sub
    End Sub
    Private Sub ImponibileInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImponibileInail.Enter
        ' An empty INAIL taxable amount defaults to the gross pay with two decimals, but only when
        ' the gross pay is numeric.
        If IsNt(ImponibileInail.Text) = True AndAlso IsNumeric(Emolumentolordo.Text) Then ImponibileInail.Text = FormatNumber(Emolumentolordo.Text, 2)
        With ImponibileInail
            .Select(0, Len(.Text))
        End With
    End Sub
End Class
