' Drives two sections of a data-entry form: a pay-envelope section, whose controls start with BPL,
' that lists bank accounts and recomputes gross and net pay from the deposit and charge boxes, and
' a transfer section, whose controls start with TR. In the transfer section, a project is
' confirmed by selection or by Enter/Tab, the date is checked against it, and then its site,
' currencies and account lists are loaded before focus moves on. The handlers share class-level
' state (PD_ProgR, PD_SedeCom, PD_Val, PD_ContoBanca and the sql buffer), so a valid date must
' exist before a project is accepted, and a project must be set before these loads run. Enter and
' Tab are consumed and act as "confirm and go to the next field".
Option Strict Off
Option Explicit On
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    Private Sub BPLCaricaDcBanca()



        Dim DbLoared As Integer
        Dim Chiusura, PrimApertura As Integer

        ' Without a project the list is not reloaded, so the combo keeps whatever it held before.
        If IsNothing.IsNt(PD_ProgR) Then Exit Sub
        PrimApertura = 0
        DbLoared = 0
        Chiusura = 0

        ApriDbSede.Stringa = ".0"
        sql = "select conti.idconto, "

        sql = sql & vbCrLf & " conti.NomeConto"

        sql = sql & vbCrLf & " FROM  conti "


        sql = sql & vbCrLf & " where  "
        ' The opening parenthesis here is closed after the optional account clause, so the final
        ' AND filter applies to both the 'C.IV' group match and the extra account.
        sql = sql & vbCrLf & " (IdGruppi like 'C.IV%'"
        ' The extra account is added only when F_AnticipiEspatriati returns something; otherwise
        ' the query matches on the group prefix alone.
        If IsNothing.IsNt(F_AnticipiEspatriati()) = False Then
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " (Conti.idconto = " & F_AnticipiEspatriati() & ")"
        End If

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " and not (IdChiave Like '%.0')"



        ' Fills BPLDcBanca with NomeConto as the text shown and idconto as the value.
        Call CaricaCB(BPLDcBanca, sql, "NomeConto", "idconto")

