' Edits the company-profile record kept in the DatiAzienda table. On load it translates the
' labels, adds four optional columns, fills the payment and town combo boxes, and then shows the
' stored row. Each combo box shows only a description, while its chosen database key is held in a
' private field (C_incasso, C_Pagamento, C_Stato, C_Id); saving reads those fields, not the combo
' text. Pressing Enter moves focus along a fixed chain: name, address, town, postcode, province,
' the two payment modes, fiscal code, VAT number, phone, fax, e-mail, web, the two CBI fields and
' the save button. Salvataggio and Visualizza both work through the shared rrcd1 recordset.
Option Strict Off
Option Explicit On
Friend Class FrmDatiAzienda
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Key of the CondizioniPagamento row chosen in DCPagamento1; Salvataggio writes it to
	''' IdIncasso, or 0 when IsNt reports it empty.
	''' </summary>
	Private C_incasso As Double
	''' <summary>
	''' Key from the stati table, set either by a DcStati choice or by the town row read in
	''' DataCombo1_Leave; it is saved as IdStato.
	''' </summary>
	Private C_Stato As Double
	''' <summary>
	''' Key of the CondizioniPagamento row chosen in DCPagamento2; it is saved as IDPagamento.
	''' </summary>
	Private C_Pagamento As Double
	Private C_TipoFattura As Double
    ''' <summary>
    ''' idautonumber of the town chosen in DataCombo1, which DataCombo1_Leave uses to look up the
    ''' postcode, province and country.
    ''' </summary>
    Private C_Id As Double



    ''' <summary>
    ''' Selecting the whole text on entry lets typed input replace the old value; the other _Enter
    ''' handlers do the same for their boxes.
    ''' </summary>
    Private Sub Cap_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cap.Enter
        With Cap
            Call .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter moves on to the province box. Converting the key code back to a character leaves it
    ''' unchanged, and Handled is set only for a null character; the other KeyPress handlers follow
    ''' this pattern.
    ''' </summary>
    Private Sub CAP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cap.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            statooprovincia.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Saves the record, then closes the form, while Command4 closes without saving. The form
    ''' stays open when Salvataggio sets Errore.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        ' Errore is cleared first because Salvataggio only ever sets it to True, so a value left
        ' from an earlier failed save would otherwise keep the form open.
        Errore = False
        Call Salvataggio()
        If Not Errore Then Me.Close()

    End Sub
    Private Sub Codice_fiscale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Codice_fiscale.Enter
        With Codice_fiscale
            Call .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub Codice_fiscale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Codice_fiscale.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            p_iva.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Empty text is skipped and the text is upper-cased. A non-numeric value is then checked as a
    ''' fiscal code by CFISC, and an all-numeric one is checked as a VAT number by ControllaPIva.
    ''' </summary>
    Private Sub Codice_fiscale_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Codice_fiscale.Leave
        Dim RisVerifica As Boolean
        If Codice_fiscale.Text = "" Then Exit Sub
        Codice_fiscale.Text = UCase(Codice_fiscale.Text)
        If Not (IsNumeric(Codice_fiscale.Text)) Then
            ControllaCodiciFiscali.CFISC(Me.Codice_fiscale.Text, RisVerifica)
        Else
            ControllaCodiciFiscali.ControllaPIva(Me.Codice_fiscale.Text, RisVerifica)
        End If
        ' A failed check returns focus to the fiscal code box.
        If RisVerifica = False Then Me.Codice_fiscale.Focus()
    End Sub

    ''' <summary>
    ''' SelectedValue holds the IDPagamento column bound by CaricaCB in the Load handler. It is kept
    ''' in C_incasso, and the text is reset to the item's description; nothing happens when no item
    ''' is selected.
    ''' </summary>
    Private Sub DCPagamento1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCPagamento1.SelectionChangeCommitted
        If DCPagamento1.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_incasso = DCPagamento1.SelectedValue
            DCPagamento1.Text = DCPagamento1.GetItemText(DCPagamento1.SelectedItem)
            DCPagamento2.Focus()
        End If
    End Sub
    Private Sub DcPagamento1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCPagamento1.KeyUp
        ' Shift = 0 compares the Boolean Shift with zero, which Option Strict Off allows, so F3
        ' counts only without Shift. LoadForm opens the CondizioniPagamento form, and this form is
        ' hidden; the DCPagamento2 handler leaves it visible.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            LoadForm("CondizioniPagamento", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub
    ''' <summary>
    ''' Sends focus back to the company name while that is empty, so the payment fields are reached
    ''' only after a name is entered. Otherwise it reloads the description for C_incasso, which
    ''' replaces any partial text typed before, and selects it.
    ''' </summary>
    Private Sub DCPagamento1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCPagamento1.Enter

        If NomeSocietà.Text = "" Then

            NomeSocietà.Focus()
        Else
            If Not (IsNt(C_incasso)) Then DCPagamento1.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_incasso)

            Call DCPagamento1.Select(0, Len(DCPagamento1.Text))
        End If
    End Sub
    Private Sub DCPagamento1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCPagamento1.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            DCPagamento2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Same as DCPagamento1 but for C_Pagamento; focus then moves to the fiscal code.
    ''' </summary>
    Private Sub DCPagamento2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCPagamento2.SelectionChangeCommitted
        If DCPagamento2.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Pagamento = DCPagamento2.SelectedValue
            DCPagamento2.Text = DCPagamento2.GetItemText(DCPagamento2.SelectedItem)
            Me.Codice_fiscale.Focus()
        End If

    End Sub
    Private Sub DcPagamento2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCPagamento2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            LoadForm("CondizioniPagamento", True)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Unlike DCPagamento1_Enter there is no company-name check; the description for C_Pagamento is
    ''' reloaded and selected.
    ''' </summary>
    Private Sub DCPagamento2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCPagamento2.Enter
        If Not (IsNt(C_Pagamento)) Then DCPagamento2.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)

        Call DCPagamento2.Select(0, Len(DCPagamento2.Text))
    End Sub
    Private Sub DCPagamento2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCPagamento2.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Codice_fiscale.Focus()
        End If

    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' C_Id takes the town's idautonumber, and focus moves to the postcode box. Leaving the combo
    ''' this way runs DataCombo1_Leave with the new key.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Id = 0
            C_Id = DataCombo1.SelectedValue
            DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
            Call Cap.Focus()
        End If
    End Sub
    Private Sub DataCombo1__KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        ' F3 without Shift opens the frmComuni form through LoadForm, with the busy cursor shown
        ' while it loads.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            LoadForm("frmComuni", True)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        Call DataCombo1.Select(0, Len(DataCombo1.Text))

    End Sub
    ''' <summary>
    ''' Unlike the other combos, a choice here stores the key in C_Stato but leaves focus where it
    ''' is.
    ''' </summary>
    Private Sub DcStati_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcStati.SelectionChangeCommitted
        If DcStati.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Stato = DcStati.SelectedValue
            DcStati.Text = DcStati.GetItemText(DcStati.SelectedItem)
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to the postcode only when some town text is present.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            If Not (IsNt(DataCombo1.Text)) Then Cap.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Unless the town text is empty, this reads the town row whose idautonumber is C_Id and fills
    ''' the postcode, province and country from it. If no row matches, the recordset is closed and
    ''' the fields keep their current values.
    ''' </summary>
    Private Sub DataCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Leave

        If IsNt(DataCombo1.Text) = False Then
            Dim rs As New ADODB.Recordset
            sql = "select * from comuni where idautonumber =" & C_Id
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rs.EOF Then
                rs.Close()
                Exit Sub
            End If
            If IsNt(rs("COD_CAP").Value) = False Then
                Stringa = FormatIntZero(rs("COD_CAP").Value, 5, "0")
                ' Stringa is the value FormatIntZero builds from COD_CAP with width 5 and fill
                ' character "0". The postcode is replaced by the raw COD_CAP only when its first
                ' three characters differ from Stringa's, so a postcode already starting like the
                ' town's is kept.
                If (Microsoft.VisualBasic.Left(Cap.Text, 3) <> Microsoft.VisualBasic.Left(Stringa, 3)) Then Cap.Text = rs("COD_CAP").Value
                ' These steps pad a short postcode with zeros to five characters, each test seeing
                ' the length left by the previous one. For COD_CAP 123 the text is "123", so the
                ' tests for fewer than 1, 2 and 3 characters fail, "00" & "123" gives "00123", and
                ' the last test fails. Empty text becomes "00000".
                If Len(Cap.Text) < 1 Then Cap.Text = "00000"
                If Len(Cap.Text) < 2 Then Cap.Text = "0000" & rs("COD_CAP").Value
                If Len(Cap.Text) < 3 Then Cap.Text = "000" & rs("COD_CAP").Value
                If Len(Cap.Text) < 4 Then Cap.Text = "00" & rs("COD_CAP").Value
                If Len(Cap.Text) < 5 Then Cap.Text = "0" & rs("COD_CAP").Value
            End If

            ' The province description goes to statooprovincia. A stored IdStato sets C_Stato and
            ' shows its stati description in DcStati.
            If IsNt(rs("DES_PROVIN").Value) = False Then statooprovincia.Text = rs("DES_PROVIN").Value
            If IsNt(rs("IdStato").Value) = False Then
                C_Stato = rs("IdStato").Value
                DcStati.Text = CaricaValore("stati", "DescStato", "idstato", C_Stato)
            End If
            rs.Close()
            rs = Nothing
        End If
    End Sub
    Private Sub FrmDatiAzienda_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Labels are translated before any data is loaded.
        Call TraduciFormFrmDatiAzienda()


        ' On Error Resume Next lets each ALTER TABLE fail without stopping the load, for example
        ' when the column already exists.
        On Error Resume Next

        sql = "Alter table datiazienda add"
        sql = sql & vbCrLf & " TelefonoUfficio nvarchar    (30) null"
        EseguiSqlComm(sql)
        sql = "Alter table datiazienda add"
        sql = sql & vbCrLf & " NumeroFax nvarchar    (30) null"
        EseguiSqlComm(sql)
        sql = "Alter table datiazienda add"
        sql = sql & vbCrLf & " IndirizzoPostaElettronica nvarchar    (255) null"
        EseguiSqlComm(sql)
        sql = "Alter table datiazienda add"
        sql = sql & vbCrLf & " SITO nvarchar    (255) null"
        EseguiSqlComm(sql)
        ' Both payment combos list the same CondizioniPagamento rows, shown by Descrizione with
        ' IDPagamento as value. They are filled before Visualizza sets their text.
        CaricaCB(DCPagamento2, "SELECT IDPagamento, Descrizione FROM  CondizioniPagamento  order by descrizione", "Descrizione", "IDPagamento")

        CaricaCB(DCPagamento1, "SELECT IDPagamento, Descrizione FROM  CondizioniPagamento  order by descrizione", "Descrizione", "IDPagamento")

        On Error Resume Next

        ' Towns are listed by des_comune with idautonumber as value, which the
        ' SelectionChangeCommitted handler copies to C_Id.
        CaricaCB(DataCombo1, "SELECT * from comuni order by des_comune", "des_comune", "idautonumber")

        On Error Resume Next
        ' Visualizza runs last, so the stored record fills the controls after the lists are in
        ' place.
        Call Visualizza()

    End Sub
    ''' <summary>
    ''' Clears the main identity and address fields and sets three keys to 0. C_Id and the phone,
    ''' fax, e-mail, web, fiscal, VAT and CBI boxes are not touched.
    ''' </summary>
    Private Sub Azzera()
        IdContatto.Text = ""
        NomeSocietà.Text = ""
        Indirizzo.Text = ""
        DataCombo1.Text = ""

        On Error Resume Next
        DCPagamento1.Text = ""
        statooprovincia.Text = ""
        Cap.Text = ""
        DcStati.Text = ""
        C_Pagamento = 0
        C_incasso = 0
        C_Stato = 0

    End Sub

    ''' <summary>
    ''' Company name and town are required. If either is empty, S_WrongData is shown, focus goes to
    ''' that field, Errore becomes True, and nothing is written.
    ''' </summary>
    Private Sub Salvataggio()
        If IsNt(NomeSocietà.Text) Then
            Risposta = MsgBox(S_WrongData, MsgBoxStyle.Critical)
            NomeSocietà.Focus()
            Errore = True
        Else

            If DataCombo1.Text = "" Or IsNt(DataCombo1.Text) Then
                Risposta = MsgBox(S_WrongData, MsgBoxStyle.Critical)
                DataCombo1.Focus()
                Errore = True
            Else

                ' The first DatiAzienda row is edited, or a new row is added when the table is
                ' empty. The keyset cursor with a pessimistic lock lets the row be changed in
                ' place through the shared rrcd1.
                rrcd1.Open("Select * from DatiAzienda", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                Else
                    rrcd1.MoveFirst()

                End If
                rrcd1("nome").Value = NomeSocietà.Text
                ' An empty text box leaves the existing column value as it is, so blanking a box
                ' here keeps the stored value.
                If IsNt(Indirizzo.Text) = False Then rrcd1("Via").Value = Indirizzo.Text
                If IsNt(DataCombo1.Text) = False Then rrcd1("città").Value = DataCombo1.Text
                ' The province is added after the town in brackets, so town "Roma" with province
                ' "RM" is stored as "Roma (RM)".
                If IsNt(statooprovincia.Text) = False Then rrcd1("città").Value = rrcd1("città").Value & " (" & statooprovincia.Text & ")"

                If IsNt(Cap.Text) = False Then rrcd1("cap").Value = Cap.Text
                ' The three keys are always written, and 0 replaces any key that IsNt reports as
                ' empty.
                If IsNt(C_Stato) = False Then
                    rrcd1("IdStato").Value = C_Stato
                Else
                    rrcd1("IdStato").Value = 0
                End If
                If IsNt(C_Pagamento) = False Then
                    rrcd1("IDPagamento").Value = C_Pagamento
                Else
                    rrcd1("IDPagamento").Value = 0
                End If

                If IsNt(C_incasso) = False Then
                    rrcd1("IdIncasso").Value = C_incasso
                Else
                    rrcd1("IdIncasso").Value = 0
                End If

                If IsNt(telefonoufficio.Text) = False Then rrcd1("telefonoufficio").Value = telefonoufficio.Text
                If IsNt(IdentificativoCBI.Text) = False Then rrcd1("IdentificativoCBI").Value = IdentificativoCBI.Text
                If IsNt(EnteCBI.Text) = False Then rrcd1("EnteCBI").Value = EnteCBI.Text
                If IsNt(Numerofax.Text) = False Then rrcd1("numerofax").Value = Numerofax.Text
                If IsNt(Indirizzopostaelettronica.Text) = False Then rrcd1("indirizzopostaelettronica").Value = Indirizzopostaelettronica.Text
                If IsNt(Web.Text) = False Then rrcd1("sito").Value = Web.Text
                If IsNt(Codice_fiscale.Text) = False Then rrcd1("Codicefiscale").Value = Codice_fiscale.Text
                If IsNt(p_iva.Text) = False Then rrcd1("PartitaIva").Value = p_iva.Text
                ' idtipoazienda is always written as 0. ModuloFattura gets the check box state as
                ' a number: 0 unchecked, 1 checked, 2 indeterminate.
                rrcd1("idtipoazienda").Value = 0
                rrcd1("ModuloFattura").Value = Check1.CheckState

                ' Update commits the row, then the recordset is closed before Close_rrcd runs.
                rrcd1.Update()
                rrcd1.Close()
                Call Close_rrcd()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the first DatiAzienda row, ordered by ID, into the controls and key fields. With an
    ''' empty table the form is left as it is.
    ''' </summary>
    Private Sub Visualizza()
        Dim rss As ADODB.Recordset
        ' rss refers to the same recordset object as rrcd1. It is closed at the end, so
        ' Salvataggio can open rrcd1 again.
        rss = rrcd1
        rss.Open("select * from DatiAzienda Order by ID", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rss.EOF Then
            rss.Close()
            Exit Sub
        End If
        ' Each payment key goes into its field, and its CondizioniPagamento description goes into
        ' the combo text, because the combo shows only descriptions.
        If IsNt(rss("IDPagamento").Value) = False Then
            C_Pagamento = rss("IDPagamento").Value
            DCPagamento2.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)

        End If
        If IsNt(rss("IdIncasso").Value) = False Then
            C_incasso = rss("IdIncasso").Value
            DCPagamento1.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_incasso)

        End If

        If IsNt(rss("IdentificativoCBI").Value) = False Then
            IdentificativoCBI.Text = rss("IdentificativoCBI").Value
        End If
        If IsNt(rss("EnteCBI").Value) = False Then
            EnteCBI.Text = rss("EnteCBI").Value
        End If
        If IsNt(rss("nome").Value) = False Then NomeSocietà.Text = rss("nome").Value
        If IsNt(rss("Via").Value) = False Then Indirizzo.Text = rss("Via").Value
        If IsNt(rss("città").Value) = False Then DataCombo1.Text = rss.Fields(3).Value

        If IsNt(rss("cap").Value) = False Then Cap.Text = rss("cap").Value

        ' With no stored country, C_Stato is reset to 0 and the country box is cleared. The other
        ' fields keep their current text when their column is empty.
        If IsNt(rss("IdStato").Value) = False Then
            C_Stato = rss("IdStato").Value
            DcStati.Text = CaricaValore("stati", "DescStato", "idstato", C_Stato)

        Else
            C_Stato = 0
            DcStati.Text = ""
        End If

        If IsNt(C_incasso) = False Then DCPagamento1.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_incasso)

        If IsNt(rss("Codicefiscale").Value) = False Then Codice_fiscale.Text = rss("Codicefiscale").Value
        If IsNt(rss("telefonoufficio").Value) = False Then telefonoufficio.Text = rss("telefonoufficio").Value
        If IsNt(rss("numerofax").Value) = False Then Numerofax.Text = rss("numerofax").Value
        If IsNt(rss("indirizzopostaelettronica").Value) = False Then Indirizzopostaelettronica.Text = rss("indirizzopostaelettronica").Value
        If IsNt(rss("sito").Value) = False Then Web.Text = rss("sito").Value
        If IsNt(rss("PartitaIva").Value) = False Then p_iva.Text = rss("PartitaIva").Value
        ' ModuloFattura is assigned directly to CheckState, so the stored number must be a valid
        ' CheckState value (0, 1 or 2).
        Check1.CheckState = rss("ModuloFattura").Value
        Call rss.Close()
        rss = Nothing
    End Sub

    Private Sub FrmDatiAzienda_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors from Back_Form are suppressed so closing the form always completes.
        On Error Resume Next

        Call Back_Form()

    End Sub
	Private Sub Indirizzo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Indirizzo.Enter
		With Indirizzo
			Call .Select(0, Len(.Text))
		End With
	End Sub
    ''' <summary>
    ''' Enter moves from the address to the town combo.
    ''' </summary>
    Private Sub Indirizzo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Indirizzo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DataCombo1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub IndirizzoPostaElettronica_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Indirizzopostaelettronica.Enter
        With Indirizzopostaelettronica
            Call .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter moves from the e-mail box to the web box.
    ''' </summary>
    Private Sub IndirizzoPostaElettronica_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Indirizzopostaelettronica.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Web.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub EnteCBI_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EnteCBI.Enter
        With EnteCBI
            Call .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter marks the key as handled, fills an empty CBI body field with the company name, moves
    ''' focus to the save button, and leaves before the character is passed back.
    ''' </summary>
    Private Sub EnteCBI_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EnteCBI.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(EnteCBI.Text) Then
                On Error Resume Next

                EnteCBI.Text = NomeSocietà.Text
            End If
            CmdCancel.Focus()
            Exit Sub
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub IdentificativoCBI_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdentificativoCBI.Enter
        With IdentificativoCBI
            Call .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter fills an empty CBI identifier with the company name and moves to EnteCBI. On Error
    ''' Resume Next lets a failed copy go without stopping the key handling.
    ''' </summary>
    Private Sub IdentificativoCBI_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IdentificativoCBI.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(IdentificativoCBI.Text) Then
                On Error Resume Next

                IdentificativoCBI.Text = NomeSocietà.Text
            End If
            EnteCBI.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Nomesocietà_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NomeSocietà.Enter
        With NomeSocietà
            Call .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter moves on only when a company name is present, so the chain cannot skip past an empty
    ''' name.
    ''' </summary>
    Private Sub Nomesocietà_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NomeSocietà.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And Not (IsNt(NomeSocietà.Text)) Then
            Indirizzo.Focus()
        Else
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub NumeroFax_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Numerofax.Enter
        With Numerofax
            Call .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter moves from the fax box to the e-mail box.
    ''' </summary>
    Private Sub NumeroFax_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Numerofax.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Indirizzopostaelettronica.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' When the VAT box is empty and the fiscal code is all numeric, the fiscal code is copied in.
    ''' A numeric code is treated as a VAT number, as in Codice_fiscale_Leave.
    ''' </summary>
    Private Sub P_iva_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles p_iva.Enter
        If (Not (IsNt((Codice_fiscale.Text))) And IsNt((p_iva.Text))) Then
            If IsNumeric(Codice_fiscale.Text) Then
                p_iva.Text = Codice_fiscale.Text
            End If
        End If
        With p_iva
            Call .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub P_iva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles p_iva.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            telefonoufficio.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An empty VAT box is skipped; otherwise the text is passed to ControllaPIva when the box is
    ''' left.
    ''' </summary>
    Private Sub P_iva_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles p_iva.Leave
        If p_iva.Text = "" Then Exit Sub
        Dim RisVerifica As Boolean
        Call ControllaPIva((p_iva.Text), RisVerifica)

    End Sub
    Private Sub StatoOProvincia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statooprovincia.Enter
        With statooprovincia
            Call .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab (character 9) moves focus from the province to the first payment combo.
    ''' </summary>
    Private Sub StatoOProvincia_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles statooprovincia.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DCPagamento1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub TelefonoUfficio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles telefonoufficio.Enter
        With telefonoufficio
            Call .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter moves from the office phone box to the fax box.
    ''' </summary>
    Private Sub TelefonoUfficio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles telefonoufficio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Numerofax.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Web_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Web.Enter
        With Web
            Call .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter moves from the web box into the CBI part of the chain.
    ''' </summary>
    Private Sub Web_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Web.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            IdentificativoCBI.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets label captions from Id_LinguaClient. "EN", "ES", "PO" and "FR" each have their own
    ''' texts, and any other value, empty included, gives the Italian texts. On Error Resume Next
    ''' lets the remaining labels still be set if one assignment fails.
    ''' </summary>
    Private Sub TraduciFormFrmDatiAzienda()
        On Error Resume Next

        ' Select Case
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Company Name"
                Label10.Text = "Collection mode"
                Label11.Text = "Kind of Invoice"
                Label12.Text = "Phone"
                Label13.Text = "Web"
                Label14.Text = "CBI identifier"
                Label15.Text = "Identification CBI"
                Label2.Text = "Address"
                Label21.Text = "General Information"
                Label23.Text = "Tax Code"
                Label24.Text = "VAT Number"
                Label3.Text = "ZIP Code"
                Label4.Text = "Town"
                Label5.Text = "Distr"
                Label6.Text = "Country"
                Label7.Text = "Terms of Payment"
                Label8.Text = "Fax number"
                Label9.Text = "E-Mail"
                lblLabels0.Text = "Print Invoice on Module"
            Case "ES"
                Label1.Text = "Nombre De La Empresa"
                Label10.Text = "Modo de colección"
                Label11.Text = "Tipo Factura"
                Label12.Text = "Teléfono"
                Label13.Text = "Web"
                Label14.Text = "identificador CBI"
                Label15.Text = "Cuerpo de identificación"
                Label2.Text = "Dirección"
                Label21.Text = "Información General"
                Label23.Text = "Código de impuestos"
                Label24.Text = "Número de IVA"
                Label3.Text = "C.A.P."
                Label4.Text = "Ciudad"
                Label5.Text = "Prov"
                Label6.Text = "Pays"
                Label7.Text = "Forma de pago"
                Label8.Text = "Número de fax"
                Label9.Text = "E-mail"
                lblLabels0.Text = "Imprimir factura en el módulo"
            Case "PO"
                Label1.Text = "Nome Da Empresa"
                Label10.Text = "Modo de coleta"
                Label11.Text = "Tipo de Fatura"
                Label12.Text = "Telefone"
                Label13.Text = "WEB"
                Label14.Text = "Identificador CBI"
                Label15.Text = "Órgão de Identificação"
                Label2.Text = "Endereço"
                Label21.Text = "Geral Dados da Empresa"
                Label23.Text = "Código de imposto"
                Label24.Text = "IVA"
                Label3.Text = "C.E.P."
                Label4.Text = "Cidade"
                Label5.Text = "Prov"
                Label6.Text = "Paìs"
                Label7.Text = "Forma de Pagamento"
                Label8.Text = "Número de fax"
                Label9.Text = "Correo electrónico"
                lblLabels0.Text = "Imprimir Fatura no Formulário Headed"

            Case "FR"
                Label1.Text = "Nom de l'entreprise"
                Label10.Text = "Mode de collecte"
                Label11.Text = "Type facture"
                Label12.Text = "Téléphone"
                Label13.Text = "WEB"
                Label14.Text = "Identifiant CBI"
                Label15.Text = "Organisme d'identification"
                Label2.Text = "Adresse"
                Label21.Text = "Compagnie Générale de données"
                Label23.Text = "Code général des impôts"
                Label24.Text = "Code Iva"
                Label3.Text = "CODE P."
                Label4.Text = "Ville"
                Label5.Text = "Prov"
                Label6.Text = "Pays"
                Label7.Text = "Modes de paie"
                Label8.Text = "Numéro de fax"
                Label9.Text = "E-mail"
                lblLabels0.Text = "Imprimer la Facture sur formulaire Headed"
            Case Else
                Label1.Text = "Nome società"
                Label10.Text = "Modalità Incasso"
                Label11.Text = "Tipo Fattura"
                Label12.Text = "Telefono"
                Label13.Text = "Web"
                Label14.Text = "Identificativo CBI"
                Label15.Text = "Ente Identificativo"
                Label2.Text = "Indirizzo"
                Label21.Text = "Dati Generali Azienda"
                Label23.Text = "Codice fiscale"
                Label24.Text = "Partita IVA"
                Label3.Text = "C.A.P."
                Label4.Text = "Città"
                Label5.Text = "Prov"
                Label6.Text = "Stato"
                Label7.Text = "Modalità Pagamento"
                Label8.Text = "Numero fax"
                Label9.Text = "Ind. E_Mail"
                lblLabels0.Text = "Stampa Fattura su Modulo Intestato"

        End Select
    End Sub
End Class
