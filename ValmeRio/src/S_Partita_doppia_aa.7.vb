' Handles a form for entering a double-entry accounting record tied to a purchase invoice, working
' through module-level values and the shared recordsets rrcd0 and rrcd1. Prepara_inserimento
' clears the entry fields and, when a transaction number is set, fills the branch, project,
' currency, dates and description from the matching partitadoppia row. Leaving the invoice number
' field checks partitadoppia for the same number with the same contact and asks before a repeat is
' kept. Pressing Enter moves focus from NumeroFattura to DataFattura, and from Ref_Nr to NrPr to
' DataCombo4. Closing the form resets the shared selection values, and the language combo relabels
' the form's captions.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class S_Partita_doppia_aa
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Resets the shared account, supplier, project, badge, transaction and branch values to 0 or
    ''' empty, closes Scegli_Badge and then calls Back_Form.
    ''' </summary>
    Private Sub S_Partita_doppia_aa_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Any error raised by the steps below is skipped and execution continues with the next
        ' statement, so Back_Form is still reached.
        On Error Resume Next
        C_conto_2 = 0
        C_fornitore_2 = 0
        C_progetto_2 = 0
		P_BadgeOri = ""
		N_transizione = 0
		Sede_Passaggio = 0
		N_Badge = ""
        Scegli_Badge.Close()
        Back_Form()
	End Sub
	''' <summary>
	''' Selects the whole number on entry, so typing replaces it instead of adding to it.
	''' </summary>
	Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
		With NumeroFattura
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
		' Enter (13) moves focus to DataFattura. Unlike Ref_Nr and NrPr, the key is not marked as
		' handled here.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
            DataFattura.Focus()
        End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub NumeroFattura_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Leave

		' The duplicate check runs only when IsNt returns False for both the typed number and
		' C_Contatto.
		If IsNt(NumeroFattura.Text) = False And IsNt(C_Contatto) = False Then
			TblInput = " select *"
			TblInput = TblInput & " from partitadoppia"
			TblInput = TblInput & " where"
			TblInput = TblInput & " idcontatto = " & C_Contatto
			TblInput = TblInput & " and"
			' Single quotes are doubled so the number stays inside the SQL literal. For example,
			' 12'A is sent as '12''A'.
			TblInput = TblInput & " numerofatturaacquisto = '" & Replace(NumeroFattura.Text, "'", "''") & "'"
			' rrcd0 is shared, so each branch below closes it before the Leave handler returns. A
			' later Open on it depends on that.
			rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not rrcd0.EOF Then

				' These five texts are set just before S_Ask is read for the question box.
				ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
				ENG = "Invoice number already exists, double it?"
				ESP = "Ya existe el número de la factura, el doble que?"
				POR = "Número da fatura já existe, duplicá-la?"
				FRA = "Numéro de facture existe déjà, le doubler?"

                ' Yes keeps the repeated number and moves on to the invoice date; No moves focus
                ' back to the number and selects it so the user can type over it.
                If MsgBox(S_Ask, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
					rrcd0.Close()
					DataFattura.Focus()
				Else
					rrcd0.Close()
					' BeginInvoke defers the focus change until the Leave event has finished. A
					' Focus call made directly inside Leave can be overridden by the focus move
					' that is already in progress.
					Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub() NumeroFattura.Focus()))
					With NumeroFattura
						.SelectionStart = 0
						.SelectionLength = Len(.Text)
					End With
				End If
				Exit Sub
			Else
				rrcd0.Close()
			End If

		End If
	End Sub

	''' <summary>
	''' Option10, Option11 and Option12 behave as one group. For example, checking Option11 unchecks
	''' Option10 and Option12, and their handlers then see Checked as False and do nothing, so
	''' CaricaDcBitem runs only once.
	''' </summary>
	Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
		If eventSender.Checked Then
			With Me
				.Option11.Checked = False
				.Option12.Checked = False
				Call CaricaDcBitem()
			End With
		End If
	End Sub
	Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			With Me
				.Option10.Checked = False
				.Option12.Checked = False
				Call CaricaDcBitem()
			End With
		End If
	End Sub
	Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			With Me
				.Option10.Checked = False
				.Option11.Checked = False
				Call CaricaDcBitem()
			End With
		End If
	End Sub
	''' <summary>
	''' Enter is marked as handled so the key goes no further, and focus moves on to NrPr.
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
            ' DataCombo4 is enabled first because a disabled control cannot take focus.
            DataCombo4.Enabled = True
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
    ''' Clears the account, group, contact and badge values and the number, Ref and invoice fields.
    ''' It stops there when IsNt reports N_transizione as empty. Otherwise it copies header data
    ''' from the first partitadoppia row with that transaction number and Sede_Passaggio.
    ''' </summary>
    Private Sub Prepara_inserimento()
        Dim RecProv As ADODB.Recordset
        C_Conto = 0
        C_IdGruppo_1 = 0
        C_Contatto = 0
        N_Badge = ""
        NrPr.Text = ""
        NumeroFattura.Text = ""
        DataFattura.Text = ""
        If IsNt(N_transizione) = True Then
            Exit Sub
        End If
        sql = "select * from partitadoppia where numerotransazione = " & N_transizione & " and idsede = " & Sede_Passaggio
        ' RecProv is another reference to the shared rrcd1, so the Close below closes rrcd1 too.
        ' Setting RecProv to Nothing does not clear rrcd1.
        RecProv = rrcd1
        RecProv.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RecProv.EOF = False Then
            C_SedeCompetenza = RecProv.Fields("IdSedeCompetenza").Value
            C_progetto_2 = RecProv.Fields("idprogettorendiconto").Value
            Id_SedeAmm = RecProv.Fields("IdSedeAmm").Value
            C_Valuta = RecProv.Fields("IdValuta").Value
            ' The transaction date goes to Data and Data_report, and DataFattura then takes
            ' Data_report's text, so all three show the same value.
            Data.Text = RecProv.Fields("dataTransazione").Value
            Data_report.Text = RecProv.Fields("dataTransazione").Value
            DataFattura.Text = Data_report.Text
            Description.Text = RecProv.Fields("Description").Value
        End If
        RecProv.Close()
        RecProv = Nothing
        ' Error suppression starts only from here, so an error while reading the row above goes
        ' back to the caller. An error in the badge lookup below is skipped.
        On Error Resume Next
        If IsNt(P_BadgeOri) = False Then
            N_Badge = P_BadgeOri
            ' Passes the table contatti, the expression NomeSocietà + ' ' + Badge, the column
            ' badge and N_Badge to CaricaLikeValore. Its result becomes the text of the debited
            ' badge box.
            BadgeAddebitato.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)

        End If

    End Sub

    ''' <summary>
    ''' Any non-empty choice hides the combo and relabels the form. The Enter and Tab keys in
    ''' ComboLingua_KeyPress lead to the same result.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        'qui traduce maschera
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            Call TraduciFormS_partita_doppia_aa()
        End If
    End Sub

    ''' <summary>
    ''' The list is cleared before it is filled, so entering the combo again does not add duplicate
    ''' items. Only EN, ES and IT are offered, while the translation routine also handles PO and FR
    ''' when they come from typed text or Id_LinguaClient.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next

        With ComboLingua
            .Items.Clear()
            .Items.Add("EN") 'Lingua Inglese
            .Items.Add("ES") 'Lingua Spagnola
            .Items.Add("IT") 'Lingua Italiana
        End With
        ' Preselects F_Lingua("") and highlights it, so a new choice typed in replaces it.
        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .SelectionStart = 0
            .SelectionLength = Len(ComboLingua.Text)
        End With

    End Sub

    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Keys.Tab has the value 9, so either Enter or Tab applies a non-empty language.
        If KeyAscii = 13 Or KeyAscii = Keys.Tab Then
            If ComboLingua.Text <> "" Then
                'qui traduce maschera
                ComboLingua.Visible = False
                Call TraduciFormS_partita_doppia_aa()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets every caption from the language in the combo, or from Id_LinguaClient when the combo is empty.
    ''' </summary>
    Private Sub TraduciFormS_partita_doppia_aa()
        ' Errors are skipped so that one caption failing does not stop the rest from being set.
        On Error Resume Next


        ' IIf evaluates both arguments and then uses the combo text when it is not empty. Any
        ' other code, including IT, falls through to the Italian captions. For example, an empty
        ' combo with Id_LinguaClient set to FR gives the French captions, and a combo set to IT
        ' gives the Italian ones.
        Select Case IIf(ComboLingua.Text <> "", ComboLingua.Text, Id_LinguaClient)
            Case "EN"
                Frame1.Text = "Account to be debited" 'Account to be debited
                Frame4.Text = "Detailles"

                Label1.Text = "Only B.Items Project A---->Z"
                Label10.Text = "Project"
                Label11.Text = "Pr.Nt."
                Label12.Text = "Currency"
                Label14.Text = "Fixed exchange"
                Label15.Text = "Euro"
                Label16.Text = "Balance"
                Label18.Text = "Doc. Number"
                Label19.Text = "Doc. Date"
                Label2.Text = "Debit account"
                Label21.Text = "Bookkeeping - Simple to Simple"
                Label22.Text = "Branch"
                Label24.Text = "Field"
                Label25.Text = "View: Digit B.Items"
                Label26.Text = "Clear filters"
                Label3.Text = "Description"
                Label4.Text = "Ref nr"
                Label5.Text = "Amount"
                Label6.Text = "Deb/Creditor"
                Label7.Text = "Date"
                Label8.Text = "Report Date"
                Label9.Text = "Last Rcd. Number"

            Case "ES"
                Frame1.Text = "La cuenta de adeudo"
                Frame4.Text = "Detalles" 'Detailles

                Label1.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label10.Text = "Proyecto" 'Project
                Label11.Text = "Pr.Nt."

                Label12.Text = "Moneda"
                Label14.Text = "Cambio fijo"
                Label15.Text = "Euro" 'Euro
                Label16.Text = "Balanza" 'Balance
                Label18.Text = "Doc. Número"
                Label19.Text = "Fecha Doc."
                Label2.Text = "Cuenta de débito" 'Debit Account
                Label21.Text = "Contabilidad - Simple a simple" 'Bookkeeping - Simple to Simple
                Label22.Text = "Rama Principal"
                Label24.Text = "Rama Adm."
                Label25.Text = "Ver: Dígito B.Artículos"
                Label26.Text = "Limpiar Filtros"
                Label3.Text = "Descripción" 'Description
                Label4.Text = "Ref nr"
                Label5.Text = "Importe" 'Amount
                Label6.Text = "Deu/Acreedore" 'Deb/Creditor
                Label7.Text = "Fecha" 'Date
                Label8.Text = "Informe Fecha" 'Report Date
                Label9.Text = "Último Número de inscripción. Inserted" 'Last Inserted  Rcd. Number

            Case "PO"
                Frame1.Text = "Conta a ser debitada" 'Account to be debited
                Frame4.Text = "Detalhes" 'Detailles

                Label1.Text = "Somente B.Items Projeto A---->Z"
                Label10.Text = "Projeto" 'Project
                Label11.Text = "Pr.Nt."

                Label12.Text = "Moeda"
                Label14.Text = "Câmbios fixo"
                Label15.Text = "Euro" 'Euro
                Label16.Text = "Saldo Da Conta" 'Balance
                Label18.Text = "Número Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Dando conta" 'Debit Account
                Label21.Text = "Contabilidadde - Simples a simples" 'Bookkeeping - Simple to Simple
                Label22.Text = "Filial Comp."
                Label24.Text = "Filial debitado"
                Label25.Text = "Visualizar: Dígito B.Itens"
                Label26.Text = "Limpar filtros" 'Clear Filters
                Label3.Text = "Descrição" 'Description
                Label4.Text = "Ref nr"
                Label5.Text = "Valor" 'Amount
                Label6.Text = "Cre/Devedores" 'Deb/Creditor
                Label7.Text = "Data" 'Date
                Label8.Text = "Data relatório" 'Report Date
                Label9.Text = "Último Número Reg. Inserida" 'Last Inserted Rcd. Number

            Case "FR"
                Frame1.Text = "Compte à débiter" 'Account to be debited
                Frame4.Text = "Détails" 'Detailles

                Label1.Text = "Uniquement le projet B.Items A---->Z"
                Label10.Text = "Projet" 'Project
                Label11.Text = "Pr.Nt."

                Label12.Text = "Devise"
                Label14.Text = "Changer fixe"
                Label15.Text = "Euro" 'Euro
                Label16.Text = "Solde du compte" 'Balance
                Label18.Text = "Nombre Doc."
                Label19.Text = "Date de Doc."
                Label2.Text = "Rendre des comptes" 'Debit Account
                Label21.Text = "Comptabilisation - simples à simples" 'Bookkeeping - Simple to Simple
                Label22.Text = "Branche Compétence"
                Label24.Text = "Branche Adm"
                ' ChrW(160) is a non-breaking space, so the space before the colon stays joined to
                ' Vue as French spacing expects.
                Label25.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label26.Text = "Effacer les filtres" 'Clear Filters
                Label3.Text = "Description" 'Description
                Label4.Text = "Ref nr"
                Label5.Text = "Montant" 'Amount
                Label6.Text = "Déb/Créancier" 'Deb/Creditor
                Label7.Text = "Date" 'Date
                Label8.Text = "Date du rapport" 'Report Date
                Label9.Text = "Dernière Nombre Reg. Inséré" 'Last Inserted Rcd. Number

            ' Italian captions are the default for IT, for an empty value and for any unlisted
            ' code.
            Case Else
                Frame1.Text = "Conto da addebitare"
                Frame4.Text = "Dettagli"

                Label1.Text = "Solo B.Items Progetto A---->Z"
                Label10.Text = "Progetto"
                Label11.Text = "PR. Nt."

                Label12.Text = "Valuta"
                Label14.Text = "Cambio Fisso"
                Label15.Text = "Euro"
                Label16.Text = "Saldo Conto"
                Label18.Text = "Numero Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Conto in Dare"
                Label21.Text = "Contabilita - Semplice a semplice"
                Label22.Text = "Sede Competenza"
                Label24.Text = "Sede Secondaria"
                Label25.Text = "Visualizza: Digit B.Items"
                Label26.Text = "Rimuovi filtri"
                Label3.Text = "Descrizione movimento"
                Label4.Text = "Ref nr"
                Label5.Text = "Importo"
                Label6.Text = "Fornitore"
                Label7.Text = "Data"
                Label8.Text = "Data report"
                Label9.Text = "Ultimo Numero Reg. inserito"
        End Select

    End Sub
End Class
