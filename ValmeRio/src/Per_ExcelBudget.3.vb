' Writes the project budget workbook's header block and its account-group header rows through
' Excel automation, using the shared ADO recordsets and module-level counters.
' Controlla_Livelli_BI scans the ContoReport codes in rrcd30 to record where each dot-separated
' level ends, in arrayLivelli. Intestazione_A and Intestazione_B cut each code at those lengths to
' name level-1 and level-2 groups. Row cursor z and the Riga_Inizio start rows are shared state
' that Azzera resets between exports.
Imports Microsoft.VisualBasic
Imports System
Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Module Per_ExcelBudget

#Region "Esportazione del budget-Exel"
	Public Sub Controlla_Livelli_BI()
		On Error GoTo Errore

		' Level boundaries are taken from the first record. Later records can only add deeper
		' levels.
		If rrcd30.EOF = True Then Exit Sub

		LivelloN = 0
		ContaLivelli = 0
		For iii = 0 To 3
			arrayLivelli(iii) = 0
		Next iii

		' Example: "01.02.03" has dots at positions 3 and 6, which stores 2 in arrayLivelli(1) and
		' 5 in arrayLivelli(2).
		For iii = 1 To Len(rrcd30("ContoReport").Value)
			If Mid(rrcd30("ContoReport").Value, iii, 1) = "." Then
				ContaLivelli = ContaLivelli + 1
				' The check comes before the store, so LivelloN never passes 3 and arrayLivelli is
				' never written past index 3.
				If ContaLivelli > 3 Then GoTo Fine
				LivelloN = LivelloN + 1
				arrayLivelli(LivelloN) = iii - 1
			End If
		Next iii

		Do Until rrcd30.EOF = True
			rrcd30.MoveNext()
			If rrcd30.EOF = True Then Exit Sub

			For iii = arrayLivelli(LivelloN) + 2 To Len(rrcd30("ContoReport").Value)
				If Mid(rrcd30("ContoReport").Value, iii, 1) = "." Then
					ContaLivelli = ContaLivelli + 1
					If ContaLivelli > 3 Then GoTo Fine
					LivelloN = LivelloN + 1
					' Here too the stored value is the length of the code before this dot.
					arrayLivelli(LivelloN) = iii - 1
				End If
			Next iii
			If rrcd30.EOF = True Then Exit Sub
		Loop

Fine:
		' Reached on a fourth dot, where the count is 4. It is capped back to 3 and rrcd30 is
		' rewound for the header routines.
		If ContaLivelli > 3 Then ContaLivelli = 3
		rrcd30.MoveFirst()
		Exit Sub
