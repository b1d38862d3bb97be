' Handles keyboard entry, caption translation and currency conversion for a fixed-asset correction
' form. The amount fields QuotaAmm and QuotaAmmAcc are reformatted to two decimals when Enter or
' Tab is pressed, and focus then moves along the chain QuotaAmm, QuotaAmmAcc, Command2. Titolo and
' NumeroFattura move focus forward on Enter. Cambio finds the exchange rate valid on the first
' filled date among the transaction, installation and purchase dates and converts Importo by it,
' using the shared form-level sql string, connection cn and recordset rrcd30. DataGrid1 resets row
' heights on F12, and TraduciFormCespitiCorrezione sets the captions from Id_LinguaClient.
Option Strict Off
Option Explicit On
Imports System.Data
Imports ADODB
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Partial Friend Class CespitiCorrezione
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region
    ''' <summary>
    ''' Enter or Tab commits the amount. Non-empty text goes through ImportoConVirgola and
    ''' ControllaVirgola and is shown with two decimals, empty text becomes "0,00", and focus then
    ''' jumps to QuotaAmmAcc. Any other key passes through unchanged.
    ''' </summary>
    Private Sub QuotaAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' From here on, a value that cannot be converted or formatted leaves the text as it
            ' was, and focus still moves on to the next field.
            On Error Resume Next
            If Not IsNothing.IsNt(QuotaAmm.Text) Then
                ImportoConVirgola = QuotaAmm.Text
                ControllaVirgola(ImportoConVirgola)
                ' FormatNumber with two digits uses the separators of the current culture, so a
                ' value of 7 shows as 7,00 under an Italian culture.
                QuotaAmm.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                QuotaAmm.Text = "0,00"
            End If

            QuotaAmmAcc.Focus()
        End If
        ' KeyAscii is never changed in this handler, so the key is written back as typed, and
        ' Handled is set only when the character itself is NUL.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets a newly typed value replace the old one instead of
    ''' being appended to it.
    ''' </summary>
    Private Sub QuotaAmmAcc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaAmmAcc.Enter
        With QuotaAmmAcc
            .Select(0, VB.Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Follows the same commit-and-advance rule as QuotaAmm_KeyPress and ends the entry chain by
    ''' moving focus to Command2.
    ''' </summary>
    Private Sub QuotaAmmAcc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaAmmAcc.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Tab is handled here as well as Enter, so leaving the field with either key always passes
        ' the text through the same formatting.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            If Not IsNothing.IsNt(QuotaAmmAcc.Text) Then
                ImportoConVirgola = QuotaAmmAcc.Text
                ControllaVirgola(ImportoConVirgola)
                QuotaAmmAcc.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                QuotaAmmAcc.Text = "0,00"
            End If

            Command2.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry means typing overwrites the current title instead of
    ''' extending it.
    ''' </summary>
    Private Sub Titolo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Titolo.Enter
        With Titolo
            .Select(0, VB.Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Same select-all behaviour as Titolo_Enter, so a new invoice number replaces the old one.
    ''' </summary>
    Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
        With NumeroFattura
            .Select(0, VB.Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Only Enter moves focus, and only when Titolo has text, so an empty title keeps the focus.
    ''' Tab gets no special treatment in this handler.
    ''' </summary>
    Private Sub Titolo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Titolo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If Not IsNothing.IsNt(Titolo.Text) Then
                Marca.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            ' When the check on NumeroFattura passes, Enter moves focus to DataInProcedura.
            ' Otherwise the focus stays on the field.
            If Not IsNothing.IsNt(NumeroFattura) Then
                DataInProcedura.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Converts the amount in Importo by the exchange rate of the currency in DCValute. The result
    ''' is 0 when the date check fails, when no rate row matches, or when no amount qualifies.
    ''' </summary>
    Private Function Cambio() As Decimal
        Dim TassoNow As Decimal = 0
        Dim DAC As Date
        ' The first non-empty date wins, checked in the order transaction, installation, purchase.
        ' DateSerial rebuilds the date from year, month and day, so any time of day is dropped
        ' before it reaches the query.
        If Not IsNothing.IsNt(DataTransazione.Text) Then
            DAC = DateSerial(Year(CDate(DataTransazione.Text)), Month(CDate(DataTransazione.Text)), VB.Day(CDate(DataTransazione.Text)))
        ElseIf Not IsNothing.IsNt(DataInstallazione.Text) Then
            DAC = DateSerial(Year(CDate(DataInstallazione.Text)), Month(CDate(DataInstallazione.Text)), VB.Day(CDate(DataInstallazione.Text)))
        ElseIf Not IsNothing.IsNt(DataAcquisto.Text) Then
            DAC = DateSerial(Year(CDate(DataAcquisto.Text)), Month(CDate(DataAcquisto.Text)), VB.Day(CDate(DataAcquisto.Text)))
        End If
        ' When the date check fails, the function returns 0 without touching the database.
        If Not IsDate(DAC) Or IsNothing.IsNt(DAC) Then Return TassoNow

        ' F_UsaUic decides which rate table is read. The filter keeps periods with inizio <= DAC
        ' <= fine, written as "<" or "=" pairs, for the currency code in DCValute. Single quotes
        ' in that code are doubled so the SQL literal stays valid.
        sql = "select * from "
        If F_UsaUic() = True Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If
        sql = sql & vbCrLf & " where ("
        sql = sql & vbCrLf & " (inizio <" & StringaData(DAC) & vbCrLf & " or inizio = " & StringaData(DAC) & ")"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " (fine >" & StringaData(DAC) & vbCrLf & " or fine = " & StringaData(DAC) & ")"
        sql = sql & vbCrLf & ") AND "
        sql = sql & vbCrLf & " (" & vbCrLf & " isoValuta = '" & Replace(DCValute.Text, "'", "''")
        sql = sql & "' )"
        ' Rows come newest start first, so when periods overlap, the row read is the one that
        ' began most recently.
        sql = sql & vbCrLf & " ORDER BY Inizio desc"

        Dim lImp As Decimal = 0
        Dim ValutaNow As Decimal

        ' lImp stays 0 unless Importo has text and C_Valuta exceeds 1001. When it stays 0, the
        ' computed result is 0 as well.
        If Not IsNothing.IsNt(Importo.Text) And C_Valuta > 1001 Then
            lImp = CDec(Importo.Text)
        End If

        ' Open runs before On Error Resume Next, so a failing query raises an error to the caller.
        ' rrcd30 is shared and must be closed on entry; the Close at the end keeps that true for
        ' the next call.
        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        If rrcd30.EOF Or rrcd30.BOF Then
            Cambio = 0
        Else
            If Not IsNothing.IsNt(rrcd30.Fields("Tasso").Value) Then
                ' Scaling the rate by a million and rounding keeps six decimal places of the rate.
                ValutaNow = Math.Round((rrcd30.Fields("Tasso").Value * 1000000))
            End If
            If IsNothing.IsNt(ValutaNow) Then
                Cambio = 0
            Else
                ' Worked example: Tasso 1,25 gives ValutaNow 1250000. Importo 100 then gives 100 /
                ' 1250000 * 1000000 = 80, rounded to two decimals as 80,00, so the amount is
                ' divided by the rate.
                Cambio = Math.Round(((lImp + 0) / ValutaNow * 1000000), 2)
            End If

        End If
        ' The recordset is closed on every path after a successful Open. This includes the case
        ' where no row matched.
        rrcd30.Close()

    End Function

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        ' Errors from resizing rows are ignored, so a failure on one row does not stop the key
        ' handling.
        On Error Resume Next

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        ' Only F12 is acted on; every other key leaves the grid unchanged.
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F12

                ' F12 puts the height of the rows shown, and of rows created later, back to 19.
                DataGrid1.RowTemplate.Height = 19
                ' RowTemplate affects only rows added afterwards, so rows already in the grid have
                ' to be resized one by one.
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next

        End Select

    End Sub


    ''' <summary>
    ''' Chooses the captions by Id_LinguaClient. EN, ES, PO and FR have their own texts, and any
    ''' other value falls to the Italian texts in Case Else, so the captions are always set. On
    ''' Error Resume Next lets the remaining assignments run if one of them fails.
    ''' </summary>
    Private Sub TraduciFormCespitiCorrezione()
        '-------- Set Language -------
        On Error Resume Next

        Select Case Id_LinguaClient

            ' Label1 and Label25, Label2 and Label24, and Label3 and Label26 get identical text in
            ' every branch, as do lblLabels0, lblLabels11 and lblLabels15. A wording change must
            ' therefore be repeated in each of them, in all five branches.
            Case "EN"
                Label1.Text = "Digits - B.Items"
                Label2.Text = "Project A ----> Z"
                Label21.Text = "Fixed Assets - Amend"
                Label24.Text = "Project A ----> Z"
                Label25.Text = "Digits - B.Items"
                Label26.Text = "Clear filters"
                Label3.Text = "Clear filters"
                Label6.Text = "Purchase procedures"

                lblLabels0.Text = "Depr. Rate"
                lblLabels1.Text = "Depr. Fund"
                lblLabels10.Text = "Short Name"
                lblLabels11.Text = "Depr. Rate"
                lblLabels12.Text = "Unit Price"
                lblLabels13.Text = "BK Number"
                lblLabels14.Text = "Conservation"
                lblLabels15.Text = "Depr. Rate"
                lblLabels16.Text = "Depr. Fund"
                lblLabels17.Text = "Euro"
                lblLabels18.Text = "Amount"
                lblLabels19.Text = "Depreciation Fund"
                lblLabels2.Text = "Project"
                lblLabels20.Text = "Quantity"
                lblLabels21.Text = "Currency"
                lblLabels22.Text = "Description:"
                lblLabels23.Text = "Model"
                lblLabels24.Text = "Deb/Creditor"
                lblLabels25.Text = "Account"
                lblLabels26.Text = "Project"
                lblLabels27.Text = "Inv. Date"
                lblLabels28.Text = "Purchase Date"
                lblLabels29.Text = "Start Procedure"
                lblLabels3.Text = "Depr. Date"
                lblLabels30.Text = "Field"
                lblLabels31.Text = "Origin"
                lblLabels32.Text = "Branch"
                lblLabels4.Text = "Euro"
                lblLabels5.Text = "Amount"
                lblLabels6.Text = "Start Date"
                lblLabels7.Text = "End Date"
                lblLabels8.Text = "Invoice Nr."
                lblLabels9.Text = "BK Date"


            ' Spanish captions. The label set matches the EN branch, so any label added to the
            ' form needs an entry here too.
            Case "ES"
                Label1.Text = "Dígitos - B.Itens"
                Label2.Text = "Proyecto A ----> Z"
                Label21.Text = "Activos fijos - Enmendar"
                Label24.Text = "Proyecto A ----> Z"
                Label25.Text = "Dígitos - B.Itens"
                Label26.Text = "Limpiar Filtros"
                Label3.Text = "Limpiar Filtros"
                Label6.Text = "Procedimientos de compra"

                lblLabels0.Text = "% amortización"
                lblLabels1.Text = "Amort Fondo"
                lblLabels10.Text = "Título abreviado"
                lblLabels11.Text = "% amortización"
                lblLabels12.Text = "Precio Unitario"
                lblLabels13.Text = "Número De Reg"
                lblLabels14.Text = "Conservación"
                lblLabels15.Text = "% amortización"
                lblLabels16.Text = "Amort Fondo"
                lblLabels17.Text = "Euro"
                lblLabels18.Text = "Importe"
                lblLabels19.Text = "Fondo de Amortización"
                lblLabels2.Text = "Proyecto"
                lblLabels20.Text = "Cantidad"
                lblLabels21.Text = "Moneda"
                lblLabels22.Text = "Descripción:"
                lblLabels23.Text = "Marca:"
                lblLabels24.Text = "Deb/Acreedor"
                lblLabels25.Text = "Cuenta"
                lblLabels26.Text = "Proyecto"
                lblLabels27.Text = "Fecha Fact."
                lblLabels28.Text = "Fecha de compra"
                lblLabels29.Text = "Inicio Procedimiento"
                lblLabels3.Text = "Depr. Fecha"
                lblLabels30.Text = "Oficina cargado"
                lblLabels31.Text = "Origen"
                lblLabels32.Text = "Rama"
                lblLabels4.Text = "Euro"
                lblLabels5.Text = "Importe"
                lblLabels6.Text = "Fecha De Inicio"
                lblLabels7.Text = "Fecha Final"
                lblLabels8.Text = "Factura Nr."
                lblLabels9.Text = "BK Fecha"


            ' Portuguese captions, keyed by the code "PO".
            Case "PO"
                Label1.Text = "Dígitos - B.Artículos"
                Label2.Text = "Projeto A ----> Z"
                Label21.Text = "Imobilizado - Correção"
                Label24.Text = "Projeto A ----> Z"
                Label25.Text = "Dígitos - B.Artículos"
                Label26.Text = "Limpar filtros"
                Label3.Text = "Limpar filtros"
                Label6.Text = "Procedim. de Compra"

                lblLabels0.Text = "% amortização"
                lblLabels1.Text = "Amort. Fundo"
                lblLabels10.Text = "Título curto"
                lblLabels11.Text = "% amortização"
                lblLabels12.Text = "Preço Unitário"
                lblLabels13.Text = "Nº de registro"
                lblLabels14.Text = "Conservação"
                lblLabels15.Text = "% amortização"
                lblLabels16.Text = "Amort. Fundo"
                lblLabels17.Text = "Euro"
                lblLabels18.Text = "Valor"
                lblLabels19.Text = "Fundo de Depreciação"
                lblLabels2.Text = "Projeto"
                lblLabels20.Text = "Quantidade"
                lblLabels21.Text = "Moeda"
                lblLabels22.Text = "Descrição:"
                lblLabels23.Text = "Marca:"
                lblLabels24.Text = "Cre/Devedores"
                lblLabels25.Text = "Conta"
                lblLabels26.Text = "Projeto"
                lblLabels27.Text = "Data Fatura"
                lblLabels28.Text = "Data De Compra"
                lblLabels29.Text = "Iniciar Processo"
                lblLabels3.Text = "Depr. Data"
                lblLabels30.Text = "Filial debitado"
                lblLabels31.Text = "Origem"
                lblLabels32.Text = "Filial"
                lblLabels4.Text = "Euro"
                lblLabels5.Text = "Valor"
                lblLabels6.Text = "Data Inicial"
                lblLabels7.Text = "Data Final"
                lblLabels8.Text = "Factura Nr."
                lblLabels9.Text = "BK Data"

            ' French captions. lblLabels12 is built by concatenation instead of a single literal,
            ' so edit its two words separately.
            Case "FR"
                Label1.Text = "Chiffres - B.Items"
                Label2.Text = "Projet A ----> Z"
                Label21.Text = "Immobilisations - Correction"
                Label24.Text = "Projet A ----> Z"
                Label25.Text = "Chiffres - B.Items"
                Label26.Text = "Effacer les filtres"
                Label3.Text = "Effacer les filtres"
                Label6.Text = "Procédures d'achat"

                lblLabels0.Text = "% amortissement"
                lblLabels1.Text = "Amort. Fonds"
                lblLabels10.Text = "Titre abrégé"
                lblLabels11.Text = "% amortissement"
                lblLabels12.Text = "Prix " & ChrW(&H200B) & ChrW(&H200B) & "Unitaire"
                lblLabels13.Text = "Numéro"
                lblLabels14.Text = "Préservation"
                lblLabels15.Text = "% amortissement"
                lblLabels16.Text = "Amort. Fonds"
                lblLabels17.Text = "Euro"
                lblLabels18.Text = "Montant"
                lblLabels19.Text = "Fonds d'amortissement"
                lblLabels2.Text = "Projet"
                lblLabels20.Text = "Quantité"
                lblLabels21.Text = "Devise"
                lblLabels22.Text = "Description:"
                lblLabels23.Text = "Marque"
                lblLabels24.Text = "Déb/Créancier"
                lblLabels25.Text = "Compte"
                lblLabels26.Text = "Projet"
                lblLabels27.Text = "Date F."
                lblLabels28.Text = "Date D'Achat"
                lblLabels29.Text = "Démarrage Procédure"
                lblLabels3.Text = "Amort. Date"
                lblLabels30.Text = "Branche débité"
                lblLabels31.Text = "Origine"
                lblLabels32.Text = "Branche"
                lblLabels4.Text = "Euro"
                lblLabels5.Text = "Montant"
                lblLabels6.Text = "Date De Début"
                lblLabels7.Text = "Date de fin"
                lblLabels8.Text = "Facture Nr."
                lblLabels9.Text = "Date de BK"



            ' The Italian texts double as the fallback for an empty or unrecognised language code.
            ' A new language therefore needs its own Case above this one, or it will show Italian.
            Case Else
                Label1.Text = "Digit B.Items"
                Label2.Text = "Progetto A---->Z"
                Label21.Text = "Cespiti - Correzione"
                Label24.Text = "Progetto A---->Z"
                Label25.Text = "Digit B.Items"
                Label26.Text = "Elimina Filtri"
                Label3.Text = "Elimina Filtri"
                Label6.Text = "Proc.Acquisto"

                lblLabels0.Text = "Quota Amm."
                lblLabels1.Text = "Fondo Amm."
                lblLabels10.Text = "Titolo breve"
                lblLabels11.Text = "Quota Amm."
                lblLabels12.Text = "Prezzo Unitario"
                lblLabels13.Text = "Numero PN"
                lblLabels14.Text = "Conservazione"
                lblLabels15.Text = "Quota Amm."
                lblLabels16.Text = "Fondo Amm."
                lblLabels17.Text = "Euro"
                lblLabels18.Text = "Importo"
                lblLabels19.Text = "Quota Amm. Acc."
                lblLabels2.Text = "Progetto"
                lblLabels20.Text = "Quantità"
                lblLabels21.Text = "Valuta"
                lblLabels22.Text = "Descrizione:"
                lblLabels23.Text = "Marca:"
                lblLabels24.Text = "Fornitore"
                lblLabels25.Text = "Conto"
                lblLabels26.Text = "Progetto"
                lblLabels27.Text = "Data Fattura"
                lblLabels28.Text = "Data Acquisto"
                lblLabels29.Text = "Inizio Procedura"
                lblLabels3.Text = "Data Amm."
                lblLabels30.Text = "Field"
                lblLabels31.Text = "Origine"
                lblLabels32.Text = "Sede"
                lblLabels4.Text = "Euro"
                lblLabels5.Text = "Importo"
                lblLabels6.Text = "Data Inizio"
                lblLabels7.Text = "Data Fine"
                lblLabels8.Text = "Nr. Fattura"
                lblLabels9.Text = "Data Pn"



        End Select
    End Sub
End Class
