' Drives data entry on a form for a record that carries a tax code, bank coordinates, an account
' group and payment terms, plus a list of contacts. Enter handlers select a field's whole text,
' and KeyPress handlers pass focus along fixed chains on Enter, and on some fields Tab: for
' example Abi, Cab, Cin, C_Corrente, Banca, then Note_contatto. The DataConti and DataPagamto
' combo boxes are filled through CaricaCB. Their text comes from CaricaValore for the id held in
' C_IdGruppo or C_Pagamento, and their SelectionChangeCommitted handlers update that id. Leaving
' C_note_contatto saves the current contact, and the command buttons clear, save or delete through
' the form-level sql string and connection cn.
Imports System.Math
Imports System.Object
Imports System.Data.OleDb
Partial Class Anagrafica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control is declared WithEvents so that a Handles clause can bind to it; in this part,
    ''' Command3_Click and the DataChiusura handlers do so.
    ''' </summary>
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds a date typed by hand, which DataChiusura_KeyPress rewrites through Formatta_data or
    ''' clears.
    ''' </summary>
    Public WithEvents DataChiusura As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label

    ''' <summary>
    ''' Selecting the full text on entry means the first keystroke replaces the old value; every
    ''' Enter handler below follows this same pattern.
    ''' </summary>
    Private Sub Abi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Abi.Enter
        With Abi
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Abi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Abi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            ' 13 is Enter and 9 is Tab; either key moves to the next bank field, so the chain runs
            ' Abi, Cab, Cin, C_Corrente, Banca.
            Case 13, 9
                Cab.Focus()
        End Select
    End Sub
    Private Sub Banca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Banca.Enter
        With Banca
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Banca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Banca.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13, 9
                Note_contatto.Focus()
        End Select
    End Sub
    Private Sub C_Corrente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_Corrente.Enter
        With C_Corrente
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub C_Corrente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_Corrente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13, 9
                ' Only this handler marks the key as handled, which keeps the TextBox from
                ' processing the Enter or Tab character itself before focus moves.
                eventArgs.Handled = True
                Banca.Focus()
        End Select
    End Sub
    Private Sub C_indirizzoPostaElettronica_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_indirizzopostaelettronica.Enter
        With C_indirizzopostaelettronica
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub C_numero_fax_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_numero_fax.Enter
        With C_numero_fax
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub C_telefono_cellulare_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_telefono_cellulare.Enter
        With C_telefono_cellulare
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub C_telefono_ufficio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_telefono_ufficio.Enter
        With C_telefono_ufficio
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub Cab_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cab.Enter
        With Cab
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Cab_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cab.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13, 9
                Cin.Focus()
        End Select
    End Sub
    Private Sub BIC_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BIC.Enter
        With BIC
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub BIC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BIC.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13, 9
                Intestatario.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Only Enter (13) advances here; the contact chain runs office phone, fax, mobile, e-mail,
    ''' then notes, whose Leave handler saves the contact.
    ''' </summary>
    Private Sub C_indirizzoPostaElettronica_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_indirizzopostaelettronica.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13
                C_note_contatto.Focus()
        End Select

    End Sub
    Private Sub C_note_contatto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_note_contatto.Leave

        ' Errore is reset first, so only a failure raised during this save keeps the entered
        ' contact on screen.
        Errore = False
        Salvataggio_contatto()
        If Errore = False Then
            ' After a successful save, the contact fields are cleared and C_idfunzione is set to 0
            ' before focus returns to Nome for the next contact.
            Azzera_contatto()
            C_idfunzione = 0
            Nome.Focus()
        End If

    End Sub
    Private Sub C_numero_fax_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_numero_fax.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13
                C_telefono_cellulare.Focus()
        End Select
    End Sub


    Private Sub C_telefono_cellulare_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_telefono_cellulare.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13
                C_indirizzopostaelettronica.Focus()
        End Select
    End Sub


    Private Sub C_telefono_ufficio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_telefono_ufficio.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13
                C_numero_fax.Focus()
        End Select
    End Sub
    Private Sub Cap_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cap.Enter
        With Cap
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub CAP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cap.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13
                statooprovincia.Focus()

        End Select
    End Sub
    Private Sub Cin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cin.Enter
        With Cin
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Cin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cin.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13
                C_Corrente.Focus()
        End Select
    End Sub

    Private Sub Codice_fiscale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Codice_fiscale.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13
                p_iva.Focus()
        End Select

    End Sub
    Private Sub Codice_fiscale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Codice_fiscale.Enter
        ' Any error raised while selecting the text is ignored, so entering the field can never
        ' stop on an error.
        On Error Resume Next
        With Codice_fiscale
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Codice_fiscale_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Codice_fiscale.Leave
        ' When IsNt holds for the text, both the format check and the duplicate lookup are
        ' skipped.
        If IsNt(Codice_fiscale.Text) Then GoTo Exit_
        Codice_fiscale.Text = UCase(Codice_fiscale.Text)
        Dim Ok As Boolean
        ' The format check runs only when C_Stato is 1. A non-numeric value goes through CFISC and
        ' a numeric one through ControllaPIva. Ok starts False, so the value is accepted only when
        ' the check leaves it True.
        If C_Stato = 1 Then
            If IsNumeric(Codice_fiscale.Text) = False Then
                CFISC(Codice_fiscale.Text, Ok)
            Else
                ControllaPIva(Codice_fiscale.Text, Ok)
            End If
            ' A rejected code keeps focus on the field and skips the duplicate lookup entirely.
            If Ok = False Then
                Codice_fiscale.Focus()
                GoTo Exit_
            End If
        End If

        sql = "select * from contatti "
        ' Single quotes are doubled for the SQL literal, so an entry such as AB'C becomes 'AB''C'
        ' and cannot end the string early.
        sql = sql & vbCrLf & " where codicefiscale = '" & Replace(Trim(Codice_fiscale.Text), "'", "''") & "'"
        If IsNt(C_Sede) = False Then sql = sql & vbCrLf & " and idsede=" & C_Sede
        ' When a record is already loaded, its own id is excluded, so editing a record never
        ' reports its own code as a duplicate.
        If IsNt(Id_Fornitore) = False Then
            sql = sql & vbCrLf & " and not idcontatto = " & Id_Fornitore
        End If
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' EOF means no other contact in the same sede scope shares this code.
        If rrcd0.EOF = True Then
            Close_rrcd()
        Else
            ' Answering No sends focus back to correct the code, while Yes keeps the duplicate; in
            ' both cases the recordset is closed.
            If MsgBox("Codice fiscale già caricato, vuoi duplicarlo?", vbQuestion + vbYesNo) = vbNo Then
                Codice_fiscale.Focus()
            End If
            rrcd0.Close()
        End If
