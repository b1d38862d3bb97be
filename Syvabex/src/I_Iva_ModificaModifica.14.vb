' Drives an invoice-editing form for VAT records. On load it fills the lookup combo boxes from the
' database, sets the counterparty label from the VAT type in tipoiva and resets the form for
' input. The deposit and withdrawal amount boxes steer each other: a non-zero value in one clears
' the other and moves focus on, and the Enter key walks the cursor through the fields in a fixed
' order. Module-level state such as rrcd0, TblInput, C_Contatto, N_transizione and NomeTemp links
' the handlers; rrcd0 is opened and closed within each method that uses it, and Visualizza reloads
' one row of the per-PC temp table named in Load.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads the ivasezionale row for Sezionale_Iva and raises its last purchase date (types A, AR)
    ''' or last sales date (V, VR, VD) to Data.Text only when the entered date is later. For
    ''' example, with 31/03 stored, 15/04 is written but 10/03 leaves the row unchanged; any other
    ''' tipoiva writes nothing. On Error Resume Next means the final Close and Focus still run when
    ''' an earlier step fails.
    ''' </summary>
    Private Sub MemorizzaData()
        On Error Resume Next
        TblInput = " select * from ivasezionale where id = " & Sezionale_Iva
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            rrcd0.MoveFirst()
            If tipoiva = "A" Or tipoiva = "AR" Then
                If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDataAcquisti").Value) Then
                    rrcd0.Fields("UltimaDataAcquisti").Value = Data.Text
                    rrcd0.Update()
                End If
            Else
                If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
                    If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDatavendite").Value) Then
                        rrcd0.Fields("UltimaDatavendite").Value = Data.Text
                        rrcd0.Update()
                    End If
                End If
            End If
        End If
        ' The same rrcd0 is opened by other methods of this form, so it is closed here before they
        ' reuse it.
        rrcd0.Close()
        Data.Focus()
    End Sub
    ''' <summary>
    ''' Clears the form, zeroes the current transaction and invoice identifiers so a later open does
    ''' not inherit them, closes recordsets through Close_rrcd and calls Back_Form last; errors in
    ''' any step are skipped.
    ''' </summary>
    Private Sub I_Iva_ModificaModifica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Azzera()
        N_transizione = 0
        C_fattura = 0
        Close_rrcd()
        Back_Form()
    End Sub
    ''' <summary>
    ''' The combo boxes are filled before any error suppression is set, so a failing query here
    ''' raises; from the first On Error Resume Next onward, failures in the header display, label
    ''' setup and reset are skipped.
    ''' </summary>
    Private Sub I_Iva_ModificaModifica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormI_Iva_ModificaModifica()

        ' Temp table names carry the machine name, so each PC works on its own TempLgg and
        ' TotaliIva tables; Visualizza reads rows from NomeTemp.
        Stringa = "TempLgg" & NomePc
        NomeTemp = Stringa
        NomeTempTotali = "TotaliIva" & NomePc
        TblInput = "SELECT IdAutoNumber, Sigla, Tipo, Articolo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione"
        TblInput = TblInput & " From IvaTrattamento"
        TblInput = TblInput & " ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
        CaricaCB(DCIvaTrattamento, TblInput, "descrizione", "IdAutoNumber")
        CaricaCB(ComboBox1, "SELECT Idpagamento, Descrizione From condizionipagamento ORDER BY  Descrizione", "descrizione", "idpagamento")
        CaricaCBValute(DataCombo3)
        'DCprog
        CaricaCB(DcProgetto, "SELECT ID, titolobreve From progetti ORDER BY titolobreve", "TitoloBreve", "id")
        CaricaDcBitem()
        ' Each section is shown as the first two characters of its id, a space and its
        ' description, so id 12 described as Vendite displays as "12 Vendite" while the bound
        ' value stays the id.
        CaricaCB(DCSezionale, "SELECT IvaSezionale.ID,  LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione From IvaSezionale  ORDER BY ivasezionale.id", "descrizione", "id")
        ' The exchange rate starts at 1, shown with six decimal places.
        TassoCambio.Text = FormatNumber(1, 6)
        ' Contacts are shown as company name plus badge, so two contacts of the same company are
        ' told apart by their badge.
        CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
        CaricaCB(DcBadge, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta From contatti ORDER BY NomeSocietà + ' ' + Badge", "NomeSocieta", "idcontatto")
        'DCprog
        CaricaCB(DcProgetto, "SELECT ID,TitoloBreve From progetti ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next
        Visualizza_Intestazione()

        ' Label5 names the counterparty: Supplier/Fornitore for purchase types A and AR,
        ' Client/Cliente for sales types V, VR and VD, in English only when Id_LinguaClient is EN.
        ' Any other tipoiva leaves the label as it was.
        If tipoiva = "A" Then
            If Id_LinguaClient = "EN" Then
                Label5.Text = "Supplier"
            Else
                Label5.Text = "Fornitore"
            End If
        Else
            If tipoiva = "AR" Then
                If Id_LinguaClient = "EN" Then
                    Label5.Text = "Supplier"
                Else
                    Label5.Text = "Fornitore"
                End If
            Else
                If tipoiva = "V" Then
                    If Id_LinguaClient = "EN" Then
                        Label5.Text = "Client"
                    Else
                        Label5.Text = "Cliente"
                    End If
                Else
                    If tipoiva = "VR" Then
                        If Id_LinguaClient = "EN" Then
                            Label5.Text = "Client"
                        Else
                            Label5.Text = "Cliente"
                        End If
                    Else
                        If tipoiva = "VD" Then
                            If Id_LinguaClient = "EN" Then
                                Label5.Text = "Client"
                            Else
                                Label5.Text = "Cliente"
                            End If
                        End If
                    End If
                End If
            End If
        End If

        On Error Resume Next
        Prepara_inserimento()

        Frame2.Enabled = True
        CalcolaContropartite()
        CalcolaTotaliPCP()
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' When IsNt holds for the deposit box, it is prefilled from saldo: a balance of -150 becomes
    ''' 150 formatted to two decimals, while a positive balance is copied as saldo's text unchanged.
    ''' The text is then selected so typing replaces it.
    ''' </summary>
    Private Sub Importodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Enter
        If IsNt(ImportoDepositi.Text) Then
            If CDbl(saldo.Text) < 0 Then
                ImportoDepositi.Text = FormatNumber(CDbl(saldo.Text) * -1, 2, vbFalse)
            Else
                ImportoDepositi.Text = saldo.Text
            End If
        End If
        With ImportoDepositi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter passes the amount through ControllaVirgola and formats it to two decimals (so 12,5
    ''' becomes 12,50), or resets non-numeric input to zero. A positive deposit zeroes the
    ''' withdrawal and moves to the euro deposit box; zero or a negative value sends focus to the
    ''' withdrawal box instead.
    ''' </summary>
    Private Sub Importodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoDepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImportoDepositi.Text) Then
                ImportoConVirgola = ImportoDepositi.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImportoDepositi.Text = FormatNumber(0, 2)
            End If

            If CDbl(ImportoDepositi.Text) > 0 Then
                ImportoPrelievi.Text = 0
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                ImportoPrelievi.Enabled = True
                ImportoPrelievi.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the same normalising as Enter without moving focus; non-numeric text is left as
    ''' typed. When the result is not empty per IsNt, the withdrawal and its euro amount are forced
    ''' to 0,00 so only the deposit side holds an amount.
    ''' </summary>
    Private Sub Importodepositi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Leave
        On Error Resume Next

        If IsNumeric(ImportoDepositi.Text) Then
            ImportoConVirgola = ImportoDepositi.Text
            ControllaVirgola(ImportoConVirgola)
            ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2)
            If Not IsNt(ImportoDepositi.Text) Then
                ImportoPrelievi.Text = "0,00"
                Europrelievi.Text = "0,00"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the deposit prefill: when IsNt holds for the box, it gets the absolute value of
    ''' saldo to two decimals, so a saldo of 80 or -80 both give 80.
    ''' </summary>
    Private Sub Importoprelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Enter
        If IsNt(ImportoPrelievi.Text) Then

            If CDbl(saldo.Text) > 0 Then
                ImportoPrelievi.Text = FormatNumber(saldo.Text, 2, vbFalse)
            Else
                ImportoPrelievi.Text = FormatNumber(CDbl(saldo.Text) * -1, 2, vbFalse)
            End If
        End If
        With ImportoPrelievi
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter formats the withdrawal and turns non-numeric text into zero. If the deposit box
    ''' already holds a value, focus goes to the euro deposit box; otherwise a positive withdrawal
    ''' clears the deposit and moves to the euro withdrawal box, and a zero withdrawal keeps focus
    ''' here.
    ''' </summary>
    Private Sub Importoprelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoPrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(ImportoPrelievi.Text) Then
                ImportoConVirgola = ImportoPrelievi.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2)
            End If
            If Not IsNumeric(ImportoPrelievi.Text) Then
                ImportoPrelievi.Text = FormatNumber(0, 2)
            End If
            If Not IsNt(ImportoDepositi.Text) Then
                Eurodepositi.Enabled = True
                Eurodepositi.Focus()
            Else
                If CDbl(ImportoPrelievi.Text) > 0 Then
                    ImportoDepositi.Text = "0,00"
                    Europrelievi.Enabled = True
                    Europrelievi.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the deposit Leave: a non-empty withdrawal forces the deposit and its euro amount
    ''' to 0,00.
    ''' </summary>
    Private Sub Importoprelievi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Leave
        On Error Resume Next
        If IsNumeric(ImportoPrelievi.Text) Then
            ImportoConVirgola = ImportoPrelievi.Text
            ControllaVirgola(ImportoConVirgola)
            ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2)
            If Not IsNt(ImportoPrelievi.Text) Then
                ImportoDepositi.Text = "0,00"
                Eurodepositi.Text = "0,00"
            End If
        End If
    End Sub
    ''' <summary>
    ''' For sales types V and VR the invoice number is skipped and focus jumps to the VAT treatment
    ''' combo; every other type selects the number for overwriting.
    ''' </summary>
    Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
        If tipoiva = "V" Or tipoiva = "VR" Then
            DCIvaTrattamento.Focus()
        Else
            With NumeroFattura
                .Select(0, Len(.Text))
            End With
        End If


    End Sub
    ''' <summary>
    ''' On Enter, when both an invoice number and a contact are set, looks for another transaction
    ''' of the same contact with that number.
    ''' </summary>
    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNt(NumeroFattura.Text) And Not IsNt(C_Contatto) Then

                TblInput = " select *"
                TblInput = TblInput & " from partitadoppia"
                TblInput = TblInput & " where"
                TblInput = TblInput & " idcontatto = " & C_Contatto
                TblInput = TblInput & " AND"
                ' The current N_transizione is excluded so the invoice being edited does not match
                ' itself.
                TblInput = TblInput & " not numerotransazione = " & N_transizione
                TblInput = TblInput & " and "
                ' The typed number goes through Controlla_Likestringa before it is placed in the
                ' LIKE pattern.
                TblInput = TblInput & " numerofatturaacquisto like '" & Controlla_Likestringa((NumeroFattura.Text)) & "'"

                rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd0.EOF Then
                    ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
                    ENG = "Invoice number already exists, double it?"
                    ESP = "Ya existe el número de la factura, el doble que?"
                    POR = "Número da fatura já existe, duplicá-la?"
                    FRA = "Numéro de facture existe déjà, le doubler?"

                    ' Yes accepts the duplicate and moves to the invoice date; No reselects the
                    ' number for correction. Either way Exit Sub skips the move to the VAT
                    ' treatment combo below.
                    If (MsgBox(S_Ask(), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then

                        rrcd0.Close()

                        DataFattura.Focus()
                    Else
                        rrcd0.Close()
                        With NumeroFattura
                            .Select(0, Len(.Text))
                        End With
                    End If
                    Exit Sub
                Else
                    rrcd0.Close()
                End If

            End If
            ' Reached when no duplicate exists or when the number or contact is empty.
            DCIvaTrattamento.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Option10, Option11 and Option12 behave as one exclusive group: checking one unchecks the
    ''' other two and calls CaricaDcBitem, while the unchecking events do nothing because their
    ''' boxes are no longer checked.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Ref_Nr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ref_Nr.Enter
        With Ref_Nr
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter moves on from Ref_Nr to NrPr, and from NrPr to DescrizioneRiga.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            NrPr.Focus()
        End If
    End Sub
    Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            DescrizioneRiga.Focus()
        End If
    End Sub
    Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        With NrPr
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Resets the form for a new entry: Azzera and Ridimensiona run, tuttibi and C_ValutaOld return
    ''' to zero and the cursor is restored to the default.
    ''' </summary>
    Private Sub Prepara_inserimento()
        Azzera()
        Ridimensiona()
        tuttibi = 0
        Me.Cursor = System.Windows.Forms.Cursors.Default
        C_ValutaOld = 0
    End Sub
    ''' <summary>
    ''' Shows the description of C_Valuta; when IsNt holds for C_Valuta, it takes the first distinct
    ''' non-null idValuta from the per-PC temp table instead. Errors are resumed only after the
    ''' Open, so on an empty table the failed MoveFirst and read leave C_Valuta unchanged before the
    ''' lookup.
    ''' </summary>
    Private Sub Visualizza_Valuta()
        If Not IsNt(C_Valuta) Then
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Else
            TblInput = "Select idValuta from TempLgg" & NomePc & " where not idValuta is null group by idValuta"
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            rrcd0.MoveFirst()
            C_Valuta = CDbl(rrcd0.Fields("IdValuta").Value)
            rrcd0.Close()
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        End If
    End Sub
    ''' <summary>
    ''' Loads the temp-table row whose idtransazione is N_riga into the line edit controls, and does
    ''' nothing when IsNt holds for N_riga. A null IdConto maps to account 0, and the account shows
    ''' as nomeconto plus ContoReport. Description, project and VAT treatment are copied only when
    ''' not null, so otherwise the previous values stay.
    ''' </summary>
    Private Sub Visualizza()

        On Error Resume Next
        If IsNt(N_riga) Then
            Exit Sub
        End If
        Close_rrcd()

        ' From here each error shows its message and resumes at the next statement, so one bad
        ' field does not stop the others from loading.
        On Error GoTo err_NuovoToolStripButton
        Dim rs As New ADODB.Recordset
        rs.Open("Select * from  " & NomeTemp & " where idtransazione=" & N_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not IsNt(rs.Fields("IdConto").Value) Then
            C_Conto = rs.Fields("IdConto").Value
        Else
            C_Conto = 0
        End If
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        ImportoDepositi.Text = FormatNumber(rs.Fields("ImportoDepositi").Value, 2)
        ImportoPrelievi.Text = FormatNumber(rs.Fields("ImportoPrelievi").Value, 2)
        Eurodepositi.Text = FormatNumber(rs.Fields("eurodepositi").Value, 2)
        Europrelievi.Text = FormatNumber(rs.Fields("europrelievi").Value, 2)
        Aliquota.Text = rs.Fields("Aliquota").Value
        Detrazione.Text = rs.Fields("QuotaDeduzione").Value
        If Not IsNt(rs.Fields("Description").Value) Then DescrizioneRiga.Text = rs.Fields("Description").Value
        If Not IsNt(rs.Fields("idprogettorendiconto").Value) Then C_ProgettoRendiconto = rs.Fields("idprogettorendiconto").Value
        If Not IsNt(rs.Fields("Traiva").Value) Then
            C_traiva = rs.Fields("Traiva").Value
            If Not IsNt(C_traiva) Then VisualizzaTrattamentoIva()
        End If
        rs.Close()

        Exit Sub
err_NuovoToolStripButton:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
