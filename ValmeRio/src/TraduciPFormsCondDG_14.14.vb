' Sets the column header text of the data grids on four forms, with one public Sub for each form.
' Each Sub first asks TreatForms.IsLd whether the form named by its string is loaded, and returns
' without touching any grid if it is not. It then picks a label set from the value of
' Id_LinguaClient: EN, ES, PO and FR each have their own branch, and any other value takes the
' Case Else labels. The Subs share no state apart from reading Id_LinguaClient, and they can run
' in any order. Calling one again after Id_LinguaClient changes rewrites its headers in the new
' language.
Partial Module TraduciPFormsCondDG_14

	''' <summary>
	''' Labels columns 1, 2 and 4 to 7 of DataGrid1, and columns 0 and 3 keep whatever header they
	''' already have. Every branch writes the same six indices, so a column moved in the grid must
	''' be moved in all five branches.
	''' </summary>
	Public Sub TraduciFormDataGrid_M_Partitadoppia_Ripartisci()
		' With resume-next error handling, an index beyond the grid's column count raises an error
		' that is swallowed. The remaining headers are still set, and the caller sees no failure.
		On Error Resume Next

		Dim nomeForm As String = "M_Partitadoppia_Ripartisci"
		' The literal form name must match what TreatForms.IsLd checks. When the check returns
		' False, the Sub ends before any grid is referenced.
		If Not TreatForms.IsLd(nomeForm) Then
			Exit Sub
		End If

		' Id_LinguaClient is compared with the four codes in order, and the first match wins. For
		' example, a value of "DE" matches none of them and falls through to the Case Else labels.
		Select Case Id_LinguaClient

			Case "EN"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(1).HeaderText = "Account"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(2).HeaderText = "Budget Ltem"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(4).HeaderText = "Description"
				' Ref_Nr is written identically in every branch, so column 5 reads the same in all
				' languages.
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(6).HeaderText = "Debit"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(7).HeaderText = "Credit"

			Case "ES"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(1).HeaderText = "Cuenta"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(2).HeaderText = "Rubro"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(4).HeaderText = "Descripción"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(6).HeaderText = "Débito"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(7).HeaderText = "Haber"

			Case "PO"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(1).HeaderText = "Conta"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(2).HeaderText = "Rubrica orçamental"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(4).HeaderText = "Descrição"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(6).HeaderText = "Dar"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(7).HeaderText = "Have"

			Case "FR"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(1).HeaderText = "Compte"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(2).HeaderText = "Poste budgétaire"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(4).HeaderText = "Description"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(6).HeaderText = "Donner"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(7).HeaderText = "Avoir"

			Case Else
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(1).HeaderText = "Conto"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(2).HeaderText = "Budget Line"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(4).HeaderText = "Descrizione"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(6).HeaderText = "Dare"
				M_Partitadoppia_Ripartisci.DataGrid1.Columns(7).HeaderText = "Avere"

		End Select

	End Sub
	''' <summary>
	''' Labels two grids: DataGrid1 columns 1 to 7 and DataGrid2 columns 1 to 4. DataGrid2 repeats
	''' DataGrid1's first three labels and gives column 4 a balance heading. Column 0 of both grids
	''' is never written.
	''' </summary>
	Public Sub TraduciFormDataGrid_M_Partitadoppia_RipartisciPatr()
		' An error on any single header assignment, in either grid, is skipped, and execution goes
		' on with the next assignment.
		On Error Resume Next

		Dim nomeForm As String = "M_Partitadoppia_RipartisciPatr"
		' Nothing in either grid is relabelled unless TreatForms.IsLd reports this form name as
		' loaded.
		If Not TreatForms.IsLd(nomeForm) Then
			Exit Sub
		End If

		' Each branch sets both grids, so a language gets a complete label set only when its
		' branch is reached.
		Select Case Id_LinguaClient

			Case "EN"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(1).HeaderText = "Project"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(2).HeaderText = "Branch"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(3).HeaderText = "Field"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(4).HeaderText = "Description"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(6).HeaderText = "Debit"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(7).HeaderText = "Credit"

				' DataGrid2 is written after DataGrid1 in the same branch. Because errors resume
				' at the next statement, these lines still run even if some DataGrid1 assignment
				' failed.
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(1).HeaderText = "Project"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(2).HeaderText = "Branch"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(3).HeaderText = "Field"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(4).HeaderText = "Balance"

			Case "ES"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(1).HeaderText = "Proyecto"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(2).HeaderText = "Rama"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(3).HeaderText = "Rama"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(4).HeaderText = "Descripción"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(6).HeaderText = "Débito"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(7).HeaderText = "Haber"

				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(1).HeaderText = "Proyecto"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(2).HeaderText = "Rama"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(3).HeaderText = "Rama"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(4).HeaderText = "Saldos"

			Case "PO"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(1).HeaderText = "Projeto"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(2).HeaderText = "Filial"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(3).HeaderText = "Filial"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(4).HeaderText = "Descrição"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(6).HeaderText = "Dar"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(7).HeaderText = "Have"

				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(1).HeaderText = "Projeto"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(2).HeaderText = "Filial"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(3).HeaderText = "Filial"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(4).HeaderText = "Saldos"

			Case "FR"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(1).HeaderText = "Projet"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(2).HeaderText = "Branche"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(3).HeaderText = "Branche"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(4).HeaderText = "Description"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(6).HeaderText = "Donner"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(7).HeaderText = "Avoir"

				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(1).HeaderText = "Projet"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(2).HeaderText = "Branche"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(3).HeaderText = "Branche"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(4).HeaderText = "Soldes"

			' These are the default labels, used whenever Id_LinguaClient is not EN, ES, PO or FR.
			Case Else
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(1).HeaderText = "Progetto"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(2).HeaderText = "Sede"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(3).HeaderText = "Sede Amm."
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(4).HeaderText = "Descrizione"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(5).HeaderText = "Ref_Nr"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(6).HeaderText = "Dare"
				M_Partitadoppia_RipartisciPatr.DataGrid1.Columns(7).HeaderText = "Avere"

				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(1).HeaderText = "Progetto"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(2).HeaderText = "Sede"
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(3).HeaderText = "Sede Amm."
				M_Partitadoppia_RipartisciPatr.DataGrid2.Columns(4).HeaderText = "Saldo"


		End Select

	End Sub
	''' <summary>
	''' Labels DataGrid1 columns 1 to 6 only. From Description onward, the indices are one lower
	''' than in TraduciFormDataGrid_M_Partitadoppia_Ripartisci: 3 to 6 instead of 4 to 7. Column 0
	''' is left as it is.
	''' </summary>
	Public Sub TraduciFormDataGrid_m_Ripartisci()
		' A missing column index or grid makes only that assignment fail silently, and the rest of
		' the branch continues.
		On Error Resume Next

		Dim nomeForm As String = "m_Ripartisci"
		' The Sub ends here when TreatForms.IsLd returns False for this name, so the M_Ripartisci
		' grid keeps its current headers.
		If Not TreatForms.IsLd(nomeForm) Then
			Exit Sub
		End If

		' The same four codes and default branch as the other Subs choose which six labels are
		' written.
		Select Case Id_LinguaClient

			Case "EN"
				M_Ripartisci.DataGrid1.Columns(1).HeaderText = "Account"
				M_Ripartisci.DataGrid1.Columns(2).HeaderText = "Budget Ltem"
				M_Ripartisci.DataGrid1.Columns(3).HeaderText = "Description"
				M_Ripartisci.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
				M_Ripartisci.DataGrid1.Columns(5).HeaderText = "Debit"
				M_Ripartisci.DataGrid1.Columns(6).HeaderText = "Credit"

			Case "ES"
				M_Ripartisci.DataGrid1.Columns(1).HeaderText = "Cuenta"
				M_Ripartisci.DataGrid1.Columns(2).HeaderText = "Rubro"
				M_Ripartisci.DataGrid1.Columns(3).HeaderText = "Descripción"
				M_Ripartisci.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
				M_Ripartisci.DataGrid1.Columns(5).HeaderText = "Débito"
				M_Ripartisci.DataGrid1.Columns(6).HeaderText = "Haber"

			Case "PO"
				M_Ripartisci.DataGrid1.Columns(1).HeaderText = "Conta"
				M_Ripartisci.DataGrid1.Columns(2).HeaderText = "Rubrica orçamental"
				M_Ripartisci.DataGrid1.Columns(3).HeaderText = "Descrição"
				M_Ripartisci.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
				M_Ripartisci.DataGrid1.Columns(5).HeaderText = "Dar"
				M_Ripartisci.DataGrid1.Columns(6).HeaderText = "Have"

			Case "FR"
				M_Ripartisci.DataGrid1.Columns(1).HeaderText = "Compte"
				M_Ripartisci.DataGrid1.Columns(2).HeaderText = "Poste budgétaire"
				M_Ripartisci.DataGrid1.Columns(3).HeaderText = "Description"
				M_Ripartisci.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
				M_Ripartisci.DataGrid1.Columns(5).HeaderText = "Donner"
				M_Ripartisci.DataGrid1.Columns(6).HeaderText = "Avoir"

			' Any Id_LinguaClient value outside the four codes ends up here, so these labels are
			' the grid's default headers.
			Case Else
				M_Ripartisci.DataGrid1.Columns(1).HeaderText = "Conto"
				M_Ripartisci.DataGrid1.Columns(2).HeaderText = "Budget Line"
				M_Ripartisci.DataGrid1.Columns(3).HeaderText = "Descrizione"
				M_Ripartisci.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
				M_Ripartisci.DataGrid1.Columns(5).HeaderText = "Dare"
				M_Ripartisci.DataGrid1.Columns(6).HeaderText = "Avere"

		End Select

	End Sub
	''' <summary>
	''' Labels DataGrid1 columns 1, 2 and 5 to 8, leaving columns 0, 3 and 4 with their existing
	''' headers. The texts match the other budget-line grids, but from Description onward they sit
	''' three indices higher than in TraduciFormDataGrid_m_Ripartisci: 5 to 8 instead of 3 to 6.
	''' </summary>
	Public Sub TraduciFormDataGrid_m_RipartisciCor()
		' Resume-next handling keeps a failing header assignment from ending the Sub early, so
		' later columns are still labelled.
		On Error Resume Next

		Dim nomeForm As String = "m_RipartisciCor"
		' The check uses the string "m_RipartisciCor", while the grid is reached through
		' M_RipartisciCor. Renaming either one means updating the other, so that TreatForms.IsLd
		' and the assignments still refer to the same form.
		If Not TreatForms.IsLd(nomeForm) Then
			Exit Sub
		End If

		' The labels are chosen from Id_LinguaClient when the Sub is called. A later change of
		' language takes effect only if this Sub is called again.
		Select Case Id_LinguaClient

			Case "EN"
				M_RipartisciCor.DataGrid1.Columns(1).HeaderText = "Account"
				M_RipartisciCor.DataGrid1.Columns(2).HeaderText = "Budget Ltem"
				M_RipartisciCor.DataGrid1.Columns(5).HeaderText = "Description"
				M_RipartisciCor.DataGrid1.Columns(6).HeaderText = "Ref_Nr"
				M_RipartisciCor.DataGrid1.Columns(7).HeaderText = "Debit"
				M_RipartisciCor.DataGrid1.Columns(8).HeaderText = "Credit"

			Case "ES"
				M_RipartisciCor.DataGrid1.Columns(1).HeaderText = "Cuenta"
				M_RipartisciCor.DataGrid1.Columns(2).HeaderText = "Rubro"
				M_RipartisciCor.DataGrid1.Columns(5).HeaderText = "Descripción"
				M_RipartisciCor.DataGrid1.Columns(6).HeaderText = "Ref_Nr"
				M_RipartisciCor.DataGrid1.Columns(7).HeaderText = "Débito"
				M_RipartisciCor.DataGrid1.Columns(8).HeaderText = "Haber"

			Case "PO"
				M_RipartisciCor.DataGrid1.Columns(1).HeaderText = "Conta"
				M_RipartisciCor.DataGrid1.Columns(2).HeaderText = "Rubrica orçamental"
				M_RipartisciCor.DataGrid1.Columns(5).HeaderText = "Descrição"
				M_RipartisciCor.DataGrid1.Columns(6).HeaderText = "Ref_Nr"
				M_RipartisciCor.DataGrid1.Columns(7).HeaderText = "Dar"
				M_RipartisciCor.DataGrid1.Columns(8).HeaderText = "Have"

			Case "FR"
				M_RipartisciCor.DataGrid1.Columns(1).HeaderText = "Compte"
				M_RipartisciCor.DataGrid1.Columns(2).HeaderText = "Poste budgétaire"
				M_RipartisciCor.DataGrid1.Columns(5).HeaderText = "Description"
				M_RipartisciCor.DataGrid1.Columns(6).HeaderText = "Ref_Nr"
				M_RipartisciCor.DataGrid1.Columns(7).HeaderText = "Donner"
				M_RipartisciCor.DataGrid1.Columns(8).HeaderText = "Avoir"

			' These are the default labels for the grid, applied when Id_LinguaClient is not one
			' of the four codes above.
			Case Else
				M_RipartisciCor.DataGrid1.Columns(1).HeaderText = "Conto"
				M_RipartisciCor.DataGrid1.Columns(2).HeaderText = "Budget Line"
				M_RipartisciCor.DataGrid1.Columns(5).HeaderText = "Descrizione"
				M_RipartisciCor.DataGrid1.Columns(6).HeaderText = "Ref_Nr"
				M_RipartisciCor.DataGrid1.Columns(7).HeaderText = "Dare"
				M_RipartisciCor.DataGrid1.Columns(8).HeaderText = "Avere"

		End Select

	End Sub

End Module
