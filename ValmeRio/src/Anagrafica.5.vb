' Loads one contact row from contatti into this edit form and keeps the lookup IDs (group,
' payment, site, state, type) in C_ fields next to the text each combo shows. Keyboard handlers
' chain the fields so Enter moves focus to the next one, and selecting on entry lets typing
' replace the old value. Leaving the notes field saves the form and then the contact person, and
' reloads the grid of people for the contact from ContattiDaElenco. Picking a grid row fills the
' person fields. Closing the form saves once more unless Cancella is set, then calls Back_Form.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Partial Friend Class Anagrafica
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Opens a keyset, pessimistic recordset on contatti with Id_Fornitore concatenated into the
	''' WHERE clause. Each column is copied only when IsNt does not flag it, so the control for an
	''' empty column keeps whatever text it already had.
	''' </summary>
	Private Sub Visualizza()
        Dim rr As New ADODB.Recordset
        rr.Open("SELECT * from contatti where idcontatto=" & Id_Fornitore, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsNt(rr("IdGruppo").Value) Then
            C_IdGruppo = rr("IdGruppo").Value
            If Not IsNt(C_IdGruppo) Then DataConti.Text = CaricaValore("gruppicoge", "budgetitem + ' ' + dettagli", "idgruppo", C_IdGruppo)
        End If


        ' The payment ID defaults to 1 before the column is read. A contact without IDPagamento
        ' keeps ID 1, and DataPagamto text is not refreshed.
        C_Pagamento = 1
        If Not IsNt(rr("IDPagamento").Value) Then
            C_Pagamento = rr("IDPagamento").Value
            DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
        End If

        If Not IsNt(rr("idContatto").Value) Then IdContatto.Text = rr("idContatto").Value
        If Not IsNt(rr("nomesocietà").Value) Then Nomesocietà.Text = rr("nomesocietà").Value

        'Sede
        On Error Resume Next
        ' From here on, errors are ignored, so a missing column or a failed CaricaValore lookup
        ' skips to the next statement instead of stopping the load.
        If Not IsNt(rr("idsede").Value) Then
            C_Sede = rr("idsede").Value
            DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        End If
        If Not IsNt(rr("DataScaContr").Value) Then DataChiusura.Text = rr("DataScaContr").Value
        If Not IsNt(rr("Indirizzo").Value) Then Indirizzo.Text = rr("Indirizzo").Value
        If Not IsNt(rr("Città").Value) Then DataCombo1.Text = rr("Città").Value
        If Not IsNt(rr("statooprovincia").Value) Then statooprovincia.Text = rr("statooprovincia").Value
        If Not IsNt(rr("cap").Value) Then Cap.Text = rr("cap").Value

        ' With no IdStato, C_Stato becomes 0 and the combo shows the "Seleziona" prompt.
        ' P_iva_Leave runs ControllaPIva only when C_Stato is 1.
        If Not IsNt(rr("IdStato").Value) Then
            C_Stato = rr("IdStato").Value
            DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)
        Else
            C_Stato = 0
            DataCombo2.Text = "Seleziona"
        End If

        If Not IsNt(rr("telefonoufficio").Value) Then telefonoufficio.Text = rr("telefonoufficio").Value
        If Not IsNt(rr("numerofax").Value) Then Numerofax.Text = rr("numerofax").Value
        If Not IsNt(rr("indirizzopostaelettronica").Value) Then Indirizzopostaelettronica.Text = rr("indirizzopostaelettronica").Value
        C_primo_contatto = 0
        If Not IsNt(rr("Note").Value) Then Note_contatto.Text = rr("Note").Value
        ' The type is tested with IsNumeric rather than IsNt, so a null or non-numeric value takes
        ' the Else branch and is stored as type 0.
        If IsNumeric(rr("Idtipoanagrafica").Value) Then
            C_tipo_contatto = rr("Idtipoanagrafica").Value
            DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
            ' controllo se è un cliente/fornitore associato
            If Not IsNt(VariabiliComuni.Id_Fornitore) Then
                TblInput = "select * from partitadoppia where idcontatto = " & VariabiliComuni.Id_Fornitore
                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd1.EOF Then
                    DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                Else
                    DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
                End If
                ' The shared rrcd1 recordset is released here, because Visualizza_contatto opens
                ' it again later.
                Close_rrcd()

            End If
        Else
            C_tipo_contatto = 0
            DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
            ' Type 0 gets the same light cyan as a contact with no partitadoppia rows.
            DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
        End If
        If Not IsNt(rr("Codicefiscale").Value) Then Codice_fiscale.Text = rr("Codicefiscale").Value
        If Not IsNt(rr("PartitaIva").Value) Then p_iva.Text = rr("PartitaIva").Value

        If Not IsNt(rr("Abi").Value) Then Abi.Text = rr("Abi").Value
        If Not IsNt(rr("Cab").Value) Then Cab.Text = rr("Cab").Value
        If Not IsNt(rr("ccorrente").Value) Then C_Corrente.Text = rr("ccorrente").Value
        If Not IsNt(rr("Cin").Value) Then Cin.Text = rr("Cin").Value

        On Error Resume Next
        If Not IsNt(rr("Badge").Value) Then Badge.Text = rr("Badge").Value
        If Not IsNt(rr("IBAN").Value) Then IBAN.Text = rr("IBAN").Value
        If Not IsNt(rr("BIC").Value) Then BIC.Text = rr("BIC").Value

        If Not IsNt(rr("Intestatario").Value) Then Intestatario.Text = rr("Intestatario").Value
        If Not IsNt(rr("Banca").Value) Then Banca.Text = rr("Banca").Value

        rr.Close()


    End Sub
    ''' <summary>
    ''' Saves only when the company name is not empty and Cancella is False. Errors are ignored so
    ''' that closing Anagrafica_Nato and calling Back_Form still happen.
    ''' </summary>
    Private Sub Anagrafica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        If Not IsNt(Nomesocietà.Text) And Not Cancella Then Salvataggio()

        On Error Resume Next
        If IsLd("Anagrafica_Nato") Then Anagrafica_Nato.Close()

        Back_Form()

    End Sub

    ''' <summary>
    ''' Selects the whole text on entry so the first keystroke replaces it. The other field Enter
    ''' handlers below follow the same pattern.
    ''' </summary>
    Private Sub Iban_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IBAN.Enter
        With IBAN
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter (13) or Tab (9), when VerificaIban accepts the text, the CIN is always copied from
    ''' P_Cin. ABI, CAB and account are copied only when their P_ values are not empty. Focus moves
    ''' to BIC whether or not the IBAN passed.
    ''' </summary>
    Private Sub Iban_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IBAN.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If VerificaIban(IBAN.Text) Then
                Cin.Text = P_Cin

                If Not IsNt(P_Abi) Then Abi.Text = P_Abi
                If Not IsNt(P_Cab) Then Cab.Text = P_Cab
                If Not IsNt(P_CCorr) Then C_Corrente.Text = P_CCorr

            End If
            BIC.Focus()
        End If
    End Sub
    ''' <summary>
    ''' While no site is chosen (C_Sede = 0), focus is sent to the enabled site combo, so an address
    ''' cannot be typed before a site is set.
    ''' </summary>
    Private Sub Indirizzo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Indirizzo.Enter
        If C_Sede = 0 Then
            DataSede.Enabled = True
            DataSede.Focus()
        Else
            With Indirizzo
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub Indirizzo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Indirizzo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DataCombo1.Focus()
        End If

    End Sub

    Private Sub IndirizzoPostaElettronica_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Indirizzopostaelettronica.Enter
        With Indirizzopostaelettronica
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub IndirizzoPostaElettronica_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Indirizzopostaelettronica.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then DataPagamto.Focus()
    End Sub
    Private Sub Intestatario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Intestatario.Enter
        With Intestatario
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, an empty account holder defaults to the company name before focus moves on to ABI.
    ''' </summary>
    Private Sub Intestatario_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Intestatario.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(Intestatario.Text) Then
                On Error Resume Next
                Intestatario.Text = Nomesocietà.Text
            End If
            Abi.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Salvataggio runs every time focus enters the first-name field, before the text is selected.
    ''' </summary>
    Private Sub Nome_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome.Enter
        Salvataggio()
        With Nome
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Nome_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then Cognome.Focus()
    End Sub
    Private Sub Nomesocietà_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nomesocietà.Enter
        With Nomesocietà
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter advances only when a company name exists. The name is passed through Apostrofo before
    ''' focus moves to the site combo.
    ''' </summary>
    Private Sub Nomesocietà_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nomesocietà.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And Not IsNt(Nomesocietà.Text) Then
            Nomesocietà.Text = Apostrofo(Nomesocietà.Text)
            DataSede.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Errore is cleared first, so only a value set during this Salvataggio call can block the next
    ''' steps. When it stays False, the person record is saved, the grid is reloaded and focus
    ''' returns to Nome for the next entry.
    ''' </summary>
    Private Sub Note_contatto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Note_contatto.Leave
        Errore = False
        Salvataggio()
        If Not Errore Then
            Salvataggio_contatto()
            Ridimensiona()
            Nome.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Does nothing without Id_Fornitore. Loads the people for the contact into the Elenco
    ''' DataTable through a command on cs and binds it via a BindingSource. Each header is then
    ''' swapped for an auto-filter header cell. The column indices used below (0 IDFunzione, 1
    ''' IDContatto, 2 to 8 the visible fields) follow the SELECT order, so reordering that list
    ''' breaks the widths and the Cells(0) read in Visualizza_contatto.
    ''' </summary>
    Private Sub Ridimensiona()

        If IsNt(VariabiliComuni.Id_Fornitore) Then Exit Sub
        On Error GoTo errorehandler

        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        sql = "SELECT "
        sql = sql & vbCrLf & " ContattiDaElenco.IDFunzione"
        sql = sql & vbCrLf & " , ContattiDaElenco.IDContatto"
        sql = sql & vbCrLf & " , ContattiDaElenco.Nome"
        sql = sql & vbCrLf & " , ContattiDaElenco.Cognome"
        sql = sql & vbCrLf & " , ContattiDaElenco.Funzione"
        sql = sql & vbCrLf & " , ContattiDaElenco.TelefonoUfficio"
        sql = sql & vbCrLf & " , ContattiDaElenco.TelefonoCellulare"
        sql = sql & vbCrLf & " , ContattiDaElenco.NumeroFax"
        sql = sql & vbCrLf & " , ContattiDaElenco.IndirizzoPostaElettronica "
        sql = sql & vbCrLf & " FROM ContattiDaElenco  "
        sql = sql & vbCrLf & " Where IDContatto = " & VariabiliComuni.Id_Fornitore & " order by Cognome,nome"

        Command.CommandText = sql
        ' The query text is also kept in StringaExportXls.
        StringaExportXls = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
        Dim myBindingSource As New BindingSource(Elenco, Nothing)
        DataGrid1.DataSource = myBindingSource
        Dim K As DataGridViewColumn
        If Not DataGrid1.DataSource Is Nothing Then
            For Each K In DataGrid1.Columns
                K.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(K.HeaderCell)
                K.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If
        Cs_close(cs1, Command)
        'allargo colonne
        DataGrid1.RowTemplate.ReadOnly = False
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.RowTemplate.ReadOnly = True
        'bloccaggio colonne
        DataGrid1.ReadOnly = True
        ' The two ID columns are hidden but stay in the grid, so Cells(0) still gives the row's
        ' IDFunzione.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 180
        DataGrid1.Columns(1).Visible = False
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        DataGrid1.Columns(2).Width = 120
        DataGrid1.Columns(3).Width = 120
        DataGrid1.Columns(4).Width = 100
        DataGrid1.Columns(5).Width = 90
        DataGrid1.Columns(6).Width = 110
        DataGrid1.Columns(7).Width = 110
        DataGrid1.Columns(8).Width = 120


        ' Restores the scroll position (PosStart1) and the selected row (PosDgv1). Errors are
        ' ignored, so an index beyond the reloaded row count just leaves that step undone.
        On Error Resume Next
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        TraduciFormDataGrid_anagrafica()
        Exit Sub
