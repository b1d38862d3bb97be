' Loads one PartitaDoppiaExtra row, chosen by the idtransazione cell of DataGrid1's current row,
' into the form's edit controls and into class-level C_ variables, resets grid row heights on F12,
' and sets label captions from the client language code. Visualizza reads through the shared
' connection cn and leaves its results in fields such as C_Conto, C_Valuta and
' C_progettorendiconto_old. Nothing is written back to the database here.
' TraduciFormM_partitadoppia_Extra only changes captions and does not depend on any loaded data.
Partial Friend Class M_Partitadoppia_Extra
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The captions of these labels and of Frame3 are replaced per language by
	''' TraduciFormM_partitadoppia_Extra.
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
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label

	''' <summary>
	''' Holds the idprogettorendiconto of the record last shown by Visualizza. It stays 0 when that
	''' field is Null, because the failed assignment is skipped.
	''' </summary>
	Dim C_progettorendiconto_old As Double


	Private Sub Visualizza()


		' This check runs before On Error Resume Next, so it is the only point where a failing
		' grid lookup can leave the method with an error. A row without an id loads nothing.
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value) Then
			Exit Sub
		End If

		Dim AppoggioRS As New ADODB.Recordset

		' From here on, any failing statement is skipped. A missing field, a failed query or a bad
		' conversion leaves the target control or variable as it was.
		On Error Resume Next

		' N_riga is not declared locally, so the selected id remains available to other code after
		' this method returns.
		N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value

		If IsNothing.IsNt(N_riga) Then
			Exit Sub
		End If

		' Opens only the rows whose idtransazione equals the grid value, which is concatenated
		' straight into the SQL text. Every field read below comes from the first of those rows.
		AppoggioRS.Open("Select * from PartitaDoppiaExtra where idtransazione=" & N_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		' C_IdGruppo, C_SedeAmm and C_Progetto are not reset first. When the field is Null, they
		' keep the value from the previously shown record.
		If Not IsNothing.IsNt(AppoggioRS.Fields("IdGruppo").Value) Then
			C_IdGruppo = AppoggioRS.Fields("IdGruppo").Value
		End If


		' The account, contact and currency values are cleared before reading, unlike the fields
		' above. A Null in the new record therefore shows an empty combo and a 0 id, not stale
		' data.
		C_Conto = 0
		DcBItem.Text = ""
		If Not IsNothing.IsNt(AppoggioRS.Fields("idconto").Value) Then
			C_Conto = AppoggioRS.Fields("idconto").Value
			' The combo text comes from CaricaValore, which is given the conti table, an
			' expression joining nomeconto and contoreport with a space, and the key column
			' idconto with the loaded id.
			DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
		End If

		DataCombo2.Text = ""
		C_Contatto = 0
		If Not IsNothing.IsNt(AppoggioRS.Fields("idContatto").Value) Then
			C_Contatto = AppoggioRS.Fields("idContatto").Value
			DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
		End If

		If Not IsNothing.IsNt(AppoggioRS.Fields("idsedeamm").Value) Then
			C_SedeAmm = AppoggioRS.Fields("idsedeamm").Value
		End If


		DCValute.Text = ""
		C_Valuta = 0
		If Not IsNothing.IsNt(AppoggioRS.Fields("IdValuta").Value) Then
			C_Valuta = AppoggioRS.Fields("IdValuta").Value
			DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		End If

		' The date, invoice-number, description and reference text boxes are only overwritten when
		' the field has a value. Otherwise they keep whatever the previous record put there.
		If Not IsNothing.IsNt(AppoggioRS.Fields("DataFattura").Value) Then
			DataFattura.Text = AppoggioRS.Fields("DataFattura").Value
		End If

		If Not IsNothing.IsNt(AppoggioRS.Fields("DataTransazione").Value) Then
			Data.Text = AppoggioRS.Fields("DataTransazione").Value
		End If

		If Not IsNothing.IsNt(AppoggioRS.Fields("DataReport").Value) Then
			Data_report.Text = AppoggioRS.Fields("DataReport").Value
		End If

		If Not IsNothing.IsNt(AppoggioRS.Fields("NumerofatturaAcquisto").Value) Then
			NumeroFattura.Text = AppoggioRS.Fields("NumerofatturaAcquisto").Value
		End If


		' IsNumeric keeps Null or text values out of FormatNumber. For example, 12.5 is shown as
		' "12.50" under a culture with a dot decimal separator. A non-numeric amount leaves the
		' old text in place.
		If IsNumeric(AppoggioRS.Fields("importodepositi").Value) Then
			Importodepositi.Text = FormatNumber(AppoggioRS.Fields("importodepositi").Value, 2)
		End If

		If IsNumeric(AppoggioRS.Fields("importoprelievi").Value) Then
			Importoprelievi.Text = FormatNumber(AppoggioRS.Fields("importoprelievi").Value, 2)
		End If


		' The euro amounts follow the same rule as the currency amounts above, with two decimals.
		If IsNumeric(AppoggioRS.Fields("eurodepositi").Value) Then
			Eurodepositi.Text = FormatNumber(AppoggioRS.Fields("eurodepositi").Value, 2)
		End If

		If IsNumeric(AppoggioRS.Fields("europrelievi").Value) Then
			Europrelievi.Text = FormatNumber(AppoggioRS.Fields("europrelievi").Value, 2)
		End If

		If Not IsNothing.IsNt(AppoggioRS.Fields("Description").Value) Then
			' The description is kept in C_descrizione as well as in the text box.
			C_descrizione = AppoggioRS.Fields("Description").Value
			Description.Text = AppoggioRS.Fields("Description").Value
		End If


		If Not IsNothing.IsNt(AppoggioRS.Fields("Ref_Nr").Value) Then
			Ref_Nr.Text = AppoggioRS.Fields("Ref_Nr").Value
		End If

		If Not IsNothing.IsNt(AppoggioRS.Fields("idprogetto").Value) Then
			C_Progetto = AppoggioRS.Fields("idprogetto").Value
		End If

		' The reset to 0 matters for Null: converting DBNull to Double raises an error, On Error
		' Resume Next skips the assignment, and the 0 from the line above stays.
		C_progettorendiconto_old = 0
		C_progettorendiconto_old = AppoggioRS.Fields("idprogettorendiconto").Value


		' Check1 is ticked for any Spunta value that IsNothing.IsNt does not flag. The value is
		' not read as a boolean. Check3 follows the same rule for definito.
		If IsNothing.IsNt(AppoggioRS.Fields("Spunta").Value) Then
			Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			Check1.CheckState = System.Windows.Forms.CheckState.Checked
		End If

		If IsNothing.IsNt(AppoggioRS.Fields("definito").Value) Then
			Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			Check3.CheckState = System.Windows.Forms.CheckState.Checked
		End If

		' No field was changed, so the record is only read before the recordset is closed.
		AppoggioRS.Close()


	End Sub

	'******************************************
	''''DATAGRID
	'****************************************************

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

		' Errors while resizing rows are skipped, so a partly resized grid is possible.
		On Error Resume Next

		If DataGrid1 Is Nothing Then Exit Sub

		' Keys other than F12 are ignored.
		Select Case eventArgs.KeyCode
			Case System.Windows.Forms.Keys.F12
				' F12 puts the height of the rows shown, and of rows created later, back to 19.
				DataGrid1.RowTemplate.Height = 19
				For Each r As DataGridViewRow In DataGrid1.Rows
					r.Height = 19
				Next

		End Select
	End Sub

	''' <summary>
	''' Id_LinguaClient selects English ("EN"), Spanish ("ES"), Portuguese ("PO") or French ("FR").
	''' Any other value, including an empty one, falls to Case Else and gets the Italian captions.
	''' With On Error Resume Next, a caption that fails to set does not stop the remaining ones.
	''' </summary>
	Private Sub TraduciFormM_partitadoppia_Extra()
		On Error Resume Next

		Select Case Id_LinguaClient
			Case "EN"

				Frame3.Text = "Total"
				Label10.Text = "Clear filters"
				Label11.Text = "Description"
				Label12.Text = "Doc. Date"
				Label13.Text = "€ DEBIT"
				Label14.Text = "€ CREDIT"
				Label15.Text = "Branch"
				Label16.Text = "Credit"
				Label17.Text = "Debit"
				Label18.Text = "€ Balance"
				Label19.Text = "€ CREDIT"
				Label2.Text = "Report Date"
				Label20.Text = "€ DEBIT"
				Label21.Text = "Edit Currency and Euro"
				Label22.Text = "Check"
				Label24.Text = "Currency"
				Label25.Text = "Ref. Nr"
				Label27.Text = "Only B.Items Project A---->Z"
				Label28.Text = "View: Digit B.Items"
				Label29.Text = "Fixed exchange"
				Label3.Text = "Record Nr"
				Label4.Text = "Debit"
				Label5.Text = "Deb/Creditor"
				Label6.Text = "Credit"
				Label7.Text = "Doc. Number"
				Label8.Text = "Balance"
				Label9.Text = "Date"

			Case "ES"

				Frame3.Text = "Totales"
				Label10.Text = "Limpiar Filtros"
				Label11.Text = "Descripción"
				Label12.Text = "Fecha Doc."
				Label13.Text = "€ DEBE"
				Label14.Text = "€ HABER"
				Label15.Text = "Rama"
				Label16.Text = "Haber"
				Label17.Text = "Débito"
				Label18.Text = "€ Saldo"
				Label19.Text = "€ HABER"
				Label2.Text = "Informe Fecha"
				Label20.Text = "€ DEBE"
				Label21.Text = "Enmendar tarifas y Euro"
				Label22.Text = "Marque"
				Label24.Text = "Moneda"
				Label25.Text = "Ref. Nº"
				Label27.Text = "Sólo B. Elementos Proyecto A---->Z"
				Label28.Text = "Ver: Dígito B.Artículos"
				Label29.Text = "Cambio fijo"
				Label3.Text = "Nr. Registro"
				Label4.Text = "Débito"
				Label5.Text = "Deb/Acreedor"
				Label6.Text = "Haber"
				Label7.Text = "Doc. Número"
				Label8.Text = "Saldos"
				Label9.Text = "Fecha"

			Case "PO"

				Frame3.Text = "Totais"
				Label10.Text = "Limpar filtros"
				Label11.Text = "Descrição"
				Label12.Text = "Data Doc."
				Label13.Text = "€ DARE"
				Label14.Text = "HAVE €"
				Label15.Text = "Filial"
				Label16.Text = "Have"
				Label17.Text = "Débito"
				Label18.Text = "€ Balanço"
				Label19.Text = "HAVE €"
				Label2.Text = "Data do relatório"
				Label20.Text = "€ DARE"
				Label21.Text = "Correção Moeda e Euro"
				Label22.Text = "Marca"
				Label24.Text = "Moeda"
				Label25.Text = "Ref. Nº"
				Label27.Text = "Somente B.Items Projeto A---->Z"
				Label28.Text = "Visualizar: Dígito B.Itens"
				Label29.Text = "Câmbios fixo"
				Label3.Text = "Nr. Inscrição"
				Label4.Text = "Débito"
				Label5.Text = "Cre/Devedores"
				Label6.Text = "Have"
				Label7.Text = "Número Doc."
				Label8.Text = "Saldos"
				Label9.Text = "Data"

			Case "FR"

				Frame3.Text = "Totaux"
				Label10.Text = "Effacer les filtres"
				Label11.Text = "Description"
				Label12.Text = "Date de Doc."
				Label13.Text = "€ DARE"
				Label14.Text = "HAVE €"
				Label15.Text = "Branche"
				Label16.Text = "Crédit"
				Label17.Text = "Donner"
				Label18.Text = "€ Solde"
				Label19.Text = "HAVE €"
				Label2.Text = "Date du rapport"
				Label20.Text = "€ DARE"
				Label21.Text = "Correction de Monnaie et Euro"
				Label22.Text = "Chèque"
				Label24.Text = "Devise"
				Label25.Text = "Réf. N°"
				Label27.Text = "Uniquement le projet B.Items A---->Z"
				' ChrW(160) is a non-breaking space. It keeps the space before and after the
				' colon, as French typography places them, without letting the label wrap there.
				Label28.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
				Label29.Text = "Changer fixe"
				Label3.Text = "Nr inscription"
				Label4.Text = "Donner"
				Label5.Text = "Déb/Créancier"
				Label6.Text = "Crédit"
				Label7.Text = "Nombre Doc."
				Label8.Text = "Soldes"
				Label9.Text = "Date"

			Case Else

				Frame3.Text = "Totali"
				Label10.Text = "Elimina Filtri"
				Label11.Text = "Descrizione"
				Label12.Text = "Data Doc."
				Label13.Text = "€ DARE"
				Label14.Text = "€ AVERE"
				Label15.Text = "Sede"
				Label16.Text = "Avere"
				Label17.Text = "Dare"
				Label18.Text = "€ Saldo"
				Label19.Text = "€ AVERE"
				Label2.Text = "Data report"
				Label20.Text = "€ DARE"
				Label21.Text = "Correzione Valuta ed Euro"
				Label22.Text = "Spunta"
				Label24.Text = "Valuta"
				Label25.Text = "Ref. Nr"
				Label27.Text = "Solo B.Items Progetto A---->Z"
				Label28.Text = "Visualizza: Digit B.Items"
				Label29.Text = "Cambio Fisso"
				Label3.Text = "Nr.Registrazione"
				Label4.Text = "Dare"
				Label5.Text = "Fornitore"
				Label6.Text = "Avere"
				Label7.Text = "Numero Doc."
				Label8.Text = "Saldo"
				Label9.Text = "Data"

		End Select

	End Sub


End Class