ErroreDB:
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Gross is rebuilt from scratch on each call, because it is zeroed first and then recomputed
    ''' from Eurodepositi and the charge boxes.
    ''' </summary>
    Private Sub BPLTotale_busta()
        Dim Totale As Decimal
        BPLEmolumentoLordo.Text = "0,00"
        ' Non-numeric entries become "0,00" before any arithmetic, so the later CDbl calls on
        ' these boxes see a number.
        If IsNumeric(BPLEmolumentoNetto.Text) = False Then BPLEmolumentoNetto.Text = "0,00"
        If IsNumeric(BPLIrpefLorda.Text) = False Then BPLIrpefLorda.Text = "0,00"

        If IsNumeric(BPLEmolumentoNetto.Text) Then
            BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
        End If
        If IsNumeric(BPLLoan.Text) Then
            BPLLoan.Text = FormatNumber(BPLLoan.Text, 2)
        End If
        If IsNumeric(BPLAcconti.Text) Then
            BPLAcconti.Text = FormatNumber(BPLAcconti.Text, 2)
        End If
        If IsNumeric(BPLIrpefLorda.Text) Then
            BPLIrpefLorda.Text = FormatNumber(BPLIrpefLorda.Text, 2)
        End If
        If IsNothing.IsNt(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = "0,00"
        If IsNothing.IsNt(BPLAcconti.Text) Then BPLAcconti.Text = "0,00"
        If IsNothing.IsNt(BPLLoan.Text) Then BPLLoan.Text = "0,00"
        ' Totale starts from the deposit amount and is reduced by the charges. In custom mode only
        ' the Oneri boxes are subtracted, not the OneriOng ones.
        Totale = CDbl(BPLEurodepositi.Text) + 0
        ' Custom mode uses up to five Oneri/OneriOng pairs (0 to 4). An empty box is skipped
        ' rather than treated as an error.
        If BPLC_Personalizza = True Then
            If IsNumeric(BPLOneri0.Text) Then
                BPLOneri0.Text = FormatNumber(BPLOneri0.Text, 2)
            End If
            If IsNumeric(BPLOneriOng0.Text) Then
                BPLOneriOng0.Text = FormatNumber(BPLOneriOng0.Text, 2)
            End If
            If IsNothing.IsNt(BPLOneri0.Text) = False Then Totale = Totale - (CDbl(BPLOneri0.Text) + 0)


            If IsNumeric(BPLOneri1.Text) Then
                BPLOneri1.Text = FormatNumber(BPLOneri1.Text, 2)
            End If
            If IsNumeric(BPLOneriOng1.Text) Then
                BPLOneriOng1.Text = FormatNumber(BPLOneriOng1.Text, 2)
            End If
            If IsNothing.IsNt(BPLOneri1.Text) = False Then Totale = Totale - (CDbl(BPLOneri1.Text) + 0)
            If IsNumeric(BPLOneri2.Text) Then
                BPLOneri2.Text = FormatNumber(BPLOneri2.Text, 2)
            End If
            If IsNumeric(BPLOneriOng2.Text) Then
                BPLOneriOng2.Text = FormatNumber(BPLOneriOng2.Text, 2)
            End If
            If IsNothing.IsNt(BPLOneri2.Text) = False Then Totale = Totale - (CDbl(BPLOneri2.Text) + 0)
            If IsNumeric(BPLOneri3.Text) Then
                BPLOneri3.Text = FormatNumber(BPLOneri3.Text, 2)
            End If
            If IsNumeric(BPLOneriOng3.Text) Then
                BPLOneriOng3.Text = FormatNumber(BPLOneriOng3.Text, 2)
            End If
            If IsNothing.IsNt(BPLOneri3.Text) = False Then Totale = Totale - (CDbl(BPLOneri3.Text) + 0)
            If IsNumeric(BPLOneri4.Text) Then
                BPLOneri4.Text = FormatNumber(BPLOneri4.Text, 2)
            End If
            If IsNumeric(BPLOneriOng4.Text) Then
                BPLOneriOng4.Text = FormatNumber(BPLOneriOng4.Text, 2)
            End If
            If IsNothing.IsNt(BPLOneri4.Text) = False Then Totale = Totale - (CDbl(BPLOneri4.Text) + 0)
        Else
            ' In standard mode net pay is the deposit minus gross income tax, and gross is the
            ' deposit itself. For example, a deposit of 1000 and tax of 200 give a net of 800,00
            ' and a gross of 1000.
            Totale = Totale - (CDbl(BPLIrpefLorda.Text) + 0)
            BPLEmolumentoLordo.Text = CDbl(BPLEurodepositi.Text) + 0
        End If

        If BPLC_Personalizza = True Then
            Dim Netto, Lordo As Decimal
            Lordo = 0
            ' Lordo adds up every Oneri and OneriOng box, so gross is net plus all charges. For
            ' example, a deposit of 1000 with Oneri0 = 100 and OneriOng0 = 50 gives Totale 900,
            ' Lordo 150, gross 1050,00 and net 900,00.
            If IsNothing.IsNt(BPLOneri0.Text) = False Then Lordo = Lordo + (CDbl(BPLOneri0.Text) + 0)
            If IsNothing.IsNt(BPLOneriOng0.Text) = False Then Lordo = Lordo + (CDbl(BPLOneriOng0.Text) + 0)

            If IsNothing.IsNt(BPLOneri1.Text) = False Then Lordo = Lordo + (CDbl(BPLOneri1.Text) + 0)
            If IsNothing.IsNt(BPLOneriOng1.Text) = False Then Lordo = Lordo + (CDbl(BPLOneriOng1.Text) + 0)
            If IsNothing.IsNt(BPLOneri2.Text) = False Then Lordo = Lordo + (CDbl(BPLOneri2.Text) + 0)
            If IsNothing.IsNt(BPLOneriOng2.Text) = False Then Lordo = Lordo + (CDbl(BPLOneriOng2.Text) + 0)
            If IsNothing.IsNt(BPLOneri3.Text) = False Then Lordo = Lordo + (CDbl(BPLOneri3.Text) + 0)
            If IsNothing.IsNt(BPLOneriOng3.Text) = False Then Lordo = Lordo + (CDbl(BPLOneriOng3.Text) + 0)
            If IsNothing.IsNt(BPLOneri4.Text) = False Then Lordo = Lordo + (CDbl(BPLOneri4.Text) + 0)
            If IsNothing.IsNt(BPLOneriOng4.Text) = False Then Lordo = Lordo + (CDbl(BPLOneriOng4.Text) + 0)


            BPLEmolumentoLordo.Text = FormatNumber(Totale + Lordo, 2)
            Netto = Totale
            BPLEmolumentoNetto.Text = FormatNumber(Netto, 2)
        Else
            BPLEmolumentoNetto.Text = FormatNumber(Totale, 2)
        End If

    End Sub
    Private Sub TRAmountInCurr_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TRAmountInCurr.Enter
        With TRAmountInCurr
            ' Selecting all the text on entry means the first keystroke replaces the old amount.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub TRAmountInCurr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRAmountInCurr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) and Tab (9) confirm the amount. Setting Handled stops the control from
        ' processing the key itself.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNothing.IsNt(TRAmountInCurr.Text) = False Then
                ImportoConVirgola = TRAmountInCurr.Text
                ' ImportoConVirgola is passed through ControllaVirgola before formatting, so the
                ' formatted text comes from the value after that call.
                Call ControllaVirgola(ImportoConVirgola)
                TRAmountInCurr.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                TRAmountInCurr.Text = FormatNumber(0, 2)
            End If

            TRExcRate.Focus()
        End If

    End Sub
    Private Sub TRAmountInCurr_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TRAmountInCurr.Leave
        ' Leaving the box always leaves a two-decimal number; anything non-numeric is replaced by
        ' zero.
        If IsNumeric(TRAmountInCurr.Text) Then
            TRAmountInCurr.Text = FormatNumber(TRAmountInCurr.Text, 2)
        Else : TRAmountInCurr.Text = FormatNumber(0, 2)
        End If
    End Sub
    '**************************************
    'Combo Cerca
    Private Sub TRDcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles TRDcProgetto.SelectionChangeCommitted
        If TRDcProgetto.SelectedValue Is Nothing Then Exit Sub

        ' The chosen project id becomes the shared PD_ProgR that every later load in this section
        ' reads.
        PD_ProgR = CDbl(TRDcProgetto.SelectedValue)

        TRDcProgetto.Text = TRDcProgetto.GetItemText(TRDcProgetto.SelectedItem)
        If IsNothing.IsNt(PD_ProgR) Then Exit Sub
        ' The transaction date is passed as both the start and the end of the range, checked
        ' against the project and the global site. If the check fails, focus goes back to the date
        ' and nothing is loaded.
        If ControllaDate(CDate(TRIddate.Text), CDate(TRIddate.Text), PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            TRIddate.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(PD_ProgR) = False Then
            ' From here on, a failing statement does not stop the handler; execution continues
            ' with the next statement.
            On Error Resume Next
            Me.Cursor = Cursors.AppStarting
            ' The project's site is looked up only for ids above 10000001; for lower ids
            ' PD_SedeCom keeps its earlier value and the user is later sent to TRComboSede to pick
            ' one.
            If PD_ProgR > 10000001 Then
                PD_SedeCom = Sede_progetto(PD_ProgR)
            End If


            TRComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            TRCombo4.Text = CaricaValore("conti", "nomeconto", "idconto", TRC_ContoTransfers)

            ' The currency list is always built from the project's own site, even when PD_SedeCom
            ' was not refreshed above.
            sql = StringaCaricaValute(Sede_progetto(PD_ProgR))
            CaricaCB(TRDCValute, sql, "descrizione", "id")
            TRCarica_Conti()
            Me.Cursor = Cursors.Default
            TRDCValute.Text = ""


            ' When no currency is set yet, PD_Val defaults to 1001, so the next block always shows
            ' a currency description.
            If IsNothing.IsNt(PD_Val) = True Then
                PD_Val = 1001
            End If


            If IsNothing.IsNt(PD_Val) = False Then
                TRDCValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
            End If

            TRCarica_Conti_spese()
            Me.Cursor = Cursors.Default
        End If
        Me.Cursor = Cursors.Default
        ' Focus follows the same threshold. Projects with a looked-up site go to the
        ' administrative-site combo when UsaSedeAmm is true, or otherwise straight to the
        ' description.
        If PD_ProgR > 10000001 Then

            If UsaSedeAmm() = True Then
                TRDCSedeAmm.Focus()
            Else
                TRDescrizione.Focus()
            End If

        Else
            TRComboSede.Focus()

        End If
        Exit Sub
    End Sub
    '***************************************************************
    'KEY UP EVENT
    'COMBO CERCA
    Private Sub TRDcProgetto_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TRDcProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 keeps only the modifier bits, so Shift = 0 means no Shift,
        ' Ctrl or Alt. For example, Shift+F8 gives 1, and the key is ignored.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' F8 (119) filters the list to open projects whose short title contains the typed text.
        If KeyCode = 119 And Shift = 0 Then

            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(TRDcProgetto.Text) & "%' "

            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            Call CaricaCB(TRDcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next


            ' After reloading, the text goes back to the title of the current PD_ProgR, so the
            ' filter text typed by the user is replaced.
            TRDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)

            With TRDcProgetto
                .Select(0, Len(.Text))
            End With
        End If

        ' F9 (120) lists every project, including closed ones, ordered by short title.
        If KeyCode = 120 And Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"
            Call CaricaCB(TRDcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next


            TRDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)

            With TRDcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub TRDcProgetto_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TRDcProgetto.Enter

        ' A project cannot be entered before the date box holds a valid date; focus is sent back
        ' to it.
        If IsDate(TRIddate.Text) = False Then
            TRIddate.Focus()
            Exit Sub
        End If

        ' This check uses the PD_ProgR already stored, so it checks the date against the project
        ' chosen earlier, not against what the user is about to pick.
        If ControllaDate(CDate(TRIddate.Text), CDate(TRIddate.Text), PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            TRIddate.Focus()
            Exit Sub
        End If

        With TRDcProgetto
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub TRDcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRDcProgetto.KeyPress
        Select Case Asc(e.KeyChar)


            Case 13, 9
                e.Handled = True
                ' Enter/Tab with no project set does nothing more. The site is then always looked
                ' up, with no id threshold, unlike the selection handler.
                If IsNothing.IsNt(PD_ProgR) Then Exit Sub
                If IsNothing.IsNt(PD_ProgR) = False Then

                    PD_SedeCom = Sede_progetto(PD_ProgR)


                    TRComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                    TRCombo4.Text = CaricaValore("conti", "nomeconto", "idconto", TRC_ContoTransfers)

                    Me.Cursor = Cursors.AppStarting
                    sql = StringaCaricaValute(PD_SedeCom)

                    CaricaCB(TRDCValute, sql, "descrizione", "id")


                    ' Unlike the selection handler, no default currency is applied here, so an
                    ' unset PD_Val leaves the currency box as the list loading left it.
                    If IsNothing.IsNt(PD_Val) = False Then
                        TRDCValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
                    End If

                    TRCarica_Conti()

                    If PD_ProgR > 10000001 Then
                        If UsaSedeAmm() = True Then
                            TRDCSedeAmm.Focus()
                        Else
                            TRDescrizione.Focus()
                        End If
                    Else
                        TRComboSede.Focus()
                    End If


                End If
                Me.Cursor = Cursors.Default
            Case Else
        End Select
    End Sub
    '*****************************************************************
    'COMBO CONTO BANCA 1
    'VIENE USATO PER CAMBIARE IL VALORE DELLA VARIABILE IN BASE ALLA SELEZIONE
    Private Sub TRDCBanca1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TRDCBanca1.SelectionChangeCommitted
        If TRDCBanca1.SelectedValue Is Nothing Then Exit Sub
        ' The chosen bank account id is kept in PD_ContoBanca for later use.
        PD_ContoBanca = CDbl(TRDCBanca1.SelectedValue)
        TRDCBanca1.Text = TRDCBanca1.GetItemText(TRDCBanca1.SelectedItem)


        ' When no transfer charges are entered, the charges account is skipped and focus goes
        ' straight to TRCommand1. Otherwise the charges combo is enabled and focused.
        If IsNothing.IsNt(TRTransfercharges.Text) Then
            TRCommand1.Enabled = True
            TRCommand1.Focus()
        Else
            TRDcSpese.Enabled = True
            TRDcSpese.Focus()
        End If


    End Sub
    '*********************************************************************
    'COMBO CONTO BANCA
    Private Sub TRDCBanca1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TRDCBanca1.Enter

        ' Both account lists are reloaded each time the bank combo gains focus, so they reflect
        ' any change made since the last visit.
        TRCarica_Conti()
        TRCarica_Conti_spese()
        With TRDCBanca1
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Changing this option reloads the charges account list, which TRCarica_Conti_spese builds.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        TRCarica_Conti_spese()
    End Sub
    Private Sub RadioButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        TRCarica_Conti_spese()
    End Sub
    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        TRCarica_Conti_spese()
    End Sub
    Private Sub TRDcSpese_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TRDcSpese.Enter
        ' When both charge boxes are empty, there is no charge account to pick, so focus moves on
        ' to TRCommand1.
        If IsNothing.IsNt(TRTransfersChargeVal.Text) = True And IsNothing.IsNt(TRTransfercharges.Text) = True Then
            TRCommand1.Enabled = True
            TRCommand1.Focus()
            Exit Sub
        End If

        TRCarica_Conti_spese()
        With TRDcSpese
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub TRDCBanca1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRDCBanca1.KeyPress
        Select Case Asc(e.KeyChar)
            ' Enter/Tab follows the same routing as a committed selection, but it does not change
            ' PD_ContoBanca.
            Case 13, 9
                e.Handled = True
                If IsNothing.IsNt(TRTransfercharges.Text) Then
                    TRCommand1.Enabled = True
                    TRCommand1.Focus()
                    Exit Sub
                Else
                    TRDcSpese.Enabled = True
                    TRDcSpese.Focus()
                End If
        End Select
    End Sub
End Class
