' Records one VAT receipts entry (tipo "C") as a three-row double-entry posting. Event handlers
' move focus through the fields in a fixed order: account, project, branch, optional admin branch,
' receipt date, report date, counter account, description, reference, currency, amount, tax
' treatment and the post button. Each handler stores the chosen id in a form-level field such as
' C_Conto or C_Progetto. Command2_Click checks those fields and the date boxes, splits the gross
' amount into Iva and Imponibile, and calls Registra, which draws the register and transaction
' numbers and writes the rows inside one transaction. After a successful posting Azzera clears
' only the per-receipt fields, so the next entry reuses the same selections.
Option Strict Off
Option Explicit On
''' <summary>
''' The ids chosen in the combo boxes are kept in the Double fields below rather than read back from
''' the controls. Every check and every database write uses these fields, and the combo texts are
''' only refreshed from them through CaricaValore.
''' </summary>
Friend Class I_IvaCorrispettivi
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Administrative branch id. When UsaSedeAmm() is False the handlers copy C_Sede into it, so
    ''' idsedeamm and idsedecompetenza of the posted rows get the same value.
    ''' </summary>
    Dim C_SedeAmm As Double
    ''' <summary>
    ''' Account that receives the gross amount as a deposit in the first posted row. It is picked in
    ''' DCBItem, and the receipt date accepts Enter only after it is set.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' Counter account for the net part (Imponibile). It is written as a withdrawal in the second
    ''' row and picked in DCBitem1.
    ''' </summary>
    Dim C_ContoR As Double
    ''' <summary>
    ''' Currency id. It is set to 1001 at Load and whenever it is found empty, and Registra copies
    ''' the euro columns into the importo columns only for that id.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' Chosen project, written as idprogettorendiconto on every row. Ids above 10000001 make the
    ''' branch come from Sede_progetto instead of the user's choice.
    ''' </summary>
    Dim C_Progetto As Double
    ''' <summary>
    ''' Working copy of the amount text. It is handed to ControllaVirgola by reference and then
    ''' reformatted back into Eurodepositi.
    ''' </summary>
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' Branch of competence, written as idsedecompetenza. For projects above 10000001 it is
    ''' overwritten with Sede_progetto(C_Progetto).
    ''' </summary>
    Dim C_Sede As Double
    ''' <summary>
    ''' Tax treatment id. F_AliquotaIva and F_QuotaDetr turn it into the AlIva and Quota texts, and
    ''' it is stored as TraIva on the net row.
    ''' </summary>
    Dim C_traiva As Double
    ''' <summary>
    ''' VAT section, fixed to 1 at Load. It is used for the register number draw, the SezIva column
    ''' and the ivasezionale row updated by MemorizzaData.
    ''' </summary>
    Dim Sezionale_Iva As Double
    Dim Errore_Dati As Boolean
    ''' <summary>
    ''' Imponibile and Iva are computed in Command2_Click just before Registra and are read only
    ''' there, so they must be recomputed before every posting.
    ''' </summary>
    Dim Imponibile As Double
    Dim Iva As Double
    ''' <summary>
    ''' Nr_Contatore is the transaction number shared by the three rows. Nr_ContatoreI is the
    ''' register number written both as NumeroFattura and as NumerofatturaAcquisto.
    ''' </summary>
    Dim Nr_Contatore, Nr_ContatoreI As Double
    ''' <summary>
    ''' Prepares the form for the next receipt by clearing description, reference and amount. It
    ''' keeps accounts, project, branches, dates and tax treatment, and it does nothing while
    ''' ApriDbSede.Errore is True.
    ''' </summary>
    Private Sub Azzera()
        If ApriDbSede.Errore = True Then
            Exit Sub
        End If
        Errore_Dati = False
        Descrizione.Text = ""
        Ref_Nr.Text = ""
        ' The amount is reset to a zero text rather than emptied, so the box is never blank
        ' between entries.
        Eurodepositi.Text = "0,00"
    End Sub
    ''' <summary>
    ''' Validates in a fixed order. The first failing test moves focus to the offending control and
    ''' leaves; only when every test passes are the amounts split and Registra called. Some tests
    ''' show "Data Errata!" or "Scegli il conto!!!", while others only move focus without a message.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Errore_Dati = False
        If IsNothing.IsNt(Eurodepositi.Text) = True Then
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf IsNothing.IsNt(C_traiva) = True Then
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf IsNothing.IsNt(C_Progetto) = True Then
            DCProgetto.Focus()
            Errore_Dati = True
            Exit Sub
        ElseIf Not IsDate(DataCorrispettivo.Text) Or IsNothing.IsNt(DataCorrispettivo.Text) = True Then
            MsgBox("Data Errata! ")
            DataCorrispettivo.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf CDate(DataCorrispettivo.Text) < F_DataIvaDef(1, "C") Then
            MsgBox("Data Errata! ")
            DataCorrispettivo.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf Not IsDate(DataReport.Text) Or IsNothing.IsNt(DataReport.Text) = True Then
            MsgBox("Data Errata! ")
            DataReport.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf CDate(DataCorrispettivo.Text) < F_DataIvaUltima(1, "C") Then
            MsgBox("Data Errata! ")
            DataCorrispettivo.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf CDate(DataCorrispettivo.Text) <= LaDataDef() Then
            MsgBox("Data Errata! ")
            DataCorrispettivo.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf CDate(DataCorrispettivo.Text) <= LaDataDefProgetto(C_Progetto) Then
            MsgBox("Data Errata! ")
            DataCorrispettivo.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf IsNothing.IsNt(C_Conto) = True Then
            MsgBox("Scegli il conto!!!")
            DCBItem.Focus()
            Errore_Dati = True
            Exit Sub
        ElseIf IsNothing.IsNt(C_traiva) = True Then
            MsgBox("Scegli il conto!!!")
            DCTraiva.Focus()
            Errore_Dati = True
            Exit Sub
        ElseIf IsNothing.IsNt(C_ContoR) = True Then
            MsgBox("Scegli il conto!!!")
            DCBitem1.Focus()
            Errore_Dati = True
            Exit Sub
        ElseIf IsNothing.IsNt(C_Valuta) = True Then
            DCValute.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Errore_Dati = True
            Exit Sub
        ElseIf IsNothing.IsNt(Eurodepositi.Text) = True Or (IsNumeric(Eurodepositi.Text) = False) Then
            Eurodepositi.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Errore_Dati = True
            Exit Sub
        ElseIf IsNothing.IsNt(C_Sede) = True Then
            DCSede.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Errore_Dati = True
            Exit Sub
        ElseIf IsNothing.IsNt(C_SedeAmm) = True Then
            DCSedeAmm.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Errore_Dati = True
            Exit Sub
        ElseIf IsNothing.IsNt(C_ContoR) = True Then
            DCBitem1.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Errore_Dati = True
            Exit Sub
        ElseIf IsNothing.IsNt(Descrizione.Text) = True Then
            Descrizione.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Errore_Dati = True
            Exit Sub
        ElseIf Not IsDate(DataCorrispettivo.Text) Or IsNothing.IsNt(DataCorrispettivo.Text) = True Then
            MsgBox("Data Errata! ")
            DataCorrispettivo.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf Not IsDate(DataReport.Text) Or IsNothing.IsNt(DataReport.Text) = True Then
            MsgBox("Data Errata! ")
            DataReport.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        ElseIf ControllaDate(CDate(DataCorrispettivo.Text), CDate(DataReport.Text), C_Progetto, 0) = False Then
            MsgBox("Data Errata! ", MsgBoxStyle.Critical)
            DataCorrispettivo.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        Else
            ' Clears any error left by an earlier failed posting, so the test after Registra
            ' reflects only this attempt.
            ApriDbSede.Errore = False
            ' From here AlIva and Quota must hold numbers. They are filled at Load for the default
            ' treatment and when a tax treatment is committed or confirmed with Enter in DCTraiva.
            Errore_Dati = False
            ' Takes the taxable share of the gross amount. Example: gross 122, AlIva 22, Quota 100
            ' gives 122/(100+22)*100 = 100 and Iva = Round(100*22/100, 2) = 22. With Quota 50 the
            ' share is 122/122*50 = 50 and Iva = 11.
            Imponibile = CDbl((CDbl(Eurodepositi.Text) + 0) / (100.0# + CDbl(AlIva.Text) + 0)) * CDbl(Quota.Text + 0)
            Iva = Math.Round((Imponibile * (CDbl(AlIva.Text) + 0) / 100), 2)
            ' Imponibile is redefined as gross minus Iva, so Imponibile + Iva always equals the
            ' gross and the three rows balance. In the Quota 50 case the result is 122 - 11 = 111.
            Imponibile = CDbl(Eurodepositi.Text) + 0 - Iva
            Call Registra()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            ' Registra sets ApriDbSede.Errore when no register number is drawn or a write fails.
            ' The fields then stay filled so the user can correct and post again.
            If ApriDbSede.Errore = True Then
                Exit Sub
            End If
            ' After a successful posting the per-receipt fields are cleared and focus goes back to
            ' the first account, which starts the entry chain again.
            Call Azzera()
            Call Close_rrcd()
            DCBItem.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Calls Close_rrcd before closing the form; FormClosed then resets N_transizione and calls
    ''' Back_Form.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Call Close_rrcd()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Selects the whole text on entry so typing replaces it. The same pattern is repeated on every
    ''' input of the form.
    ''' </summary>
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter moves on to Ref_Nr only when a description exists; otherwise focus stays in the box.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If IsNothing.IsNt(Descrizione.Text) = False Then
                Ref_Nr.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' An empty date is prefilled with F_DataIvaUltima for Sezionale_Iva. Load sets Sezionale_Iva
    ''' to 1, so this uses the same section as the date checks.
    ''' </summary>
    Private Sub DataCorrispettivo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCorrispettivo.Enter
        If IsNothing.IsNt(DataCorrispettivo.Text) = True Then
            DataCorrispettivo.Text = F_DataIvaUltima(Sezionale_Iva, "C")
        End If
        With DataCorrispettivo
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub
    ''' <summary>
    ''' On Enter, requires C_Conto first and then normalises the typed date through Formatta_data;
    ''' esci False means the text could not be formatted, so it is reselected. A formatted date then
    ''' goes through the same register and closing-date tests as Command2_Click before DataReport is
    ''' enabled. The project closing date is tested only when a project is held.
    ''' </summary>
    Private Sub DataCorrispettivo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCorrispettivo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNothing.IsNt(C_Conto) = True Then
                Risposta = MsgBox("Scegli il conto dell'incasso", MsgBoxStyle.Critical)
                DCBItem.Focus()
            ElseIf IsNothing.IsNt(DataCorrispettivo.Text) = False Then
                Dim esci As Boolean
                Dim DataFormattata As String = DataCorrispettivo.Text
                Call Formatta_data(DataFormattata, esci)
                If esci = False Then
                    With DataCorrispettivo
                        .SelectionStart = 0
                        .SelectionLength = Len(.Text)
                    End With
                    DataCorrispettivo.Focus()
                Else
                    DataCorrispettivo.Text = DataFormattata
                    If CDate(DataCorrispettivo.Text) < F_DataIvaDef(1, "C") Then
                        MsgBox("Data Errata! ")
                        DataCorrispettivo.Focus()
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    ElseIf CDate(DataCorrispettivo.Text) < F_DataIvaUltima(1, "C") Then
                        MsgBox("Data Errata! ")
                        DataCorrispettivo.Focus()
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    ElseIf CDate(DataCorrispettivo.Text) <= LaDataDef() Then
                        MsgBox("Data Errata! ")
                        DataCorrispettivo.Focus()
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    ElseIf IsNothing.IsNt(C_Progetto) = False Then
                        If CDate(DataCorrispettivo.Text) <= LaDataDefProgetto(C_Progetto) Then
                            MsgBox("Data Errata! ")
                            DataCorrispettivo.Focus()
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                            Exit Sub
                        Else
                            DataReport.Enabled = True
                            DataReport.Focus()
                        End If
                    Else
                        DataReport.Enabled = True
                        DataReport.Focus()
                        Exit Sub
                    End If
                End If
            End If
        End If
        ' KeyAscii is written back to the event. Setting it to 0 earlier in the handler would mark
        ' the key as handled and swallow it; the same closing lines appear in the other KeyPress
        ' handlers.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Leaving the receipt date in any way enables DataReport, even after a failed check.
    ''' Command2_Click tests both dates again before posting.
    ''' </summary>
    Private Sub DataCorrispettivo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCorrispettivo.Leave
        DataReport.Enabled = True
    End Sub
    ''' <summary>
    ''' An empty report date defaults to the receipt date, so pressing Enter straight through gives
    ''' both fields the same value.
    ''' </summary>
    Private Sub DataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReport.Enter
        If IsNothing.IsNt(DataReport.Text) = True Then
            DataReport.Text = DataCorrispettivo.Text
        End If
        With DataReport
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab formats the report date and tests it together with the receipt date through
    ''' ControllaDate. A False from DataValiditaProgetto only shows a warning: focus still moves to
    ''' DCBitem1, and Command2_Click does not repeat that test.
    ''' </summary>
    Private Sub DataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' An empty report date is left as it is and the key passes through unchanged.
            If IsNothing.IsNt(DataReport.Text) = True Then
            Else
                Dim esci As Boolean
                Dim DataFormattata As String = DataReport.Text
                Call Formatta_data(DataFormattata, esci)
                If esci = False Then
                    With DataReport
                        .SelectionStart = 0
                        .SelectionLength = Len(.Text)
                    End With
                    DataReport.Focus()
                Else
                    DataReport.Text = DataFormattata
                    If Not IsDate(DataCorrispettivo.Text) Or IsNothing.IsNt(DataCorrispettivo.Text) = True Then
                        MsgBox("Data Errata! ")
                        DataCorrispettivo.Focus()
                        Errore_Dati = True
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    ElseIf Not IsDate(DataReport.Text) Or IsNothing.IsNt(DataReport.Text) = True Then
                        MsgBox("Data Errata! ")
                        DataReport.Focus()
                        Errore_Dati = True
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    ElseIf ControllaDate(CDate(DataCorrispettivo.Text), CDate(DataReport.Text), C_Progetto, 0) = False Then
                        MsgBox("Data Errata, it is preceding last  closure date  of period! ", MsgBoxStyle.Critical)
                        DataCorrispettivo.Focus()
                        Exit Sub
                    ElseIf DataValiditaProgetto(CDate(Me.DataReport.Text), C_Progetto) = False Then
                        MsgBox("Data Errata for eligibility periods! ", MsgBoxStyle.Critical)
                    End If
                    DCBitem1.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen project and reloads both branch lists through CaricaDcSedi, which also
    ''' resets the project and branch texts from the fields. The title is then read again from the
    ''' database before focus moves to DCSede.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCProgetto.SelectionChangeCommitted
        If DCProgetto.SelectedValue Is Nothing Then
            Exit Sub

        End If
        C_Progetto = CDbl(DCProgetto.SelectedValue)
        DCProgetto.Text = DCProgetto.GetItemText(DCProgetto.SelectedItem)
        If IsNothing.IsNt(C_Progetto) = False Then
            Call CaricaDcSedi()
            DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            DCSede.Enabled = True
            DCSede.Focus()
        End If
    End Sub
    ''' <summary>
    ''' An empty project defaults to 10000001 before the list is bound, so after Load the title
    ''' shown matches that id. Errors in the three CaricaValore lookups are passed over, and any
    ''' combo whose lookup fails keeps its previous text.
    ''' </summary>
    Private Sub CaricaDcProgetti()
        sql = "Select id,titolobreve from progetti order by titolobreve"
        If IsNothing.IsNt(C_Progetto) = True Then
            C_Progetto = 10000001
        End If
        CaricaCB(DCProgetto, sql, "TitoloBreve", "id")
        On Error Resume Next
        DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

    End Sub


    ''' <summary>
    ''' Both branch combos are bound to the same query, with the town as text and idsede as value.
    ''' Empty branch ids are set to 0 before the texts are looked up.
    ''' </summary>
    Private Sub CaricaDcSedi()

        If IsNothing.IsNt(C_Sede) = True Then
            C_Sede = 0
        End If
        If IsNothing.IsNt(C_SedeAmm) = True Then
            C_SedeAmm = 0
        End If
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB(DCSede, sql, "Città", "idsede")
        CaricaCB(DCSedeAmm, sql, "Città", "idsede")
        On Error Resume Next
        On Error Resume Next
        DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
    End Sub


    ''' <summary>
    ''' Here an empty project defaults to 0, not to the 10000001 used in CaricaDcProgetti.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCProgetto.Enter

        If IsNothing.IsNt(C_Progetto) = True Then
            C_Progetto = 0
        End If
        DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        With DCProgetto
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter moves on only when a project id is already held; typing a title alone never sets
    ''' C_Progetto.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If IsNothing.IsNt(C_Progetto) = False Then
                DCSede.Enabled = True
                DCSede.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Key code 119 (Keys.F8) without Shift filters the project list to titles that contain the
    ''' typed text. KeyData \ &amp;H10000 shifts the modifier flags down, so bit 1 is Shift.
    ''' Example: typing scuola and pressing F8 binds titles matching '%scuola%' after
    ''' Controlla_Likestringa processes the text.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = 119 And (Shift And 1) = 0 Then
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo Continua
            End If
            sql = sql & vbCrLf & " and "
Continua:
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DCProgetto.Text) & "%' "

            sql = sql & vbCrLf & "  order by titolobreve"


            CaricaCB(DCProgetto, sql, "TitoloBreve", "id")

            ' After the list is rebound, the combo text goes back to the stored project's title
            ' rather than the filter text.
            On Error Resume Next
            DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With DCProgetto
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Projects above 10000001 take their branch from Sede_progetto and give DCSede a different
    ''' background colour. Focus then goes to DCSedeAmm, or, when no admin branch is used, the
    ''' branch is copied into C_SedeAmm and focus goes to DCBItem. Other projects fall back to
    ''' Id_SedeGlobale when no branch is held.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCProgetto.Leave
        If IsNothing.IsNt(C_Progetto) = False Then
            If C_Progetto > 10000001 Then
                C_Sede = Sede_progetto(C_Progetto)
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                If UsaSedeAmm() = True Then
                    DCSedeAmm.Focus()
                Else
                    C_SedeAmm = C_Sede
                    DCBItem.Focus()
                End If
                Exit Sub
            Else
                If IsNothing.IsNt(C_Sede) = True Then
                    C_Sede = Id_SedeGlobale
                End If
                DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)

                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            End If
        End If
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub
    ''' <summary>
    ''' Picking a branch copies it into C_SedeAmm when UsaSedeAmm() is False, which keeps the two
    ''' branch columns equal.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then
            Exit Sub

        End If
        C_Sede = CDbl(DCSede.SelectedValue)
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        If IsNothing.IsNt(C_Sede) = False Then
            If UsaSedeAmm() = True Then
                DCSedeAmm.Focus()
            Else
                C_SedeAmm = C_Sede
                DataCorrispettivo.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Repeats the project test of DcProgetto_Leave and also disables DCSede for projects above
    ''' 10000001, so their branch cannot be changed by hand. Any other project enables the combo
    ''' again.
    ''' </summary>
    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        If IsNothing.IsNt(C_Sede) = True Then
            C_Sede = 0
        End If
        If IsNothing.IsNt(C_Progetto) = False Then
            If C_Progetto > 10000001 Then
                C_Sede = Sede_progetto(C_Progetto)
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                DCSede.Enabled = False
                If UsaSedeAmm() = True Then
                    DCSedeAmm.Focus()
                Else
                    C_SedeAmm = C_Sede
                    DCBItem.Focus()
                End If
                Exit Sub
            Else
                If IsNothing.IsNt(C_Sede) = True Then
                    C_Sede = Id_SedeGlobale
                End If
                DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                DCSede.Enabled = True
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            End If
        End If
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        With DCSede
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter only confirms the branch already held in C_Sede; typed text is not turned into an id.
    ''' </summary>
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNothing.IsNt(C_Sede) = False Then

                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                If UsaSedeAmm() = True Then
                    DCSedeAmm.Focus()
                Else
                    C_SedeAmm = C_Sede
                    DataCorrispettivo.Focus()
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' The admin branch is set only through this combo; focus then goes to the receipt date.
    ''' </summary>
    Private Sub DCSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSedeAmm.SelectionChangeCommitted
        If DCSedeAmm.SelectedValue Is Nothing Then
            Exit Sub

        End If
        C_SedeAmm = CDbl(DCSedeAmm.SelectedValue)
        DCSedeAmm.Text = DCSedeAmm.GetItemText(DCSedeAmm.SelectedItem)
        If IsNothing.IsNt(C_SedeAmm) = False Then
            DataCorrispettivo.Focus()
        End If
    End Sub
    ''' <summary>
    ''' An empty admin branch defaults to Id_SedeGlobale rather than to the 0 used in CaricaDcSedi.
    ''' </summary>
    Private Sub DCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSedeAmm.Enter
        If IsNothing.IsNt(C_SedeAmm) = True Then
            C_SedeAmm = Id_SedeGlobale
        End If
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
        With DCSedeAmm
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Keys.Enter has the value 13, so this test matches the Enter tests written as 13 in the
        ' other handlers.
        If KeyAscii = Keys.Enter Then
            If IsNothing.IsNt(C_SedeAmm) = False Then
                DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
                DataCorrispettivo.Focus()
            End If
        End If
    End Sub
    Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
        With Eurodepositi
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab accepts only numeric, non-empty text. The text goes through ControllaVirgola
    ''' and is shown by FormatNumber with two decimals in the current culture, so 122 gets two zero
    ''' decimals, before focus moves to DCTraiva.
    ''' </summary>
    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(Eurodepositi.Text) = False Or IsNothing.IsNt(Eurodepositi.Text) = True Then
                With Eurodepositi
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
                Eurodepositi.Focus()
            Else
                ImportoConVirgola = Eurodepositi.Text
                Call ControllaVirgola(ImportoConVirgola)
                Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                DCTraiva.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The call order matters. CaricaDcBItem1 and CaricaDcBItem each reset both account texts,
    ''' CaricaDcProgetti sets the default project before CaricaDcSedi looks it up, and
    ''' CaricaDcTraiva runs before its treatment default is replaced below.
    ''' </summary>
    Private Sub I_IvaCorrispettivi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call TraduciFormI_IvaCorrispettivi()
        Call CaricaDcBItem1()
        Call CaricaDcBItem()
        Call CaricaDcProgetti()
        Call CaricaDcSedi()
        Call CaricaDcValute()
        Call CaricaDcTraiva()
        On Error Resume Next
        Sezionale_Iva = 1
        ' This default replaces the one set in CaricaDcTraiva. DCTraiva shows the matching
        ' description only once it is entered; AlIva and Quota are filled here for this default.
        C_traiva = F_TraivaCorr()
        AlIva.Text = FormatNumber(F_AliquotaIva(C_traiva), 2)
        Quota.Text = FormatNumber(F_QuotaDetr(C_traiva), 2)
        ' The currency is forced to 1001 here whatever CaricaDcValute chose.
        C_Valuta = 1001
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        ' Without an admin branch the combo and its label are hidden, and the branch handlers copy
        ' C_Sede into C_SedeAmm instead.
        If UsaSedeAmm() = False Then
            DCSedeAmm.Visible = False
            Label5.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The query selects only id 1001, so the list holds at most that one currency.
    ''' </summary>
    Private Sub CaricaDcValute()

        If IsNothing.IsNt(C_Valuta) = True Then
            C_Valuta = 1001
        End If
        sql = "select ID, descrizione from Valute where id = 1001 order by descrizione"
        CaricaCB(DCValute, sql, "Descrizione", "ID")
        On Error Resume Next
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
    End Sub
    ''' <summary>
    ''' Picking a currency sends focus to the amount, following the entry chain.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then
            Exit Sub

        End If
        C_Valuta = CDbl(DCValute.SelectedValue)
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        If IsNothing.IsNt(C_Valuta) = False Then
            Eurodepositi.Focus()
        End If
    End Sub
    ''' <summary>
    ''' An empty currency falls back to 1001 before its description is shown.
    ''' </summary>
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        If IsNothing.IsNt(C_Valuta) = True Then
            C_Valuta = 1001
        End If
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DCValute
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNothing.IsNt(C_Valuta) = False Then
                DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                Eurodepositi.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the list for the receiving account. Option11 shows name then code and Option10 shows
    ''' code then name, each ordered by what it displays. Both filter on project 10000001, no link
    ''' in tipoanagrafica, contoreport not ending in .0, idmastro 3 and idgruppi starting with C. If
    ''' neither option is checked, sql keeps its last text.
    ''' </summary>
    Private Sub CaricaDcBItem()

        If IsNothing.IsNt(C_Conto) = True Then
            C_Conto = 0
        End If
        If Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and  (idmastro = 3 and idgruppi like 'C%')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =   10000001"
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and  (idmastro = 3)"
            sql = sql & vbCrLf & " and  (idmastro = 3 and idgruppi like 'C%')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        End If
        ' Errors from binding and from the lookups are passed over. Both account texts are then
        ' refreshed from C_Conto and C_ContoR.
        On Error Resume Next
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        DCBitem1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoR)
    End Sub
    ''' <summary>
    ''' Builds the counter-account list with the same filters and display options as CaricaDcBItem,
    ''' except that it uses idmastro = 1 and has no idgruppi test.
    ''' </summary>
    Private Sub CaricaDcBItem1()

        On Error Resume Next
        If IsNothing.IsNt(C_ContoR) = True Then
            C_ContoR = 0
        End If
        If Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and  (idmastro = 1 )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            sql = sql & vbCrLf & " 10000001"
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and  (idmastro = 1 )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        End If
        CaricaCB(DCBitem1, sql, "NomeConto", "idconto")
        On Error Resume Next
        DCBitem1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoR)
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
    End Sub
    ''' <summary>
    ''' Stores the receiving account and moves on to the project.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub

        End If
        C_Conto = CDbl(DCBItem.SelectedValue)
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        If IsNothing.IsNt(C_Conto) = False Then
            DCProgetto.Focus()
        End If
    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        If IsNothing.IsNt(C_Conto) = True Then
            C_Conto = 0
        End If
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        With DCBItem
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter moves on only when an account id is already held.
    ''' </summary>
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If IsNothing.IsNt(C_Conto) = False Then
                DCProgetto.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the counter account and moves on to the description.
    ''' </summary>
    Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCBitem1.SelectionChangeCommitted
        If DCBitem1.SelectedValue Is Nothing Then
            Exit Sub

        End If
        C_ContoR = CDbl(DCBitem1.SelectedValue)
        DCBitem1.Text = DCBitem1.GetItemText(DCBitem1.SelectedItem)
        If IsNothing.IsNt(C_ContoR) = False Then
            Descrizione.Focus()
        End If
    End Sub
    Private Sub DCBItem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBitem1.Enter
        If IsNothing.IsNt(C_ContoR) = True Then
            C_ContoR = 0
        End If
        DCBitem1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoR)
        With DCBitem1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DCBItem1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBitem1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If IsNothing.IsNt(C_ContoR) = False Then
                Descrizione.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Errors are passed over while N_transizione is reset and Back_Form is called.
    ''' </summary>
    Private Sub I_IvaCorrispettivi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        N_transizione = 0
        Call Back_Form()
    End Sub
    ''' <summary>
    ''' Unchecks the other option and rebuilds only DCBItem, so DCBitem1 keeps the order it received
    ''' at Load.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Call CaricaDcBItem()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of Option10: it unchecks Option10 and rebuilds only DCBItem.
    ''' </summary>
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Call CaricaDcBItem()
        End If
    End Sub
    Private Sub Ref_Nr_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Ref_Nr.Enter
        With Ref_Nr
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab cuts the reference to its first 50 characters, so 55 typed characters keep 50,
    ''' then moves focus to the currency.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Len(Ref_Nr.Text) > 50 Then

                Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)


            End If

            DCValute.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Lists the tax treatments except idautonumber 1 and any whose sigla starts with IV, ordered
    ''' by type, article, rate and deduction. An empty C_traiva defaults to Id_TraIvaStandard(),
    ''' although Load replaces that value.
    ''' </summary>
    Private Sub CaricaDcTraiva()

        If IsNothing.IsNt(C_traiva) = True Then
            C_traiva = Id_TraIvaStandard()

        End If

        sql = "SELECT *"
        sql = sql & vbCrLf & " From IvaTrattamento"
        sql = sql & vbCrLf & " where idautonumber > 1 and not sigla like 'IV%'"
        sql = sql & vbCrLf & " ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
        CaricaCB(DCTraiva, sql, "Descrizione", "IDAutonumber")

        On Error Resume Next
        DCTraiva.Text = CaricaValore("IvaTrattamento", "descrizione", "idautonumber", C_traiva)

    End Sub

    ''' <summary>
    ''' Picking a treatment refreshes AlIva and Quota, which Command2_Click reads for the split, and
    ''' then moves focus to the post button.
    ''' </summary>
    Private Sub DCTraiva_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCTraiva.SelectionChangeCommitted
        If DCTraiva.SelectedValue Is Nothing Then
            Exit Sub

        End If
        C_traiva = CDbl(DCTraiva.SelectedValue)
        DCTraiva.Text = DCTraiva.GetItemText(DCTraiva.SelectedItem)
        If IsNothing.IsNt(C_traiva) = False Then
            AlIva.Text = FormatNumber(F_AliquotaIva(C_traiva), 2)
            Quota.Text = FormatNumber(F_QuotaDetr(C_traiva), 2)
            Command2.Focus()
        End If

    End Sub

    ''' <summary>
    ''' An empty treatment defaults to 2 here, which differs from the defaults in CaricaDcTraiva and
    ''' Load.
    ''' </summary>
    Private Sub DCTraiva_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCTraiva.Enter
        If IsNothing.IsNt(C_traiva) = True Then
            C_traiva = 2
        End If
        DCTraiva.Text = CaricaValore("IvaTrattamento", "descrizione", "idautonumber", C_traiva)
        With DCTraiva
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter confirms the treatment already held, reading its description again and recomputing
    ''' AlIva and Quota. This is the path taken when the user keeps the default without picking from
    ''' the list.
    ''' </summary>
    Private Sub DCTraiva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCTraiva.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNothing.IsNt(C_traiva) = False Then
                DCTraiva.Text = CaricaValore("IvaTrattamento", "descrizione", "idautonumber", C_traiva)
                AlIva.Text = FormatNumber(F_AliquotaIva(C_traiva), 2)
                Quota.Text = FormatNumber(F_QuotaDetr(C_traiva), 2)
                Command2.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Writes the receipt date into UltimaDataCorrispettiviV of the ivasezionale row for
    ''' Sezionale_Iva through cn, so it shares the transaction Registra opened. An empty date writes
    ''' nothing, and when no row matches the field is not set.
    ''' </summary>
    Private Sub MemorizzaData()
        If IsNothing.IsNt(DataCorrispettivo.Text) = True Then
            Exit Sub
        End If
        sql = " select * from ivasezionale where id = " & Sezionale_Iva
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                .Fields("UltimaDataCorrispettiviV").Value = DataCorrispettivo.Text
            End If
            .Update()
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Posts three rows under one transaction number: the gross amount as a deposit on C_Conto,
    ''' Imponibile as a withdrawal on C_ContoR, and Iva as a withdrawal on the account from
    ''' F_ContoIva("C"). With 122 gross and 22 VAT, the deposit of 122 equals the withdrawals of 100
    ''' + 22. The rows share the register number, dates, project, branches and description.
    ''' </summary>
    Private Sub Registra()
        ' Errors while drawing the numbers are passed over and the next statement runs. Errors
        ' while writing the rows, including those raised inside MemorizzaData, undo the posting.
        On Error Resume Next
        ' Draws the next receipts-register number for section Sezionale_Iva. Without one (no such
        ' section) no row is written: Errore tells the caller the receipt was not registered.
        Call AggiornaProgressivoIva(Sezionale_Iva, "C", Nr_ContatoreI)
        If IsNothing.IsNt(Nr_ContatoreI) = True Then
            ApriDbSede.Errore = True
            MsgBox("Numero IVA non assegnato: controllare sezionale e tipo IVA")
            Exit Sub
        End If
' The transaction number draw is repeated until Nr_Contatore holds a value.
Salta:
        Call AggiornaProgressivoPrimaNotaserie(Nr_Contatore)
        If IsNothing.IsNt(Nr_Contatore) = True Then GoTo Salta
        Call Close_rrcd()
        ' From here any error jumps to ErrRegistra, which rolls back every row added since
        ' BeginTrans.
        On Error GoTo ErrRegistra
        cn.BeginTrans()
        ' Rows are only appended through this updatable recordset; the filter on idtransazione = 0
        ' is not used to read existing rows.
        rrcd1.Open("select * from partitadoppia where idtransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.AddNew()
        With rrcd1
            .Fields("numerotransazione").Value = Nr_Contatore
            .Fields("idsede").Value = Id_SedeGlobale

            .Fields("idconto").Value = C_Conto
            ' IdGruppo and idprogetto are derived from the account through Conto_Collegato and
            ' Progetto_Collegato, while idprogettorendiconto keeps the project chosen on the form.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            .Fields("idpagamento").Value = 0
            .Fields("dataTransazione").Value = DataCorrispettivo.Text
            .Fields("DataReport").Value = DataReport.Text
            .Fields("IdValuta").Value = C_Valuta
            ' The description is cut to its first 60 characters and then trimmed.
            .Fields("Description").Value = Trim(Microsoft.VisualBasic.Left(Descrizione.Text, 60))
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Eurodepositi.Text
            .Fields("europrelievi").Value = 0
            .Fields("idprogettorendiconto").Value = C_Progetto
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idsedecompetenza").Value = C_Sede
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("QuotaDeduzione").Value = 0
            .Fields("Aliquota").Value = 0
            ' The gross row carries TraIva 1 with zero rate and zero deduction; the chosen
            ' treatment, rate and deduction go on the net and VAT rows.
            .Fields("TraIva").Value = 1
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("definito").Value = 0
            .Fields("SezIva").Value = Sezionale_Iva
            .Fields("NumeroFattura").Value = Nr_ContatoreI
            .Fields("tipoiva").Value = "C"
            .Fields("DataFattura").Value = DataCorrispettivo.Text
            .Fields("NumerofatturaAcquisto").Value = Nr_ContatoreI
            .Fields("TassoCambio").Value = 1
            ' Normalises signs: a negative amount moves to the opposite column as a positive
            ' value. For example, eurodepositi -50 becomes europrelievi 50 with eurodepositi 0.
            ' The same four tests are repeated for each row.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
        End With
        rrcd1.Fields("DValuta").Value = 0
        rrcd1.Fields("AValuta").Value = 0
        ' For currency 1001 the importo columns copy the euro columns; for any other id they stay
        ' 0. DValuta and AValuta end as 0 in both cases, since each is multiplied by 0.
        If rrcd1.Fields("IdValuta").Value = 1001 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
        End If
        rrcd1.Fields("DValuta").Value = rrcd1.Fields("importodepositi").Value * 0
        rrcd1.Fields("AValuta").Value = rrcd1.Fields("importoprelievi").Value * 0

        rrcd1.Update()
        rrcd1.AddNew()
        With rrcd1
            .Fields("numerotransazione").Value = Nr_Contatore
            .Fields("idsede").Value = Id_SedeGlobale

            .Fields("idconto").Value = C_ContoR
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            .Fields("dataTransazione").Value = DataCorrispettivo.Text
            .Fields("DataReport").Value = DataReport.Text
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Description").Value = Trim(Microsoft.VisualBasic.Left(Descrizione.Text, 60))
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' The net amount is posted as a withdrawal; a negative Imponibile is moved into
            ' eurodepositi by the sign tests below.
            .Fields("europrelievi").Value = Imponibile
            .Fields("idprogettorendiconto").Value = C_Progetto
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idsedecompetenza").Value = C_Sede
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            ' AlIva and Quota are written from their display texts, as formatted to two decimals
            ' by FormatNumber.
            .Fields("QuotaDeduzione").Value = Quota.Text
            .Fields("Aliquota").Value = AlIva.Text
            ' Only this row records the treatment chosen on the form.
            .Fields("TraIva").Value = C_traiva
            .Fields("SezIva").Value = Sezionale_Iva
            .Fields("NumeroFattura").Value = Nr_ContatoreI
            .Fields("tipoiva").Value = "C"
            .Fields("DataFattura").Value = DataCorrispettivo.Text
            .Fields("NumerofatturaAcquisto").Value = Nr_ContatoreI
            .Fields("TassoCambio").Value = 1
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("definito").Value = 0
            .Fields("idpagamento").Value = 0


        End With
        rrcd1.Fields("DValuta").Value = 0
        rrcd1.Fields("AValuta").Value = 0
        If rrcd1.Fields("IdValuta").Value = 1001 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
        End If
        rrcd1.Fields("DValuta").Value = rrcd1.Fields("importodepositi").Value * 0
        rrcd1.Fields("AValuta").Value = rrcd1.Fields("importoprelievi").Value * 0
        rrcd1.Update()

        rrcd1.AddNew()
        With rrcd1
            .Fields("numerotransazione").Value = Nr_Contatore
            .Fields("idsede").Value = Id_SedeGlobale

            ' The VAT row uses the account given by F_ContoIva("C") and takes TraIva from
            ' Tipo_Iva() rather than from C_traiva.
            .Fields("idconto").Value = F_ContoIva("C")
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            .Fields("dataTransazione").Value = DataCorrispettivo.Text
            .Fields("DataReport").Value = DataReport.Text
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Description").Value = Trim(Microsoft.VisualBasic.Left(Descrizione.Text, 60))
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' Iva is posted as a withdrawal, so the withdrawals on the net and VAT rows add up to
            ' the gross deposit of the first row.
            .Fields("europrelievi").Value = Iva
            .Fields("idprogettorendiconto").Value = C_Progetto
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idsedecompetenza").Value = C_Sede
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("idpagamento").Value = 0
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("QuotaDeduzione").Value = Quota.Text
            .Fields("Aliquota").Value = AlIva.Text
            .Fields("TraIva").Value = Tipo_Iva()
            .Fields("SezIva").Value = Sezionale_Iva
            .Fields("NumeroFattura").Value = Nr_ContatoreI
            .Fields("tipoiva").Value = "C"
            .Fields("DataFattura").Value = DataCorrispettivo.Text
            .Fields("NumerofatturaAcquisto").Value = Nr_ContatoreI
            .Fields("TassoCambio").Value = 1
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("definito").Value = 0

        End With
        rrcd1.Fields("DValuta").Value = 0
        rrcd1.Fields("AValuta").Value = 0
        If rrcd1.Fields("IdValuta").Value = 1001 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
        End If
        rrcd1.Fields("DValuta").Value = rrcd1.Fields("importodepositi").Value * 0
        rrcd1.Fields("AValuta").Value = rrcd1.Fields("importoprelievi").Value * 0

        rrcd1.Update()
        Call Close_rrcd()

        ' MemorizzaData runs before CommitTrans, so the section's last date is saved only together
        ' with the three rows.
        Call MemorizzaData()
        cn.CommitTrans()
        Exit Sub
' Setting Errore makes Command2_Click skip Azzera, so the entered values survive for another
' attempt.
ErrRegistra:
        ApriDbSede.Errore = True
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' An error inside the handler would not be trapped, so the undo runs after Resume.
        Resume Annulla
Annulla:
        On Error Resume Next
        ' CancelUpdate discards a row still pending from AddNew before the rollback. Errors are
        ' passed over here so that RollbackTrans and Close_rrcd still run.
        rrcd1.CancelUpdate()
        cn.RollbackTrans()
        Call Close_rrcd()

    End Sub

    ''' <summary>
    ''' Sets the label captions by Id_LinguaClient: EN, ES, PO and FR have their own texts, and any
    ''' other value gets the Case Else texts. Errors are passed over, so one failing assignment does
    ''' not stop the rest.
    ''' </summary>
    Private Sub TraduciFormI_IvaCorrispettivi()
        On Error Resume Next
        'Select Case Case per le traduzioni
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Account"
                Label11.Text = "Total"

                Label12.Text = "Description"
                Label13.Text = "Ref. Nr."
                Label2.Text = "Currency"
                Label22.Text = "Branch"
                Label24.Text = "A---->Z"
                Label25.Text = "Digits - B.Items"
                Label3.Text = "Tax treatment"
                Label36.Text = "VAT - Corrispettivi"
                Label37.Text = "Report Date"
                Label38.Text = "Project"

                Label4.Text = "Date"
                Label5.Text = "Field"
                Label6.Text = "Taxable %"
                Label7.Text = "VAT rate"

                Label9.Text = "Budget Item"
            Case "ES"
                Label1.Text = "Cuenta"
                Label11.Text = "Monto Global"

                Label12.Text = "Descripción"
                Label13.Text = "Ref. Nº."
                Label2.Text = "Moneda"
                Label22.Text = "Rama"
                Label24.Text = "A---->Z"
                Label25.Text = "Dígitos - B.Itens"
                Label3.Text = "Tratamiento fiscal"
                Label36.Text = "IVA - Tarifas"
                Label37.Text = "Informe Fecha"
                Label38.Text = "Proyecto"

                Label4.Text = "Fecha"
                Label5.Text = "Rama Adm"
                Label6.Text = "Imponible%"
                Label7.Text = "Tipo de IVA"

                Label9.Text = "Itens de orçamento"
            Case "PO"

                Label1.Text = "Conta"
                Label11.Text = "Total"

                Label12.Text = "Descrição"
                Label13.Text = "Ref. Nº"
                Label2.Text = "Moeda"


                Label22.Text = "Filial"
                Label24.Text = "A---->Z"
                Label25.Text = "Dígitos - B.Artículos"
                Label3.Text = "Tratamento fiscal"
                Label36.Text = "IVA - Tarifas"
                Label37.Text = "Data do relatório"
                Label38.Text = "Projeto"

                Label4.Text = "Data"
                Label5.Text = "Filial debitado"
                Label6.Text = "Tributável%"
                Label7.Text = "Taxa do IVA"

                Label9.Text = "Artículos presupuestarios"

            Case "FR"
                Label1.Text = "Compte"
                Label11.Text = "Total"

                Label12.Text = "Description"
                Label13.Text = "Réf. N°"
                Label2.Text = "Devise"
                Label22.Text = "Branche"
                Label24.Text = "A---->Z"
                Label25.Text = "Chiffres - B.Items"
                Label3.Text = "Traitement fiscal"
                Label36.Text = "TVA - Honoraires"
                Label37.Text = "Date du rapport"
                Label38.Text = "Projet"

                Label4.Text = "Date"
                Label5.Text = "Branche Adm"
                Label6.Text = "Imposable%"
                Label7.Text = "Taux de TVA"

                Label9.Text = "Postes budgétaires"
            ' The Case Else texts are also the ones used when Id_LinguaClient is empty.
            Case Else
                Label1.Text = "Conto"
                Label11.Text = "Totale"

                Label12.Text = "Descrizione"
                Label13.Text = "Ref. Nr."
                Label2.Text = "Valuta"
                Label22.Text = "Sede"
                Label24.Text = "A---->Z"
                Label25.Text = "Digit B.Items"
                Label3.Text = "Trattamento Iva"
                Label36.Text = "Iva - Corrispettivi"
                Label37.Text = "Data report"
                Label38.Text = "Progetto"

                Label4.Text = "Data"
                Label5.Text = "Sede Amm"
                Label6.Text = "Imponibile %"
                Label7.Text = "Aliquota Iva"

                Label9.Text = "Budget Item"
        End Select

    End Sub

End Class