' Shows the error text, and Resume Next continues after the failing statement, so the grid setup
' goes on with whatever was loaded.
errorehandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' C_idfunzione is reset to 0 before reading hidden column 0 of the current row, so a failed
    ''' read under Resume Next does not reuse the previous person's ID.
    ''' </summary>
    Private Sub Visualizza_contatto()
        On Error Resume Next
        C_idfunzione = 0
        C_idfunzione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value

        If IsNt(C_idfunzione) Then Exit Sub
        sql = "Select * from contattidaelenco where idfunzione=" & C_idfunzione
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        C_idfunzione = rrcd1("IdFunzione").Value
        C_telefono_ufficio.Text = rrcd1("telefonoufficio").Value.ToString()
        C_telefono_cellulare.Text = rrcd1("TelefonoCellulare").Value.ToString()
        C_numero_fax.Text = rrcd1("numerofax").Value.ToString()
        C_indirizzopostaelettronica.Text = rrcd1("indirizzopostaelettronica").Value.ToString()
        Nome.Text = rrcd1("nome").Value.ToString()
        Cognome.Text = rrcd1("cognome").Value.ToString()
        ' Funzione holds an ID. The combo first shows the raw value, which is then replaced by the
        ' DescrizioneFunzione lookup after the recordset is closed.
        C_funzione = rrcd1("Funzione").Value
        DataCombo5.Text = rrcd1("Funzione").Value
        C_note_contatto.Text = rrcd1("Note").Value.ToString()
        rrcd1.Close()
        DataCombo5.Text = CaricaValore("DescrizioneFunzione", "DescrizioneFunzione", "IdFunzione", C_funzione)

    End Sub

    Private Sub NumeroFax_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Numerofax.Enter
        With Numerofax
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub NumeroFax_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Numerofax.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then Indirizzopostaelettronica.Focus()
    End Sub
    Private Sub P_iva_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles p_iva.Enter
        ' When the fiscal code is filled and numeric and the VAT field is empty, the fiscal code
        ' is copied into the VAT field.
        If Not IsNt(Codice_fiscale.Text) And IsNt(p_iva.Text) Then If IsNumeric(Codice_fiscale.Text) Then p_iva.Text = Codice_fiscale.Text
        On Error Resume Next
        With p_iva
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub P_iva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles p_iva.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then DataConti.Focus()
    End Sub
    ''' <summary>
    ''' Skips an empty value and runs ControllaPIva only for C_Stato 1. It then looks for another
    ''' contact with the same VAT number, excluding the current Id_Fornitore and doubling quotes. If
    ''' one exists, answering No returns focus to the VAT field and Yes keeps the duplicate. The
    ''' recordset is closed on every path.
    ''' </summary>
    Private Sub P_iva_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles p_iva.Leave
        If IsNt(p_iva.Text) Then Exit Sub
        Dim PIvaErrata As Boolean
        If C_Stato = 1 Then ControllaPIva((p_iva.Text), PIvaErrata)
        sql = "select * from contatti where Partitaiva = '" & Replace(p_iva.Text, "'", "''") & "'"
        If Not IsNt(VariabiliComuni.Id_Fornitore) Then sql = sql & vbCrLf & " and not idcontatto = " & VariabiliComuni.Id_Fornitore
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then Close_rrcd() : Exit Sub
        If MsgBox("Partita Iva già caricata, vuoi duplicarla?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Close_rrcd() : p_iva.Focus() Else Close_rrcd()
    End Sub
    Private Sub TelefonoUfficio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles telefonoufficio.Enter
        With telefonoufficio
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub TelefonoUfficio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles telefonoufficio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then Numerofax.Focus()
    End Sub

    ''' <summary>
    ''' Stores the committed SelectedValue as the type ID, shows the item text and moves focus to
    ''' DataChiusura. A selection with no value changes nothing.
    ''' </summary>
    Private Sub DataTipoAnagr_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataTipoAnagr.SelectionChangeCommitted
        If DataTipoAnagr.SelectedValue Is Nothing Then Exit Sub
        C_tipo_contatto = DataTipoAnagr.SelectedValue
        DataTipoAnagr.Text = DataTipoAnagr.GetItemText(DataTipoAnagr.SelectedItem)
        DataChiusura.Focus()
    End Sub
End Class
