' Sets the DataGrid1 column header captions on six forms to the language held in Id_LinguaClient,
' one Sub per form. Each Sub follows the same path: it returns at once unless TreatForms.IsLd
' returns True for that form's name string, then compares Id_LinguaClient with "EN", "ES", "PO"
' and "FR", and any other value, empty included, takes the Italian captions in Case Else. Headers
' are addressed by fixed column index, so each index must match the column layout of the form's
' grid, and columns not named keep whatever header they already had. Each Sub writes only to its
' own form's grid, so the six can be called in any order and any number of times.
Partial Module TraduciPFormsCondDG_14

	''' <summary>
	''' Sets eight headers on the dettaglio_conti grid: columns 1, 4, 5, 6 and 10 through 13,
	''' written in no particular order since each assignment stands alone; columns 0, 2, 3, 7, 8 and
	''' 9 are left as they are.
	''' </summary>
	Sub TraduciFormDataGrid_dettaglio_conti()
		' With Resume Next, a failing assignment, such as an index past the grid's last column, is
		' skipped and the following headers are still set, so one bad index never blocks the rest.
		On Error Resume Next
		' The guard runs before any reference to the form, so nothing in the Select is reached
		' when IsLd returns False for this name.
		If Not TreatForms.IsLd("dettaglio_conti") Then Return
#Disable Warning BC42016 ' Conversione implicita da "String" a "Integer".
		' The compiler warning about an implicit String-to-Integer conversion is switched off only
		' around this Select line and switched back on straight after, so it stays active for the
		' rest of the file.
		Select Case Id_LinguaClient
#Enable Warning BC42016 ' Conversione implicita da "String" a "Integer".

			Case "EN"

				dettaglio_conti.DataGrid1.Columns(1).HeaderText = "Level"
				dettaglio_conti.DataGrid1.Columns(10).HeaderText = "Account"
				dettaglio_conti.DataGrid1.Columns(11).HeaderText = "Un.Meas."
				dettaglio_conti.DataGrid1.Columns(12).HeaderText = "Quantity"
				dettaglio_conti.DataGrid1.Columns(13).HeaderText = "Price"
				dettaglio_conti.DataGrid1.Columns(4).HeaderText = "Key"
				dettaglio_conti.DataGrid1.Columns(5).HeaderText = "Description"
				dettaglio_conti.DataGrid1.Columns(6).HeaderText = "Chart of Account"

			Case "ES"

				dettaglio_conti.DataGrid1.Columns(1).HeaderText = "Nivel"
				dettaglio_conti.DataGrid1.Columns(10).HeaderText = "Cuenta"
				dettaglio_conti.DataGrid1.Columns(11).HeaderText = "Unidad"
				dettaglio_conti.DataGrid1.Columns(12).HeaderText = "Quantitad"
				dettaglio_conti.DataGrid1.Columns(13).HeaderText = "Precio"
				dettaglio_conti.DataGrid1.Columns(4).HeaderText = "Clave"
				dettaglio_conti.DataGrid1.Columns(5).HeaderText = "Descripción B.Item"
				dettaglio_conti.DataGrid1.Columns(6).HeaderText = "Plan de Cuentas"

			Case "PO"

				dettaglio_conti.DataGrid1.Columns(1).HeaderText = "Nível"
				dettaglio_conti.DataGrid1.Columns(10).HeaderText = "Conta"
				dettaglio_conti.DataGrid1.Columns(11).HeaderText = "Un.medida"
				dettaglio_conti.DataGrid1.Columns(12).HeaderText = "Quantidade"
				dettaglio_conti.DataGrid1.Columns(13).HeaderText = "Preço"
				dettaglio_conti.DataGrid1.Columns(4).HeaderText = "Chave"
				dettaglio_conti.DataGrid1.Columns(5).HeaderText = "Descrição B.Item"
				dettaglio_conti.DataGrid1.Columns(6).HeaderText = "Plano de Contas"

			Case "FR"

				dettaglio_conti.DataGrid1.Columns(1).HeaderText = "Niveau"
				dettaglio_conti.DataGrid1.Columns(10).HeaderText = "Compte"
				dettaglio_conti.DataGrid1.Columns(11).HeaderText = "Un.de mesure"
				dettaglio_conti.DataGrid1.Columns(12).HeaderText = "Quantité"
				dettaglio_conti.DataGrid1.Columns(13).HeaderText = "Prix"
				dettaglio_conti.DataGrid1.Columns(4).HeaderText = "Touche"
				dettaglio_conti.DataGrid1.Columns(5).HeaderText = "Description de B.Item"
				dettaglio_conti.DataGrid1.Columns(6).HeaderText = "Tableau de compte"

			' Case Else catches every code other than the four above, including an empty or
			' unrecognised one, so the grid always receives the Italian captions rather than being
			' left untranslated.
			Case Else

				dettaglio_conti.DataGrid1.Columns(1).HeaderText = "Livello"
				dettaglio_conti.DataGrid1.Columns(10).HeaderText = "Conto"
				dettaglio_conti.DataGrid1.Columns(11).HeaderText = "Un.Mis."
				dettaglio_conti.DataGrid1.Columns(12).HeaderText = "Quantità"
				dettaglio_conti.DataGrid1.Columns(13).HeaderText = "Prezzo"
				dettaglio_conti.DataGrid1.Columns(4).HeaderText = "Chiave"
				dettaglio_conti.DataGrid1.Columns(5).HeaderText = "Descrizione B.Item"
				dettaglio_conti.DataGrid1.Columns(6).HeaderText = "Class.Piano Dei Conti"

		End Select
	End Sub

	''' <summary>
	''' Only two headers change here, column 18 for the payment type and column 4 for the due dates,
	''' so the grid must have at least 19 columns for column 18 to be reached.
	''' </summary>
	Sub TraduciFormDataGrid_CondizioniPagamento()

		On Error Resume Next
		' If column 18 is missing, Resume Next skips that line and column 4 is still renamed,
		' since the two assignments do not depend on each other.
		If Not TreatForms.IsLd("CondizioniPagamento") Then Return
#Disable Warning BC42016 ' Conversione implicita da "String" a "Integer".
		Select Case Id_LinguaClient
#Enable Warning BC42016 ' Conversione implicita da "String" a "Integer".
			Case "EN"

				CondizioniPagamento.DataGrid1.Columns(18).HeaderText = "Payment Kind"
				CondizioniPagamento.DataGrid1.Columns(4).HeaderText = "Dead-dates"

			Case "ES"

				CondizioniPagamento.DataGrid1.Columns(18).HeaderText = "Tipo de Pago"
				CondizioniPagamento.DataGrid1.Columns(4).HeaderText = "Fechas límite"

			Case "PO"

				CondizioniPagamento.DataGrid1.Columns(18).HeaderText = "Tipo de pagamento"
				CondizioniPagamento.DataGrid1.Columns(4).HeaderText = "Expiraçãos"

			Case "FR"

				CondizioniPagamento.DataGrid1.Columns(18).HeaderText = "Type de paiement"
				CondizioniPagamento.DataGrid1.Columns(4).HeaderText = "Délais"


			Case Else

				CondizioniPagamento.DataGrid1.Columns(18).HeaderText = "Tipo Pagamento"
				CondizioniPagamento.DataGrid1.Columns(4).HeaderText = "Scadenze"

		End Select
	End Sub

	''' <summary>
	''' Columns 6, 7 and 8 all get the same "excluding" caption in every language, and the last line
	''' of each case writes a short day abbreviation to column i.
	''' </summary>
	Sub TraduciFormDataGrid_CondizioniPagamentoDecorrenza()

		On Error Resume Next
		If Not TreatForms.IsLd("CondizioniPagamentoDecorrenza") Then Return
#Disable Warning BC42016 ' Conversione implicita da "String" a "Integer".
		Select Case Id_LinguaClient
#Enable Warning BC42016 ' Conversione implicita da "String" a "Integer".

			Case "EN"

				CondizioniPagamentoDecorrenza.DataGrid1.Columns(1).HeaderText = "Dead-dates"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(6).HeaderText = "Excluding"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(7).HeaderText = "Excluding"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(8).HeaderText = "Excluding"
				' i is not assigned in this method, so the column that receives "DD" is whatever
				' column i indexes at call time; an index outside the grid only makes Resume Next
				' skip this line.
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(i).HeaderText = "DD"


			Case "ES"

				CondizioniPagamentoDecorrenza.DataGrid1.Columns(1).HeaderText = "Fechas límite"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(6).HeaderText = "Excluyendo"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(7).HeaderText = "Excluyendo"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(8).HeaderText = "Excluyendo"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(i).HeaderText = "DD"


			Case "PO"

				CondizioniPagamentoDecorrenza.DataGrid1.Columns(1).HeaderText = "Expiraçãos"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(6).HeaderText = "Excluindo"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(7).HeaderText = "Excluindo"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(8).HeaderText = "Excluindo"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(i).HeaderText = "DD"


			Case "FR"

				CondizioniPagamentoDecorrenza.DataGrid1.Columns(1).HeaderText = "Délais"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(6).HeaderText = "Exclusion"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(7).HeaderText = "Exclusion"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(8).HeaderText = "Exclusion"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(i).HeaderText = "DD"


			Case Else

				CondizioniPagamentoDecorrenza.DataGrid1.Columns(1).HeaderText = "Scadenze"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(6).HeaderText = "Escluso"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(7).HeaderText = "Escluso"
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(8).HeaderText = "Escluso"
				' The Italian branch writes "GG" to column i instead of the "DD" used by the other
				' four languages.
				CondizioniPagamentoDecorrenza.DataGrid1.Columns(i).HeaderText = "GG"

		End Select
	End Sub

	''' <summary>
	''' The correction grid is the only one here whose captions run over a contiguous range, columns
	''' 0 through 7, each given a new header in every language.
	''' </summary>
	Sub TraduciFormDataGrid_correzione_contabilità()
		On Error Resume Next
		' The guard string is passed in lower case while the form is referenced below as
		' Correzione_contabilità; the only requirement on it is that it is the name IsLd returns
		' True for.
		If Not TreatForms.IsLd("correzione_contabilità") Then Return
#Disable Warning BC42016 ' Conversione implicita da "String" a "Integer".
		Select Case Id_LinguaClient
#Enable Warning BC42016 ' Conversione implicita da "String" a "Integer".

			Case "EN"

				' In English, columns 0 and 5 both carry a record-number caption ("Rec. Nr." and
				' "Rec.Nr."), differing only by the space, so both stay readable when the grid is
				' shown.
				Correzione_contabilità.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
				Correzione_contabilità.DataGrid1.Columns(1).HeaderText = "Rec. Date"
				Correzione_contabilità.DataGrid1.Columns(2).HeaderText = "Rep. Date"
				Correzione_contabilità.DataGrid1.Columns(3).HeaderText = "Description"
				Correzione_contabilità.DataGrid1.Columns(4).HeaderText = "Branch"
				Correzione_contabilità.DataGrid1.Columns(5).HeaderText = "Rec.Nr."
				Correzione_contabilità.DataGrid1.Columns(6).HeaderText = "Kind"
				Correzione_contabilità.DataGrid1.Columns(7).HeaderText = "Vat.S."

			Case "ES"

				Correzione_contabilità.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
				Correzione_contabilità.DataGrid1.Columns(1).HeaderText = "Fecha Rec."
				' The Spanish, Portuguese and French branches reuse the English "Rec. Nr." and
				' "Rep.Date" captions for columns 0 and 2, so only the other six columns differ by
				' language.
				Correzione_contabilità.DataGrid1.Columns(2).HeaderText = "Rep.Date"
				Correzione_contabilità.DataGrid1.Columns(3).HeaderText = "Descripción movimiento"
				Correzione_contabilità.DataGrid1.Columns(4).HeaderText = "Rama"
				Correzione_contabilità.DataGrid1.Columns(5).HeaderText = "N reg."
				Correzione_contabilità.DataGrid1.Columns(6).HeaderText = "Tipo"
				Correzione_contabilità.DataGrid1.Columns(7).HeaderText = "S.  Iva"

			Case "PO"

				Correzione_contabilità.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
				Correzione_contabilità.DataGrid1.Columns(1).HeaderText = "Data Rec."
				Correzione_contabilità.DataGrid1.Columns(2).HeaderText = "Rep.Date"
				Correzione_contabilità.DataGrid1.Columns(3).HeaderText = "Descrição movimento"
				Correzione_contabilità.DataGrid1.Columns(4).HeaderText = "Filial"
				Correzione_contabilità.DataGrid1.Columns(5).HeaderText = "N reg."
				Correzione_contabilità.DataGrid1.Columns(6).HeaderText = "Tipo"
				Correzione_contabilità.DataGrid1.Columns(7).HeaderText = "S.  Iva"

			Case "FR"

				Correzione_contabilità.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
				Correzione_contabilità.DataGrid1.Columns(1).HeaderText = "Date de Rec."
				Correzione_contabilità.DataGrid1.Columns(2).HeaderText = "Rep.Date"
				Correzione_contabilità.DataGrid1.Columns(3).HeaderText = "Description de mouvement"
				Correzione_contabilità.DataGrid1.Columns(4).HeaderText = "Branche"
				Correzione_contabilità.DataGrid1.Columns(5).HeaderText = "N reg."
				Correzione_contabilità.DataGrid1.Columns(6).HeaderText = "Types"
				Correzione_contabilità.DataGrid1.Columns(7).HeaderText = "S.  Iva"

			Case Else

				Correzione_contabilità.DataGrid1.Columns(0).HeaderText = "Nr.Reg."
				Correzione_contabilità.DataGrid1.Columns(1).HeaderText = "Data Reg."
				Correzione_contabilità.DataGrid1.Columns(2).HeaderText = "Data Rep."
				Correzione_contabilità.DataGrid1.Columns(3).HeaderText = "Descrizione movimento"
				Correzione_contabilità.DataGrid1.Columns(4).HeaderText = "Sede"
				Correzione_contabilità.DataGrid1.Columns(5).HeaderText = "Nr.Booking"
				Correzione_contabilità.DataGrid1.Columns(6).HeaderText = "Tipo"
				Correzione_contabilità.DataGrid1.Columns(7).HeaderText = "S.Iva"
		End Select
	End Sub

	''' <summary>
	''' Columns 1 to 4 of the exchange-rate import grid hold the ISO currency, the start and end of
	''' the validity range and the rate; column 0 and any column after 4 keep their headers.
	''' </summary>
	Sub TraduciFormDataGrid_DiffCambiInfoEuroImportaCsv()
		On Error Resume Next
		If Not TreatForms.IsLd("DiffCambiInfoEuroImportaCsv") Then Return
#Disable Warning BC42016 ' Conversione implicita da "String" a "Integer".
		Select Case Id_LinguaClient
#Enable Warning BC42016 ' Conversione implicita da "String" a "Integer".

			Case "EN"

				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Iso Curr"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "From"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Until"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Exch.Rate"

			Case "ES"

				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Iso Curr"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "Desde"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Hasta"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Tasa cambio"

			Case "PO"

				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Iso Moeda"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "De"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Até"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Taxa câmbio"

			Case "FR"

				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Taux Iso"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "De"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Jusqu"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Taux de change"

			Case Else

				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(1).HeaderText = "Iso Valuta"
				' The Italian "Da " caption ends in a space, so the column 2 header shows that
				' trailing blank in the grid.
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(2).HeaderText = "Da "
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(3).HeaderText = "Sino"
				DiffCambiInfoEuroImportaCsv.DataGrid1.Columns(4).HeaderText = "Tasso Cambio"

		End Select
	End Sub

	''' <summary>
	''' Columns 3, 4, 6 and 7 are renamed; column 5 and columns 0 to 2 are left untouched in every
	''' language.
	''' </summary>
	Sub TraduciFormDataGrid_DifferenzeCambiRegistra()
		On Error Resume Next
		If Not TreatForms.IsLd("DifferenzeCambiRegistra") Then Return
#Disable Warning BC42016 ' Conversione implicita da "String" a "Integer".
		Select Case Id_LinguaClient
#Enable Warning BC42016 ' Conversione implicita da "String" a "Integer".

			Case "EN"

				' Column 4 reads "Budget Ltem" here, while the Italian branch below gives the same
				' column the English wording "Budget Line".
				DifferenzeCambiRegistra.DataGrid1.Columns(3).HeaderText = "S/Account"
				DifferenzeCambiRegistra.DataGrid1.Columns(4).HeaderText = "Budget Ltem"
				DifferenzeCambiRegistra.DataGrid1.Columns(6).HeaderText = "Currency"
				DifferenzeCambiRegistra.DataGrid1.Columns(7).HeaderText = "Project"

			Case "ES"

				DifferenzeCambiRegistra.DataGrid1.Columns(3).HeaderText = "Descuento"
				DifferenzeCambiRegistra.DataGrid1.Columns(4).HeaderText = "Rubro"
				DifferenzeCambiRegistra.DataGrid1.Columns(6).HeaderText = "Moneda"
				DifferenzeCambiRegistra.DataGrid1.Columns(7).HeaderText = "Proyecto"

			Case "PO"

				DifferenzeCambiRegistra.DataGrid1.Columns(3).HeaderText = "Desconto"
				DifferenzeCambiRegistra.DataGrid1.Columns(4).HeaderText = "Rubrica orçamental"
				DifferenzeCambiRegistra.DataGrid1.Columns(6).HeaderText = "Moeda"
				DifferenzeCambiRegistra.DataGrid1.Columns(7).HeaderText = "Projeto"

			Case "FR"

				DifferenzeCambiRegistra.DataGrid1.Columns(3).HeaderText = "Rabais"
				DifferenzeCambiRegistra.DataGrid1.Columns(4).HeaderText = "Poste budgétaire"
				DifferenzeCambiRegistra.DataGrid1.Columns(6).HeaderText = "Monnaie"
				DifferenzeCambiRegistra.DataGrid1.Columns(7).HeaderText = "Projet"

			' As in the other Subs, any code not matched above, whatever its casing or content,
			' ends up here with the Italian captions.
			Case else

				DifferenzeCambiRegistra.DataGrid1.Columns(3).HeaderText = "S/Conto"
				DifferenzeCambiRegistra.DataGrid1.Columns(4).HeaderText = "Budget Line"
				DifferenzeCambiRegistra.DataGrid1.Columns(6).HeaderText = "Valuta"
				DifferenzeCambiRegistra.DataGrid1.Columns(7).HeaderText = "Progetto"

		End Select
	End Sub

End Module
