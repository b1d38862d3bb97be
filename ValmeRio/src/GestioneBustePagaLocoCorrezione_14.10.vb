' Code-behind for a pay-slip correction form: it fills two account combos from the conti table,
' shows a pay slip's charge amounts, and moves the cursor between fields from the keyboard.
' CaricaDcBitem builds its query in the shared sql field from the Option buttons and Cd_Progetto,
' then reselects the current accounts Cd_conto and C_contoCp. VisualizzaOneri reads the bustetesta
' row for Id_Busta over the shared connection cn, adds each tax or contribution to its charge box,
' and shows every amount as a positive number. Enter (and often Tab) confirms a field, tidies its
' text, and moves focus on; the Oneri0 handler then calls totale_busta.
Partial Friend Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

#Region "Variabili"
#End Region

    Private Sub CaricaDcBitem()
        '*******CaricaDCBItem*********
        If IsNt(Cd_Progetto) = True Then Exit Sub

        ' Option12 and the fallback branch build the same query: accounts of project 10000001 OR
        ' accounts of Cd_Progetto, sorted by name. Option10 and Option11 keep one project only,
        ' Cd_Progetto or else 10000001. Option10 puts ContoReport first in both label and sort.
        ' Every branch drops accounts listed in tipoanagrafica and accounts whose ContoReport ends
        ' in ".0".
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            ' Cd_Progetto is pasted into the SQL text as is, so it must already hold a valid
            ' literal for the idprogetto column.
            If IsNt(Cd_Progetto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & Cd_Progetto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' Only one project is kept here, so the same account is never listed twice under two
            ' projects.
            If Option10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNt(Cd_Progetto) = True Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & vbCrLf & Cd_Progetto
                End If
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                If Option11.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNt(Cd_Progetto) = True Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & vbCrLf & Cd_Progetto
                    End If
                    sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                Else
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    If IsNt(Cd_Progetto) = False Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " ("
                        sql = sql & vbCrLf & " (idprogetto =  " & Cd_Progetto & ") "
                        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                        sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                        sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                        sql = sql & vbCrLf & " )"
                    End If
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                End If
            End If
        End If
        ' The list shows NomeConto and keeps idconto as the value behind each row.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        ' From here on a runtime error skips its statement and the procedure carries on, so a
        ' failed lookup leaves the combo text as it was.
        On Error Resume Next
        ' The text is rebuilt name first, the same format the Option12, Option11 and fallback
        ' lists use.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)


        '*******CaricaDCContoCp*********
        sql = "select " _
            & vbCrLf & " conti.idconto, " _
            & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto" _
            & vbCrLf & " from  conti " _
            & vbCrLf & " where  " _
            & vbCrLf & " (" & StringaFinCashLoco() & _
              vbCrLf & " and not (contoreport Like '%.0'))" _
            & vbCrLf & " order by conti.NomeConto+ ' ' +  conti.contoreport"
        ' The second combo takes its account filter from the condition string StringaFinCashLoco
        ' returns, wrapped in brackets with the same ".0" exclusion.
        CaricaCB(DcContoCp, sql, "NomeConto", "idconto")
        On Error Resume Next
        DcContoCp.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)

    End Sub
    ''' <summary>
    ''' Selecting the whole text on entry makes typing replace the old reference instead of adding
    ''' to it.
    ''' </summary>
    Private Sub Ref_nr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_nr.Enter
        With Ref_nr
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab is consumed so the box doesn't beep or tab on its own. The text is cut to its
    ''' first 50 characters, e.g. 62 typed characters keep 50, before focus goes to NrPr.
    ''' </summary>
    Private Sub Ref_nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Len(Ref_nr.Text) > 50 Then
                Ref_nr.Text = Mid(Ref_nr.Text, 1, 50)
            End If
            NrPr.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Only Enter moves on, to DataCombo4; other keys, Tab included, are left to the box.
    ''' </summary>
    Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            DataCombo4.Focus()
        End If
    End Sub
    Private Sub NrPr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        With NrPr
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Leaving by mouse applies the same 50-character limit as the Enter/Tab path.
    ''' </summary>
    Private Sub Ref_nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_nr.Leave
        On Error Resume Next
        If Len(Ref_nr.Text) > 50 Then
            Ref_nr.Text = Mid(Ref_nr.Text, 1, 50)
        End If
    End Sub
    ''' <summary>
    ''' An empty payment date starts as the pay-slip date, then the text is selected so it can be
    ''' typed over.
    ''' </summary>
    Private Sub DataPagamento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPagamento.Enter
        If IsNt(DataPagamento.Text) = True Then
            DataPagamento.Text = databusta.Text
        End If
        With DataPagamento
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab validates the date; focus stays in the box until the date is both well formed
    ''' and accepted by DataDefinitivaLeggi, and only then moves to Command1.
    ''' </summary>
    Private Sub DataPagamento_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPagamento.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataOk As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim DataFormattata As String = DataPagamento.Text
            ' Formatta_data works on a copy, so the box keeps the user's text unless DataOk comes
            ' back True.
            Formatta_data(DataFormattata, DataOk)
            If DataOk = False Then
                With DataPagamento
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
                DataPagamento.Focus()
                Exit Sub
            Else
                DataPagamento.Text = DataFormattata
                ' Even a well-formed date is refused, with S_WrongDate, when DataDefinitivaLeggi
                ' returns False for it.
                If DataDefinitivaLeggi(CDate(DataPagamento.Text)) = False Then
                    MsgBox(S_WrongDate)
                    DataPagamento.Focus()
                    Exit Sub
                End If
                Command1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does nothing without Id_Busta. Each Oneri box shows its stored charge plus one withholding:
    ''' IrpefLorda into 0, InailDipendente into 1, InpsDipendente into 2, AddRegionale into 3 and
    ''' AddComunale into 4. The OneriOng boxes show their fields alone. Example: Oneri1 = -12.50 and
    ''' InailDipendente = -2.50 give -15.00, shown as "15,00" after the sign pass.
    ''' </summary>
    Private Sub VisualizzaOneri()

        If IsNt(Id_Busta) = True Then Exit Sub

        Dim pm As New ADODB.Recordset
        ' This open and the next read run before On Error Resume Next, so a missing row or field
        ' raises an error here.
        pm.Open("Select * from bustetesta where idbusta=" & Id_Busta, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        'IrpefLorda
        IrpefLorda.Text = pm.Fields("IrpefLorda").Value

        'Oneri0
        On Error Resume Next
        ' The IrpefLorda box ends at "0,00"; its amount is shown inside Oneri0 instead.
        IrpefLorda.Text = "0,00"
        Oneri0.Text = FormatNumber(pm.Fields("Oneri0").Value + pm.Fields("IrpefLorda").Value, 2)

        'Oneri1
        Oneri1.Text = FormatNumber(pm.Fields("Oneri1").Value + pm.Fields("InailDipendente").Value, 2)

        'Oneri2
        Oneri2.Text = FormatNumber(pm.Fields("Oneri2").Value + pm.Fields("InpsDipendente").Value, 2)

        'Oneri3
        Oneri3.Text = FormatNumber(pm.Fields("Oneri3").Value + pm.Fields("AddRegionale").Value, 2)

        'Oneri4
        Oneri4.Text = FormatNumber(pm.Fields("Oneri4").Value + pm.Fields("AddComunale").Value, 2)


        'OneriOng0
        OneriOng0.Text = FormatNumber(pm.Fields("OneriOng0").Value, 2)

        'OneriOng1
        OneriOng1.Text = FormatNumber(pm.Fields("OneriOng1").Value, 2)

        'OneriOng2
        OneriOng2.Text = FormatNumber(pm.Fields("OneriOng2").Value, 2)

        'OneriOng3
        OneriOng3.Text = FormatNumber(pm.Fields("OneriOng3").Value, 2)

        'OneriOng4
        OneriOng4.Text = FormatNumber(pm.Fields("OneriOng4").Value, 2)

        ' Every value has been copied to a text box at this point, so the sign pass below works on
        ' text only.
        pm.Close()

        ' The text is compared with 0 by converting it to a number; a box holding non-numeric text
        ' raises an error, which is skipped, and that box is left unchanged.
        On Error Resume Next
        ' Adding 0 turns the text into a number before the sign flip, e.g. "-120,50" becomes 120.5
        ' and is shown as "120,50".
        If IrpefLorda.Text < 0 Then
            IrpefLorda.Text = FormatNumber((IrpefLorda.Text + 0) * -1, 2)
        End If

        ' eurodepositi and Acconti are not loaded here; they are flipped from whatever they
        ' already hold.
        If eurodepositi.Text < 0 Then
            eurodepositi.Text = FormatNumber((eurodepositi.Text + 0) * -1, 2)
        End If

        If Oneri0.Text < 0 Then
            Oneri0.Text = FormatNumber((Oneri0.Text + 0) * -1, 2)
        End If

        If Oneri1.Text < 0 Then
            Oneri1.Text = FormatNumber((Oneri1.Text + 0) * -1, 2)
        End If

        If Oneri2.Text < 0 Then
            Oneri2.Text = FormatNumber((Oneri2.Text + 0) * -1, 2)
        End If

        If Oneri3.Text < 0 Then
            Oneri3.Text = FormatNumber((Oneri3.Text + 0) * -1, 2)
        End If

        If Oneri4.Text < 0 Then
            Oneri4.Text = FormatNumber((Oneri4.Text + 0) * -1, 2)
        End If


        If OneriOng0.Text < 0 Then
            OneriOng0.Text = FormatNumber((OneriOng0.Text + 0) * -1, 2)
        End If

        If OneriOng1.Text < 0 Then
            OneriOng1.Text = FormatNumber((OneriOng1.Text + 0) * -1, 2)
        End If

        If OneriOng2.Text < 0 Then
            OneriOng2.Text = FormatNumber((OneriOng2.Text + 0) * -1, 2)
        End If

        If OneriOng3.Text < 0 Then
            OneriOng3.Text = FormatNumber((OneriOng3.Text + 0) * -1, 2)
        End If

        If OneriOng4.Text < 0 Then
            OneriOng4.Text = FormatNumber((OneriOng4.Text + 0) * -1, 2)
        End If

        If Acconti.Text < 0 Then
            Acconti.Text = FormatNumber((Acconti.Text + 0) * -1, 2)
        End If

    End Sub
    ''' <summary>
    ''' Any non-empty choice hides the combo and translates the form straight away.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            TraduciFormGestioneBustePagaLocoCorrezione()
        End If
    End Sub
    ''' <summary>
    ''' The list is rebuilt on each entry, so it holds exactly EN, ES and IT, and starts on the
    ''' language F_Lingua returns.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With

        ComboLingua.Text = F_Lingua()
        With ComboLingua
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab confirms the typed code the same way a list selection does.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim keyascii As Short = Asc(eventArgs.KeyChar)
        If keyascii = 13 Or keyascii = 9 Then
            eventArgs.Handled = True
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormGestioneBustePagaLocoCorrezione()
            End If
        End If
    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If
        ' F12 sets the row height to 19 for the rows shown and for rows created after the change.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads only IrpefLorda, as stored, with no number formatting and no sign change, unlike
    ''' VisualizzaOneri.
    ''' </summary>
    Private Sub VisualizzaIrpef()
        If IsNt(Id_Busta) = True Then Exit Sub

        Dim irpef As New ADODB.Recordset
        irpef.Open("Select * from bustetesta where idbusta=" & Id_Busta, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        IrpefLorda.Text = irpef.Fields("IrpefLorda").Value
        irpef.Close()
    End Sub
    Private Sub Oneri0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri0.Enter
        With Oneri0
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Oneri1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri1.Enter
        With Oneri1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Oneri2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri2.Enter
        With Oneri2
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Oneri3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri3.Enter
        With Oneri3
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub Oneri4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Oneri4.Enter
        With Oneri4
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' On Enter, a numeric Oneri0 goes through ControllaVirgola using the shared ImportoConVirgola,
    ''' then gets two decimals; any other text becomes "0,00". EmolumentoNetto is tidied the same
    ''' way before totale_busta recomputes the slip and focus moves to OneriOng0.
    ''' </summary>
    Private Sub Oneri0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Oneri0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            If IsNumeric(Oneri0.Text) = True Then
                ImportoConVirgola = Oneri0.Text
                ControllaVirgola(ImportoConVirgola)
                Oneri0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Oneri0.Text = "0,00"
            End If

            If IsNumeric(EmolumentoNetto.Text) = True Then
                EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            End If
            ' This second test catches text that was not numeric before formatting, so
            ' EmolumentoNetto always reaches totale_busta as a number.
            If IsNumeric(EmolumentoNetto.Text) = False Then
                EmolumentoNetto.Text = "0,00"
            End If
            Call totale_busta()
            OneriOng0.Focus()
        End If

    End Sub
End Class