Errore:
		' With the handler in place, a failing line is skipped and the scan continues.
		Resume Next
	End Sub

	Public Sub Intesta_Progetto(ByRef DateArray() As Date, Optional ByRef N_Interim As Integer = Nothing)

		tblinput1 = "Select * from progetti where id = " & CStr(Id_Progetto)
		rrcd0.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		Try

		' The project is looked up by Id_Progetto. Closing in Finally releases rrcd0 even if a
		' cell write fails.
		rrcd0.MoveFirst()
		numero = rrcd0("Number").Value
		MyXl.Application.Cells(1, 2).Value = "Project :"
		MyXl.Application.Cells(1, 3).Value = rrcd0("Titolobreve").Value

		If IsNt(rrcd0("projectlocation").Value) = False Then
			MyXl.Application.Cells(2, 2).Value = "Project Location :"
			MyXl.Application.Cells(2, 3).Value = rrcd0("projectlocation").Value
		End If
		If IsNt(rrcd0("kindofproject").Value) = False Then
			MyXl.Application.Cells(3, 2).Value = "Kind of Project"
			MyXl.Application.Cells(3, 3).Value = rrcd0("kindofproject").Value
		End If
		If IsNt(rrcd0("Number").Value) = False Then
			MyXl.Application.Cells(4, 2).Value = "Project Number:"
			MyXl.Application.Cells(4, 3).Value = Replace((rrcd0("Number").Value), "_", " ")
		End If
		MyXl.Application.Cells(5, 2).Value = "Project Duration: "
		MyXl.Application.Cells(5, 3).Value = "From " & rrcd0("IdDateStart").Value & " to " & rrcd0("IdDateEnd").Value
		If IsNt(rrcd0("IdDateProroga").Value) = False Then
			' The extension date is appended only when it differs from the planned end date.
			If Not (rrcd0("IdDateProroga").Value = rrcd0("IdDateEnd").Value) Then MyXl.Application.Cells(5, 3).Value = MyXl.Application.Cells(5, 3).Value & " Extention until " & rrcd0("IdDateProroga").Value
		End If

		If IsNt(N_Interim) = False Then
			' N_Interim defaults to 0. The period end is read from index N_Interim - 1 of
			' DateArray, and the start always from index 17.
			MyXl.Application.Cells(3, 5).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
		End If

		If TreatForms.IsLd("gestione_budgettabun") = True Then
		End If

		' These writes run after the DateArray one and target the same cell, so an open report
		' form's dates replace it.
		If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then MyXl.Application.Cells(3, 5).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text

		If TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then MyXl.Application.Cells(3, 5).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text

		If IsNt(N_revisione) = False Then MyXl.Application.Cells(6, 4).Value = "Revision of Budget Nr. " & CStr(N_revisione)

		Finally
		rrcd0.Close()
		End Try
		MyXl.Application.Cells(6, 2).Font.Bold = True
		' Written after rrcd0 is closed. The currency description is looked up separately by
		' Id_Valuta.
		MyXl.Application.Cells(6, 2).Value = "Currency : " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
	End Sub
	''' <summary>
	''' The loop bounds 20 and 100 assume arrayColonne and the arrayRighe arrays hold at least that
	''' many elements.
	''' </summary>
	Private Sub Azzera()
		txtFile = ""
		Colonne1 = 0
		Riga_InizioA = 0
		Riga_InizioB = 0
		Riga_InizioC = 0
		memoria_a = ""
		memoria_b = ""
		memoria_c = ""
		ContaLivelli = 0
		LivelloN = 0
		Residuo = 0
		i = 0
		ii = 0
		iii = 0
		ff = 0
		numero = ""
		arrayLivelli(3) = 0
		arrayColonne(20) = 0
		arrayRigheA(100) = 0
		arrayRigheB(100) = 0
		For rrD = 0 To 20
			arrayColonne(rrD) = 0
		Next rrD
		For rrD = 0 To 100
			arrayRighe(rrD) = 0
			arrayRigheA(rrD) = 0
			arrayRigheB(rrD) = 0
			arrayRigheC(rrD) = 0
			arrayRigheD(rrD) = 0
		Next rrD
		rrD = 0
		rr = 0
		rrB = 0
		z = 0
		N = 0
		ColBudget = 0
		Rig = 0
		Col = 0
		F = 0
		titolobreve = ""
		Passi = 0
		Passo_attuale = 0
	End Sub
	Private Sub Intestazione_A(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
		z = z + 1
		' z moves two rows, which leaves a blank row before each level-1 group.
		z = z + 1
		If rrcd30.EOF = True Then Exit Sub

		' Example: with arrayLivelli(1) = 2, "01.02.03" gives "01". A length of 0 gives an empty
		' prefix, and LIKE '%' then matches every category.
		memoria_a = Mid(rrcd30("ContoReport").Value, 1, arrayLivelli(1))
		TblInput2 = " select category,idchiave, NomeConto from conti"
		TblInput2 = TblInput2 & " where "
		TblInput2 = TblInput2 & " Category like '" & Replace(memoria_a, "'", "''") & "%'"
		TblInput2 = TblInput2 & " and idprogetto = " & Id_Progetto

		TblInput2 = TblInput2 & " order by idchiave "
		rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)
		' The level-1 band spans N_Interim extra columns beyond the recordset's fields.
		For N = 1 To rrcd30.Fields.Count + N_Interim
			MyXl.Application.Cells(z, N).Select()
			MyXl.Application.Cells(z, N).Font.Bold = True

			With MyXl.Application.Selection.Font
				.NAME = "Times New Roman"
				.Size = 12
			End With

			With MyXl.Application.Selection.Interior
				.ColorIndex = 33
			End With

		Next N
		' This stays in effect to the end of the routine, so a missing field does not stop the
		' header.
		On Error Resume Next
		' The first matching account by idchiave supplies the name. With no match, the name comes
		' from the current rrcd30 row.
		If Not (rrcd2.EOF = True) Then
			MyXl.Application.Cells(z, 1).Font.Bold = True
			MyXl.Application.Cells(z, 1).Value = memoria_a
			MyXl.Application.Cells(z, 3).Font.Bold = True
			MyXl.Application.Cells(z, 3).Value = rrcd2("nomeconto").Value
		Else
			MyXl.Application.Cells(z, 1).Font.Bold = True
			MyXl.Application.Cells(z, 1).Value = memoria_a
			MyXl.Application.Cells(z, 3).Font.Bold = True
			MyXl.Application.Cells(z, 3).Value = rrcd30("nomeconto").Value
		End If
		rrcd2.Close()

		' Data rows for every level start below this header. Lower-level prefixes are cleared so
		' the next level-2 and level-3 headers are always written.
		Riga_InizioA = z + 1
		Riga_InizioB = z + 1
		Riga_InizioC = z + 1
		Riga_InizioD = z + 1

		VeroC = False
		memoria_b = ""
		memoria_c = ""
	End Sub
	Private Sub Intestazione_B(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
		' Only one row is advanced here, so level-2 headers follow directly without a blank row.
		z = z + 1
		If rrcd30.EOF = True Then Exit Sub

		memoria_b = Mid(rrcd30("ContoReport").Value, 1, arrayLivelli(2))
		TblInput2 = " select idchiave, NomeConto from conti"
		TblInput2 = TblInput2 & " where "
		TblInput2 = TblInput2 & " Category like '" & Replace(memoria_b, "'", "''") & "%'"
		TblInput2 = TblInput2 & " and idprogetto = " & Id_Progetto

		TblInput2 = TblInput2 & " order by idchiave "
		rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)
		' Unlike level 1, the band covers only the recordset's field columns.
		For N = 1 To rrcd30.Fields.Count
			MyXl.Application.Cells(z, N).Select()
			MyXl.Application.Cells(z, N).Font.Bold = True

			With MyXl.Application.Selection.Font
				.NAME = "Times New Roman"
				.Size = 10
			End With

			With MyXl.Application.Selection.Interior
				.ColorIndex = 34
			End With

		Next N
		If Not (rrcd2.EOF = True) Then
			MyXl.Application.Cells(z, 1).Font.Bold = True
			MyXl.Application.Cells(z, 1).Value = memoria_b
			MyXl.Application.Cells(z, 3).Font.Bold = True
			MyXl.Application.Cells(z, 3).Value = rrcd2("nomeconto").Value
		Else
			MyXl.Application.Cells(z, 1).Font.Bold = True
			MyXl.Application.Cells(z, 1).Value = memoria_b
			MyXl.Application.Cells(z, 3).Font.Bold = True
			MyXl.Application.Cells(z, 3).Value = rrcd30("nomeconto").Value
		End If
		rrcd2.Close()

		' Riga_InizioA is left alone, so the level-1 group's start row still spans all of its
		' level-2 subgroups.
		Riga_InizioB = z + 1
		Riga_InizioC = z + 1
		Riga_InizioD = z + 1
	End Sub
#End Region
End Module
