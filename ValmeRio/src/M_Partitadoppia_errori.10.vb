' Manages the euro withdrawal and deposit amounts on a form and sets its captions for the client
' language. Pressing Enter in the withdrawal field normalizes the amount and clears the deposit
' side. It then calls Salvataggio and Ridimensiona and, depending on the shared Errore flag and
' both balance fields, either checks projects and then saves and closes, or prepares the next
' entry. F9 and F10 fill a euro field from its foreign amount through CambioUIC or Cambio. State
' is shared through members such as ImportoConVirgola, Errore, Chiudi and C_Valuta, and Option
' Strict Off lets text and numbers convert implicitly throughout.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class M_Partitadoppia_errori
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Labels whose captions TraduciFormM_partitadoppia_errori sets for the client language; Frame3
    ''' is the group box it captions as the totals area.
    ''' </summary>
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label

	''' <summary>
	''' Acts only on Enter (character code 13); marking the key handled stops the text box from
	''' processing it further.
	''' </summary>
	Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			' A numeric entry goes through ControllaVirgola via the shared ImportoConVirgola and
			' is rewritten with two decimals. Anything else is replaced by a formatted zero and
			' selected, so the next keystroke overwrites it.
			If VB.IsNumeric(Europrelievi.Text) Then
                ImportoConVirgola = Europrelievi.Text
                ControllaVirgola(ImportoConVirgola)
                Europrelievi.Text = FormatNumber(ImportoConVirgola, 2)
			Else                
                Europrelievi.Text = FormatNumber(0, 2)
                With Europrelievi
                    .Select(0, Len(.Text))
                End With
			End If
			
			' Withdrawal and deposit are exclusive, so a positive withdrawal clears both deposit
			' fields. A non-numeric entry has already become zero above and leaves the deposit
			' fields as they are.
			If CDbl(Europrelievi.Text) > 0 Then
                Eurodepositi.Text = 0
                Eurodepositi.Text = "0,00"
                Importodepositi.Text = "0,00"
			End If
            ' Errore is reset before saving so that a value left from an earlier call cannot steer
            ' the branch below; it is read back after Salvataggio and Ridimensiona have run.
            Errore = False
            Salvataggio()
            ' Error trapping starts only after Salvataggio, so an exception from the save still
            ' propagates. Any failure from here to the end of the handler, Ridimensiona included,
            ' is skipped and execution continues with the next statement.
            On Error Resume Next
            Ridimensiona()
            If Not Errore Then
                'verifica
                If IsNt(saldoeuro.Text) And IsNt(saldo.Text) Then
                    ' When Controlla_progetti rejects the transaction for this branch and report
                    ' project, the user is warned and the error is shown. The item selector is
                    ' then coloured with OLE colour 255 (red), enabled and focused so the user can
                    ' change it.
                    If Not Controlla_progetti(N_transizione, Sede_Passaggio, C_ProgettoRendiconto) Then
                        MsgBox(S_WarnCambiaBLinesPerProg)
                        Visualizza_errore()
                        DcBItem.BackColor = System.Drawing.ColorTranslator.FromOle(255)
                        DcBItem.Enabled = True
                        DcBItem.Focus()
                    Else
                        Prepara_inserimento()

                        Me.Cursor = System.Windows.Forms.Cursors.Default 'restore the Cursor to figure
                        ' SalvaChiudi runs with the default cursor, and the form closes only if
                        ' the shared Chiudi flag is set once it returns.
                        SalvaChiudi()
                        If Chiudi Then Me.Close()
                    End If
                Else
                    Prepara_inserimento()
                End If

            Else
                ' When saving flagged an error, the form prepares a new entry and returns focus to
                ' the item selector.
                Prepara_inserimento()
                DcBItem.Focus()
            End If
        End If
    End Sub

	''' <summary>
	''' On focus, a blank euro withdrawal with a foreign amount present is prefilled with the euro
	''' balance, but only when that balance is positive. For example, a balance of 150,00 is copied,
	''' while a balance of 0 or below leaves the field as it is.
	''' </summary>
	Private Sub Europrelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Enter		
        If IsNt(Europrelievi.Text) And Not IsNt(Importoprelievi.Text) Then
            If CDbl(saldoeuro.Text) + 0 > 0 Then Europrelievi.Text = saldoeuro.Text
        End If
        
        ' Any foreign withdrawal amount forces both deposit fields to zero, keeping the two sides
        ' exclusive.
        If Not IsNt(Importoprelievi.Text) Then
            Eurodepositi.Text = "0,00"
            Importodepositi.Text = "0,00"
        End If

        ' For currency code 1001 the foreign amount is copied unchanged as the euro amount; this
        ' runs after the balance prefill and so overrides it.
        If Not IsNt(Importoprelievi.Text) And C_Valuta = 1001 Then
            Eurodepositi.Text = "0,00"
            Europrelievi.Text = Importoprelievi.Text
        End If
        ' Selecting the whole text lets the user type straight over the proposed amount.
        With Europrelievi
            .Select(0, Len(.Text))
        End With
	End Sub
	
	''' <summary>
	''' Applies the same normalization as Enter but without saving. On Error Resume Next skips any
	''' failing step, such as a conversion error in ControllaVirgola or FormatNumber, and continues
	''' with the next statement.
	''' </summary>
	Private Sub Europrelievi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Leave
        On Error Resume Next
        If VB.IsNumeric(Europrelievi.Text) Then
            ImportoConVirgola = Europrelievi.Text
            ControllaVirgola(ImportoConVirgola)
            Europrelievi.Text = FormatNumber(ImportoConVirgola, 2)

            ' Only a withdrawal for which IsNt fails zeroes the deposit side.
            If Not IsNt(Europrelievi.Text) Then
                Eurodepositi.Text = FormatNumber(0, 2)
                Importodepositi.Text = FormatNumber(0, 2)
            End If

        Else
            ' Non-numeric input is replaced by a formatted zero, and the deposit fields are left
            ' untouched.
            Europrelievi.Text = FormatNumber(0, 2)
        End If

	End Sub
    ''' <summary>
    ''' F9 or F10 without Shift fills the euro deposit from the foreign deposit amount. CInt of the
    ''' Shift flag is 0 only when Shift is up, since True converts to -1.
    ''' </summary>
    Private Sub Eurodepositi_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Eurodepositi.KeyUp
        If (e.KeyCode = System.Windows.Forms.Keys.F9 And CInt(e.Shift) = 0) Then
            ' Each guard exits early and, where it can, sends focus to the missing input. A
            ' missing currency moves focus to the currency selector, an invalid Data date moves it
            ' to the date field, and a foreign amount for which IsNt holds just aborts.
            If IsNt(C_Valuta) Then DCValute.Focus() : Exit Sub
            If IsNt(Importodepositi.Text) Then Exit Sub
            If Not IsDate(Data.Text) Then Data.Focus() : Exit Sub
            ' The conversion at the Data.Text date is rounded to two decimals and then formatted.
            ' TriState.False for the leading-digit option means an amount below one shows no
            ' leading zero, so 0.5 becomes ,50.
            Eurodepositi.Text = FormatNumber(System.Math.Round(CambioUIC((DCValute.Text), CDbl(Importodepositi.Text), Data.Text), 2), 2, TriState.False, , )
        End If
        If (e.KeyCode = System.Windows.Forms.Keys.F10 And CInt(e.Shift) = 0) Then
            ' F10 converts with Cambio at the document date and checks only that the foreign
            ' amount is numeric.
            If Not VB.IsNumeric(Importodepositi.Text) Then Exit Sub
            Eurodepositi.Text = FormatNumber(Cambio(DCValute.Text, CDbl(Importodepositi.Text), DataFattura.Text), 2, TriState.False, , )
        End If
    End Sub
    
    ''' <summary>
    ''' Mirrors the deposit handler for the withdrawal side, with the same F9/F10 keys, the same
    ''' Shift check and the same focus redirects on missing currency or date.
    ''' </summary>
    Private Sub EuroPrelievi_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Europrelievi.KeyUp
        If (e.KeyCode = System.Windows.Forms.Keys.F9 And CInt(e.Shift) = 0) Then
            If IsNt(C_Valuta) Then DCValute.Focus() : Exit Sub
            If IsNt(Importoprelievi.Text) Then Exit Sub
            If Not IsDate(Data.Text) Then Data.Focus() : Exit Sub
            ' Like the deposit side, this converts at Data.Text, but it is not rounded first.
            ' FormatNumber alone cuts it to two decimals.
            Europrelievi.Text = FormatNumber(CambioUIC((DCValute.Text), CDbl(Importoprelievi.Text), Data.Text), 2, TriState.False, , )
        End If
        ' As on the deposit side, F10 uses Cambio at DataFattura.Text. The currency is not checked
        ' first, so an empty selector text reaches Cambio as it is.
        If (e.KeyCode = System.Windows.Forms.Keys.F10 And CInt(e.Shift) = 0) Then
            If Not VB.IsNumeric(Importoprelievi.Text) Then Exit Sub
            Europrelievi.Text = FormatNumber(Cambio(DCValute.Text, CDbl(Importoprelievi.Text), DataFattura.Text), 2, TriState.False, , )
        End If
    End Sub
	''' <summary>
	''' Sets the group box and label captions by Id_LinguaClient. EN, ES, PO and FR have their own
	''' texts, and any other code, empty included, falls through to the Italian captions in Case
	''' Else. On Error Resume Next skips a failing assignment so the remaining captions are still
	''' set. The trailing comments hold the Spanish reference text for each label.
	''' </summary>
	Private Sub TraduciFormM_partitadoppia_errori()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame3.Text = "Total" '"Totales"
                Label1.Text = "Branch" '"Rama Principal"
                Label10.Text = "Clear filters" '"Limpiar Filtros"
                Label11.Text = "Description" '"Descripción"
                Label12.Text = "Doc. Date" '"Fecha Doc."
                Label13.Text = "€ DEBIT" '€ DEBE"
                Label14.Text = "€ CREDIT" '"€ HABER"
                Label15.Text = "Branch" '"Rama"
                Label16.Text = "Credit" '"Haber"
                Label17.Text = "Debit" '"Débito"
                Label18.Text = "€ Balance" '"€ Saldo"
                Label19.Text = "€ CREDIT" '"€ HABER"
                Label2.Text = "Report Date" '"Informe Fecha"
                Label20.Text = "€ DEBIT" '"€ DEBE"
                Label21.Text = "Edit Currency and Euro" '"Enmendar tarifas y Euro"
                Label22.Text = "Check" '"Marque"
                Label23.Text = "Project" '"Proyecto"
                Label24.Text = "Currency" '"Moneda"
                Label25.Text = "Ref. Nr" '"Ref. Nº"
                Label26.Text = "Field" '"Rama"
                Label27.Text = "Only B.Items Project A---->Z" '"Sólo B. Elementos Proyecto A---->Z"
                Label28.Text = "View: Digit B.Items" '"Ver: Dígito B.Artículos"
                Label29.Text = "Fixed exchange" '"Cambio fijo"
                Label3.Text = "Record Nr" '"Nr. Registro"
                Label30.Text = "Res. Nr." '"Res. Nº."
                Label31.Text = "Pr.Nt." '"Pr.Nt."
                Label33.Text = "Quantity" '"Quantidade"
                Label4.Text = "Debit" '"Débito"
                Label5.Text = "Deb/Creditor" '"Deb/Acreedor"
                Label6.Text = "Credit" '"Haber"
                Label7.Text = "Doc. Number" '"Doc. Número"
                Label8.Text = "Balance" '"Saldos"
                Label9.Text = "Date" '"Fecha"
            Case "ES"
                Frame3.Text = "Totales"
                Label1.Text = "Rama Principal"
                Label10.Text = "Limpiar Filtros" '"Limpiar Filtros"
                Label11.Text = "Descripción" '"Descripción"
                Label12.Text = "Fecha Doc." '"Fecha Doc."
                Label13.Text = "€ DEBE" '€ DEBE"
                Label14.Text = "€ HABER" '"€ HABER"
                Label15.Text = "Rama" '"Rama"
                Label16.Text = "Haber" '"Haber"
                Label17.Text = "Débito" '"Débito"
                Label18.Text = "€ Saldo" '"€ Saldo"
                Label19.Text = "€ HABER" '"€ HABER"
                Label2.Text = "Informe Fecha" '"Informe Fecha"
                Label20.Text = "€ DEBE" '"€ DEBE"
                Label21.Text = "Enmendar tarifas y Euro" '"Enmendar tarifas y Euro"
                Label22.Text = "Marque" '"Marque"
                Label23.Text = "Proyecto" '"Proyecto"
                Label24.Text = "Moneda" '"Moneda"
                Label25.Text = "Ref. Nº" '"Ref. Nº"
                Label26.Text = "Rama" '"Rama"
                Label27.Text = "Sólo B. Elementos Proyecto A---->Z" '"Sólo B. Elementos Proyecto A---->Z"
                Label28.Text = "Ver: Dígito B.Artículos" '"Ver: Dígito B.Artículos"
                Label29.Text = "Cambio fijo" '"Cambio fijo"
                Label3.Text = "Nr. Registro" '"Nr. Registro"
                Label30.Text = "Res. Nº." '"Res. Nº."
                Label31.Text = "Pr.Nt." '"Pr.Nt."
                Label33.Text = "Quantidade" '"Quantidade"
                Label4.Text = "Débito" '"Débito"
                Label5.Text = "Deb/Acreedor" '"Deb/Acreedor"
                Label6.Text = "Haber" '"Haber"
                Label7.Text = "Doc. Número" '"Doc. Número"
                Label8.Text = "Saldos" '"Saldos"
                Label9.Text = "Fecha" '"Fecha"
            Case "PO"
                Frame3.Text = "Totais"
                Label1.Text = "Filial Comp."
                Label10.Text = "Limpar filtros" '"Limpar Filtros"
                Label11.Text = "Descrição" '"Descripción"
                Label12.Text = "Data Doc." '"Fecha Doc."
                Label13.Text = "€ DARE" '€ DEBE"
                Label14.Text = "HAVE €" '"€ HABER"
                Label15.Text = "Filial" '"Rama"
                Label16.Text = "Have" '"Haber"
                Label17.Text = "Débito" '"Débito"
                Label18.Text = "€ Balanço" '"€ Saldo"
                Label19.Text = "HAVE €" '"€ HABER"
                Label2.Text = "Data do relatório" '"Informe Fecha"
                Label20.Text = "€ DARE" '"€ DEBE" 
                Label21.Text = "Correção Moeda e Euro" '"Enmendar tarifas y Euro"
                Label22.Text = "Marca" '"Marque"
                Label23.Text = "Projeto" '"Proyecto"
                Label24.Text = "Moeda" '"Moneda"
                Label25.Text = "Ref. Nº" '"Ref. Nº"
                Label26.Text = "Filial" '"Rama"
                Label27.Text = "Somente B.Items Projeto A---->Z" '"Sólo B. Elementos Proyecto A---->Z"
                Label28.Text = "Visualizar: Dígito B.Itens" '"Ver: Dígito B.Artículos"
                Label29.Text = "Câmbios fixo" '"Cambio fijo"
                Label3.Text = "Nr. Inscrição" '"Nr. Registro"
                Label30.Text = "Res. Nro." '"Res. Nº."
                Label31.Text = "Pr.Nt." '"Pr.Nt."
                Label33.Text = "Cantidad" '"Quantidade"
                Label4.Text = "Débito" '"Débito"
                Label5.Text = "Cre/Devedores" '"Deb/Acreedor"
                Label6.Text = "Have" '"Haber"
                Label7.Text = "Número Doc." '"Doc. Número"
                Label8.Text = "Saldos" '"Saldos"
                Label9.Text = "Data" '"Fecha"
            Case "FR"
                Frame3.Text = "Totaux"
                Label1.Text = "Branche Comp."
                Label10.Text = "Effacer les filtres" '"Limpiar Filtros"
                Label11.Text = "Description" '"Descripción"
                Label12.Text = "Date de Doc." '"Fecha Doc."
                Label13.Text = "€ DARE" '€ DEBE"
                Label14.Text = "HAVE €" '"€ HABER"
                Label15.Text = "Branche" '"Rama"
                Label16.Text = "Crédit" '"Haber"
                Label17.Text = "Donner" '"Débito"
                Label18.Text = "€ Solde" '"€ Saldo"
                Label19.Text = "HAVE €" '"€ HABER"
                Label2.Text = "Date du rapport" '"Informe Fecha"
                Label20.Text = "€ DARE" '"€ DEBE"
                Label21.Text = "Correction de Monnaie et Euro" '"Enmendar tarifas y Euro"
                Label22.Text = "Chèque" '"Marque"
                Label23.Text = "Projet" '"Proyecto"
                Label24.Text = "Devise" '"Moneda"
                Label25.Text = "Réf. N°" '"Ref. Nº"
                Label26.Text = "Branche" '"Rama"
                Label27.Text = "Uniquement le projet B.Items A---->Z" '"Sólo B. Elementos Proyecto A---->Z"
                ' ChrW(160) is a non-breaking space, so the French spacing around the colon cannot
                ' split the caption across lines.
                Label28.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items" '"Ver: Dígito B.Artículos"
                Label29.Text = "Changer fixe" '"Cambio fijo"
                Label3.Text = "Nr inscription" '"Nr. Registro"
                Label30.Text = "Rés. N°" '"Res. Nº."
                Label31.Text = "Pr.Nt." '"Pr.Nt."
                Label33.Text = "Quantité" '"Quantidade"
                Label4.Text = "Donner" '"Débito"
                Label5.Text = "Déb/Créancier" '"Deb/Acreedor"
                Label6.Text = "Crédit" '"Haber"
                Label7.Text = "Nombre Doc." '"Doc. Número"
                Label8.Text = "Soldes" '"Saldos"
                Label9.Text = "Date" '"Fecha"
            Case Else
                Frame3.Text = "Totali"
                Label1.Text = "Sede Comp."
                Label10.Text = "Elimina Filtri" '"Limpiar Filtros"
                Label11.Text = "Descrizione" '"Descripción"
                Label12.Text = "Data Doc." '"Data Doc."
                Label13.Text = "€ DARE" '€ DEBE"
                Label14.Text = "€ AVERE" '"€ HABER"
                Label15.Text = "Sede" '"Rama"
                Label16.Text = "Avere" '"Haber"
                Label17.Text = "Dare" '"Débito"
                Label18.Text = "€ Saldo" '"€ Saldo"
                Label19.Text = "€ AVERE" '"€ HABER"
                Label2.Text = "Data report" '"Informe Fecha"
                Label20.Text = "€ DARE" '"€ DEBE"
                Label21.Text = "Correzione Valuta ed Euro" '"Enmendar tarifas y Euro"
                Label22.Text = "Spunta" '"Marque"
                Label23.Text = "Progetto" '"Proyecto"
                Label24.Text = "Valuta" '"Moneda"
                Label25.Text = "Ref. Nr" '"Ref. Nº"
                Label26.Text = "Sede Amm." '"Rama"
                Label27.Text = "Solo B.Items Progetto A---->Z" '"Sólo B. Elementos Proyecto A---->Z"
                Label28.Text = "Visualizza: Digit B.Items" '"Ver: Dígito B.Artículos"
                Label29.Text = "Cambio Fisso" '"Cambio fijo"
                Label3.Text = "Nr.Registrazione" '"Nr. Registro"
                Label30.Text = "Ris. Nr." '"Res. Nº."
                Label31.Text = "PR. Nt." '"Pr.Nt."
                Label33.Text = "Quant." '"Quantidade"
                Label4.Text = "Dare" '"Débito"
                Label5.Text = "Fornitore" '"Deb/Acreedor"
                Label6.Text = "Avere" '"Haber"
                Label7.Text = "Numero Doc." '"Doc. Número"
                Label8.Text = "Saldo" 'Saldos
                Label9.Text = "Data" '"Fecha"
        End Select

	End Sub
End Class