Exit_:

    End Sub
    Private Sub Cognome_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cognome.Enter
        With Cognome
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Cognome_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cognome.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Select Case KeyAscii
            Case 13
                DataCombo5.Focus()

        End Select
    End Sub
    ''' <summary>
    ''' SelectedValue is Nothing when no item is chosen; otherwise the id is stored as a Double in
    ''' C_IdGruppo, and the box shows the item's display text.
    ''' </summary>
    Private Sub DataConti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataConti.SelectionChangeCommitted
        If DataConti.SelectedValue Is Nothing Then Return
        C_IdGruppo = CDbl(DataConti.SelectedValue)
        DataConti.Text = DataConti.GetItemText(DataConti.SelectedItem)
        IBAN.Focus()
    End Sub
    Private Sub CaricaPConti()
        ' Only groups whose number1 is not 0 are listed, with the display text built as
        ' budgetitem, two spaces, then Dettagli, and sorted on that same expression.
        sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0  order by budgetitem +'  '+ Dettagli "
        CaricaCB(DataConti, sql, "NomeConto", "idGruppo")
        DataConti.Text = CaricaValore("gruppicoge", "budgetitem + ' ' + dettagli", "idgruppo", C_IdGruppo)

    End Sub

    Private Sub DataConti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataConti.Enter
        ' C_IdGruppo is forced to 0 when IsNt holds, so CaricaValore always receives a number to
        ' look up.
        If IsNt(C_IdGruppo) = True Then C_IdGruppo = 0
        DataConti.Text = CaricaValore("gruppicoge", "budgetitem + ' ' + dettagli", "idgruppo", C_IdGruppo)
        With DataConti
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataConti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataConti.KeyPress
        ' Enter refreshes the shown text from the stored id, discarding any partial typing, and
        ' then moves on to IBAN.
        If Asc(e.KeyChar) = 13 Then
            If IsNt(C_IdGruppo) = False Then
                DataConti.Text = CaricaValore("gruppicoge", "budgetitem + ' ' + dettagli", "idgruppo", C_IdGruppo)
            End If
            IBAN.Focus()
        End If

    End Sub
    Private Sub DataConti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataConti.KeyUp

        ' F8 without Shift reloads the list filtered by the text typed so far.
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0 "
            ' The base query already contains "where", so the filter is appended as "and (Dettagli
            ' like … or budgetitem like …)". The closing parenthesis on the budgetitem line closes
            ' that group. For example, typing "aff" keeps groups whose Dettagli or budgetitem
            ' contains "aff".
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & " Dettagli like '%" & Controlla_Likestringa(DataConti.Text) & "%' "
            sql = sql & vbCrLf & " or  budgetitem like '%" & Controlla_Likestringa(DataConti.Text) & "%' )"
            sql = sql & vbCrLf & "  order by budgetitem +'  '+ Dettagli "
            CaricaCB(DataConti, sql, "NomeConto", "idGruppo")
            ' After the reload, the text is reset to the stored group, not to the typed filter.
            DataConti.Text = CaricaValore("gruppicoge", "budgetitem + ' ' + dettagli", "idgruppo", C_IdGruppo)
            With DataConti
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub DataPagamto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPagamto.Enter
        ' C_Pagamento is forced to 0 when IsNt holds, so the lookup always receives a number.
        If IsNt(C_Pagamento) = True Then C_Pagamento = 0
        DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)

        With DataPagamto
            .Select(0, Len(DataPagamto.Text))
        End With
    End Sub

    Private Sub DataPagamto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataPagamto.KeyPress
        ' With a payment chosen, Enter or Tab moves on. If C_tipo_contatto is already set, its
        ' description is filled in and DataTipoAnagr is skipped; otherwise focus goes to
        ' DataTipoAnagr to choose one. With no payment set, focus stays here.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_Pagamento) = False Then
                DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
                If IsNt(C_tipo_contatto) = False Then
                    DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
                    DataChiusura.Focus()
                Else
                    DataTipoAnagr.Focus()
                End If
            End If
        End If
    End Sub


    Private Sub DataPagamto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataPagamto.KeyUp
        ' F3 without Shift sets Ripeti and opens the CondizioniPagamento form through
        ' TreatForms.LoadForm, with a busy cursor shown while it loads.
        If eventArgs.KeyCode = Keys.F3 And eventArgs.Shift = 0 Then
            Ripeti = True
            Me.Cursor = Cursors.AppStarting
            TreatForms.LoadForm("CondizioniPagamento", True)
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub DataPagamto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataPagamto.SelectionChangeCommitted
        If DataPagamto.SelectedValue Is Nothing Then Return
        ' The chosen id is kept in C_Pagamento, which the Enter and KeyPress handlers later use to
        ' refresh the text.
        C_Pagamento = CDbl(DataPagamto.SelectedValue)
        DataPagamto.Text = DataPagamto.GetItemText(DataPagamto.SelectedItem)
        DataChiusura.Focus()
    End Sub
    ''' <summary>
    ''' The list is sorted by description, with Descrizione shown and IdPagamento as the value.
    ''' </summary>
    Private Sub CaricaCondiPagamento()
        sql = "SELECT CondizioniPagamento.IDPagamento, CondizioniPagamento.Descrizione"
        sql = sql & vbCrLf & " FROM  CondizioniPagamento "
        sql = sql & vbCrLf & " order by CondizioniPagamento.Descrizione"
        CaricaCB(DataPagamto, sql, "Descrizione", "IdPagamento")
        DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
    End Sub
    Private Sub DataChiusura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataChiusura.Enter
        With DataChiusura
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataChiusura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataChiusura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13, 9
                ' Formatta_data receives the typed text in Val_Data and sets valida. An invalid
                ' date clears the box, and a valid one is written back in the form Formatta_data
                ' left it. Either way, focus goes to Codice_fiscale.
                Val_Data = DataChiusura.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    DataChiusura.Text = ""
                    Codice_fiscale.Focus()
                Else
                    DataChiusura.Text = Val_Data
                    Codice_fiscale.Focus()
                End If
        End Select
    End Sub
    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
        ' Does nothing when IsNt holds for Id_Fornitore. Otherwise it sets the id to 0 and clears
        ' the contact type, names, phone numbers, e-mail, notes and badge, while keeping the other
        ' fields.
        If IsNt(Id_Fornitore) = True Then Exit Sub
        Id_Fornitore = 0
        C_tipo_contatto = 0
        DataTipoAnagr.Text = ""
        ' The type combo is enabled again so that a new type can be chosen.
        DataTipoAnagr.Enabled = True
        Nome.Text = ""
        Cognome.Text = ""
        C_telefono_cellulare.Text = ""
        C_telefono_ufficio.Text = ""
        C_numero_fax.Text = ""
        C_note_contatto.Text = ""
        C_indirizzopostaelettronica.Text = ""
        Badge.Text = ""
        Nomesocietà.Focus()

    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Saves first, then disables the form and shows a busy cursor while the state is reset.
        Salvataggio()
        Me.Enabled = False
        Me.Cursor = Cursors.AppStarting
        ' Id_Fornitore is set to 0 before Azzera, so the form comes back empty with Frame2
        ' disabled.
        Id_Fornitore = 0

        Azzera()
        Frame2.Enabled = False
        Ridimensiona()
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Nomesocietà.Focus()
    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' The grid's scroll position and current row index are stored in PosStart1 and PosDgv1
        ' before any rows are deleted.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' Column 0 of the current row holds the idfunzione value used as the delete key; a row
        ' where IsNt holds for it is left alone.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) = False Then
            ' From here on, an error from the delete is shown and stops the handler, while errors
            ' from the reload are ignored and the remaining steps still run.
            On Error Resume Next
            sql = "delete from contattidaelenco where idfunzione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
            cn.Execute(sql)
            If Err.Number <> 0 Then
                MsgBox(Err.Description, vbExclamation)
                Exit Sub
            End If
            ' Once the delete succeeds, the grid is refreshed through Ridimensiona and the contact
            ' editor is cleared for a new entry.
            Ridimensiona()
            C_idfunzione = 0
            Azzera_contatto()
            Nome.Focus()
        End If
    End Sub

End Class
