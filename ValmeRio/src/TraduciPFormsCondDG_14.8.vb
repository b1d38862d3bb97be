' Sets the column header captions of two data grids on each of two forms to the language chosen by
' Id_LinguaClient, with one sub per form. Each sub first passes its form's name to TreatForms.IsLd
' and returns at once when that gives False. It then picks a block of captions by language code:
' EN, ES, PO and FR have their own blocks, and every other code gets the Italian captions. Both
' forms share the same caption texts. DataGrid2 uses the same column indexes on both forms, while
' ElaboraBudgetFissoProgetto's DataGrid1 holds each caption one column to the right of
' ElaboraForfait's. Only header text is assigned; column order, widths and data are left as they
' are.
Partial Module TraduciPFormsCondDG_14
	''' <summary>
	''' Relabels DataGrid1 columns 5 to 10 and DataGrid2 columns 1, 2 and 4 to 9 of
	''' ElaboraBudgetFissoProgetto. Columns with other indexes, such as DataGrid2 column 3 if the
	''' grid has one, keep whatever header they already had. Calling it again after Id_LinguaClient
	''' changes overwrites the same columns with the new language.
	''' </summary>
	Public Sub TraduciFormDataGrid_ElaboraBudgetFissoProgetto()
		' With Resume Next, an assignment that raises an error is skipped and the following
		' assignments still run. One such case is a column index the grid lacks. A partly
		' relabelled header row therefore shows no error message.
		On Error Resume Next
		' The name string is the only link between this check and the form used below. If the form
		' is renamed, this literal must change with it, or the check will be made for a name that
		' no longer matches the form.
		If TreatForms.IsLd("ElaboraBudgetFissoProgetto") = False Then Exit Sub
		' Exactly one block runs, chosen by comparing against the literal codes EN, ES, PO and FR.
		' Any other value falls to Case Else, which holds the Italian captions.
		Select Case Id_LinguaClient
			Case "EN" '====================================
				' The runs of two or three spaces inside the captions are part of the strings
				' shown to the user, so trimming them changes the header text.
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(10).HeaderText = "New   Debit Note"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(5).HeaderText = "Charges   shared"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(6).HeaderText = "Charges   Entered"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Charges  lump sum  entered"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Charges  lump sum  entered"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(8).HeaderText = "Total   Package"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(9).HeaderText = "Debit   Note  to Print"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(9).HeaderText = "Debit   Note  to Print"


				' In every language block, and in ElaboraForfait too, DataGrid2 uses the indexes
				' 1, 2 and 4 to 9. A column added to or moved in this grid therefore needs every
				' block updated.
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(1).HeaderText = "Project"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(2).HeaderText = "DN Nr."
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(4).HeaderText = "Budget Ltem"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(5).HeaderText = "Date Note"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(6).HeaderText = "Lumpsum  package"
				' ChrW(160) is the no-break space U+00A0, not an ordinary space. This caption
				' mixes both kinds, so retyping it with plain spaces yields a different string.
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(7).HeaderText = "Taxable " & ChrW(160) & "  " & ChrW(160) & "Lump sum"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(8).HeaderText = "Amount"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(9).HeaderText = "Description"

			' The ES, PO and FR blocks set the same column indexes as the EN block, each with its
			' own texts. Keeping the blocks aligned index by index is what lets a language switch
			' relabel the same set of columns.
			Case "ES" '====================================
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(10).HeaderText = "Nueva   Nota débito"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(5).HeaderText = "Cargos   Reponerse"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(6).HeaderText = "Cargos   reg."
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Cargos forfait  Reg."
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Cargos forfait  Reg."
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(8).HeaderText = "Total   dpaquete"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(9).HeaderText = "Nota   imprimir"


				ElaboraBudgetFissoProgetto.DataGrid2.Columns(1).HeaderText = "Proyecto"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(4).HeaderText = "Rubro"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(5).HeaderText = "Fecha Nota"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(6).HeaderText = "Paquete   lumpsum"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(7).HeaderText = "Suma global   imponible"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(8).HeaderText = "Importe"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(9).HeaderText = "Descripción"

			Case "PO" '====================================
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(10).HeaderText = "Novo   Nota de Débito"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(5).HeaderText = "Despesas   Recuperate"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(6).HeaderText = "Despesas   Reg"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Despesas forfait  Reg."
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Despesas forfait  Reg."
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(8).HeaderText = "Pacote   Total"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(9).HeaderText = "Debit Nota  para Imprimir"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(9).HeaderText = "Debit Nota  para Imprimir"


				ElaboraBudgetFissoProgetto.DataGrid2.Columns(1).HeaderText = "Projeto"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(4).HeaderText = "Rubrica orçamental"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(5).HeaderText = "Data Nota"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(6).HeaderText = "Pacote   Lumpsum"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(7).HeaderText = "Montante fixo   tributável"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(8).HeaderText = "Valor"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(9).HeaderText = "Descrição"

			Case "FR" '====================================
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(10).HeaderText = "Nouveau   note de débit"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(5).HeaderText = "Charges   récupérer"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(6).HeaderText = "Charges   registré"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Charges forfait  Registré"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Charges forfait  Registré"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(8).HeaderText = "Total   l'offre"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(9).HeaderText = "Debit   à Imprimer"


				ElaboraBudgetFissoProgetto.DataGrid2.Columns(1).HeaderText = "Projet"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(4).HeaderText = "Poste budgétaire"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(5).HeaderText = "Date Note"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(6).HeaderText = "Forfait   Lumpsum"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(7).HeaderText = "Imposable   forfaitaire"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(8).HeaderText = "Montant"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(9).HeaderText = "Description"
			' Case Else writes the Italian captions. Any code not matched above also ends up here,
			' so this block is the default for the form.
			Case Else '====================================
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(10).HeaderText = "Note   da Aggiungere"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(10).HeaderText = "Note   da Aggiungere"
				' Between "Spese" and "Recuperate" there is one ordinary space, then two no-break
				' spaces, then two more ordinary spaces. Other languages use plain spaces in this
				' position.
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(5).HeaderText = "Spese " & ChrW(160) & ChrW(160) & "  Recuperate"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(6).HeaderText = "Spese " & ChrW(160) & "  Registrate"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Spese Forfait  Registrate"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(7).HeaderText = "Spese Forfait  Registrate"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(8).HeaderText = "Totale " & ChrW(160) & "  Forfait"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(9).HeaderText = "Note   da Stampare"
				ElaboraBudgetFissoProgetto.DataGrid1.Columns(9).HeaderText = "Note   da Stampare"


				ElaboraBudgetFissoProgetto.DataGrid2.Columns(1).HeaderText = "Progetto"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(2).HeaderText = "N.Nota"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(4).HeaderText = "Budget Line"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(5).HeaderText = "Data Nota"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(6).HeaderText = "Quota " & ChrW(160) & "  " & ChrW(160) & "forfait"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(7).HeaderText = "Imponibile " & ChrW(160) & "  " & ChrW(160) & "forfait"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(8).HeaderText = "Importo"
				ElaboraBudgetFissoProgetto.DataGrid2.Columns(9).HeaderText = "Descrizione"
		End Select
	End Sub
	''' <summary>
	''' Does the same job for the ElaboraForfait form. DataGrid1 gets the same captions as
	''' ElaboraBudgetFissoProgetto, but at indexes 4 to 9 instead of 5 to 10. For example, "New
	''' Debit Note" in EN sits at column 9 here instead of 10, and "Charges   shared" moves from 5
	''' to 4.
	''' </summary>
	Public Sub TraduciFormDataGrid_ElaboraForfait()
		' As in ElaboraBudgetFissoProgetto's sub, a failing header assignment is skipped silently
		' and the rest of the chosen block still runs.
		On Error Resume Next
		' Returns before ElaboraForfait is touched when TreatForms.IsLd gives False for this name.
		If TreatForms.IsLd("ElaboraForfait") = False Then Exit Sub
		' Uses the same language selection as the other sub: four explicit codes, with every other
		' value getting the Italian captions.
		Select Case Id_LinguaClient
			Case "EN" '====================================
				' DataGrid1 here starts at column 4, so columns below that index keep their
				' existing header text.
				ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Charges   shared"
				ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Charges   Entered"
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Charges  lump sum  entered"
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Charges  lump sum  entered"
				ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Total   Package"
				ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit   Note  to Print"
				ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit   Note  to Print"
				' On this form the new debit note caption is the last one set on DataGrid1, at
				' column 9. It comes directly after the note-to-print caption at column 8.
				ElaboraForfait.DataGrid1.Columns(9).HeaderText = "New   Debit Note"
				' DataGrid2 uses the same indexes and texts as in ElaboraBudgetFissoProgetto.
				' Keeping the two forms' headers identical therefore means editing both subs.
				ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Project"
				ElaboraForfait.DataGrid2.Columns(2).HeaderText = "DN Nr."
				ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Budget Ltem"
				ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Date Note"
				ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Lumpsum  package"
				' Between "Taxable" and "Lump sum" there is one space, then a no-break space, then
				' two spaces, then a no-break space. Retyping it with plain spaces changes the
				' stored text.
				ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Taxable " & ChrW(160) & "  " & ChrW(160) & "Lump sum"
				ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Amount"
				ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Description"
			Case "ES" '====================================
				ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Cargos   Reponerse"
				ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Cargos   reg."
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Cargos forfait  Reg."
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Cargos forfait  Reg."
				ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Total   dpaquete"
				ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Nota   imprimir"
				ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Nueva   Nota débito"
				ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Proyecto"
				ElaboraForfait.DataGrid2.Columns(2).HeaderText = "N Nota"
				ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Rubro"
				ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Fecha Nota"
				ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Paquete   lumpsum"
				ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Suma global   imponible"
				ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Importe"
				ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Descripción"
			Case "PO" '====================================
				ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Despesas   Recuperate"
				ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Despesas   Reg"
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Despesas forfait  Reg."
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Despesas forfait  Reg."
				ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Pacote   Total"
				ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit Nota  para Imprimir"
				ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit Nota  para Imprimir"
				ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Novo   Nota de Débito"
				ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Projeto"
				ElaboraForfait.DataGrid2.Columns(2).HeaderText = "N Nota"
				ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Rubrica orçamental"
				ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Data Nota"
				ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Pacote   Lumpsum"
				ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Montante fixo   tributável"
				ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Valor"
				ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Descrição"
			Case "FR" '====================================
				ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Charges   récupérer"
				ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Charges   registré"
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Charges forfait  Registré"
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Charges forfait  Registré"
				ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Total   l'offre"
				ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Debit   à Imprimer"
				ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Nouveau   note de débit"
				ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Projet"
				ElaboraForfait.DataGrid2.Columns(2).HeaderText = "N Nota"
				ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Poste budgétaire"
				ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Date Note"
				ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Forfait   Lumpsum"
				ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Imposable   forfaitaire"
				ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Montant"
				ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Description"
			' This default block writes the Italian captions and is used for any language code not
			' matched above.
			Case Else '====================================
				' This caption uses the same mix as in the other sub's Italian block: one ordinary
				' space, two no-break spaces and two ordinary spaces.
				ElaboraForfait.DataGrid1.Columns(4).HeaderText = "Spese " & ChrW(160) & ChrW(160) & "  Recuperate"
				ElaboraForfait.DataGrid1.Columns(5).HeaderText = "Spese " & ChrW(160) & "  Registrate"
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Spese Forfait  Registrate"
				ElaboraForfait.DataGrid1.Columns(6).HeaderText = "Spese Forfait  Registrate"
				ElaboraForfait.DataGrid1.Columns(7).HeaderText = "Totale " & ChrW(160) & "  Forfait"
				ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Note   da Stampare"
				ElaboraForfait.DataGrid1.Columns(8).HeaderText = "Note   da Stampare"
				ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Note   da Aggiungere"
				ElaboraForfait.DataGrid1.Columns(9).HeaderText = "Note   da Aggiungere"
				' These Italian DataGrid2 captions match those of ElaboraBudgetFissoProgetto index
				' by index.
				ElaboraForfait.DataGrid2.Columns(1).HeaderText = "Progetto"
				ElaboraForfait.DataGrid2.Columns(2).HeaderText = "N.Nota"
				ElaboraForfait.DataGrid2.Columns(4).HeaderText = "Budget Line"
				ElaboraForfait.DataGrid2.Columns(5).HeaderText = "Data Nota"
				' "Quota" and "forfait" are separated by a space, a no-break space, two spaces and
				' another no-break space, in that order.
				ElaboraForfait.DataGrid2.Columns(6).HeaderText = "Quota " & ChrW(160) & "  " & ChrW(160) & "forfait"
				ElaboraForfait.DataGrid2.Columns(7).HeaderText = "Imponibile " & ChrW(160) & "  " & ChrW(160) & "forfait"
				ElaboraForfait.DataGrid2.Columns(8).HeaderText = "Importo"
				ElaboraForfait.DataGrid2.Columns(9).HeaderText = "Descrizione"
		End Select
	End Sub
End Module
