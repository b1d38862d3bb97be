' Writes account header rows into the Excel sheet of a budget report, driven by the shared
' recordset rrcd30 and the row cursor z, both kept in module fields. Azzera resets these fields,
' the level buffers and the row and column arrays, and gives rrcd30 a new Recordset.
' Intestazione_A and Intestazione_B take the ContoReport prefix for their level and look up its
' account name in conti for the current project. They then style and fill one row and record in
' the Riga_Inizio fields the row just below it.
Imports ADODB
Imports Microsoft.Office.Interop.Excel

Partial Module Per_ExcelBudget_Selezione4


	Dim Valore As Integer
	Dim txtFile As String

	Dim C_Progetto As Double
	Dim iii, i, ii, ff As Short
	Dim numero As String
	Dim z As Integer
	Dim N As Short
	Dim ColBudget As Integer
	Dim C_progetto_sede As Short
	Dim Col As Integer
	' The last column that Totali_C writes a total formula in.
	Dim For_Colonne_Formula As Integer
	Dim Rig As Integer
	Dim f As Integer
	Dim titolobreve As String
	Dim Passi As Decimal
	Dim Passo_attuale As Decimal

	''' <summary>
	''' Do Until x &gt; n includes n, so arrayColonne is cleared for indexes 0 to 20, the row arrays
	''' for 0 to 100 and arrayLivelli for 0 to 3.
	''' </summary>
	Private Sub Azzera()
		txtFile = ""
		C_Progetto = 0
		C_SedeCompetenza = 0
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
		rrD = 0

		rrD = 0
		Do Until rrD > 20
			arrayColonne(rrD) = 0
			rrD = rrD + 1
		Loop
		rrD = 0
		Do Until rrD > 100
			arrayRighe(rrD) = 0
			arrayRigheA(rrD) = 0
			arrayRigheB(rrD) = 0
			arrayRigheC(rrD) = 0
			arrayRigheD(rrD) = 0
			rrD = rrD + 1
		Loop
		rrD = 0
		i = 0
		Do Until i > 3
			arrayLivelli(i) = 0
			i = i + 1
		Loop

		i = 0
		Do Until i > 20
			arrayColonne(i) = 0
			i = i + 1
		Loop

		i = 0
		Do Until i > 100
			arrayRigheA(i) = 0
			i = i + 1
		Loop

		i = 0
		Do Until i > 100
			arrayRigheB(i) = 0
			i = i + 1
		Loop

		i = 0
		Do Until i > 100
			arrayRighe(i) = 0
			i = i + 1
		Loop

		rr = 0
		rrB = 0
		z = 0

		N = 0

		i = 0

		ColBudget = 0

		rrcd30 = New Recordset
		C_progetto_sede = 0

		Rig = 0
		Col = 0
		f = 0
		titolobreve = ""
		Passi = 0
		Passo_attuale = 0

	End Sub

	Private Sub Intestazione_A(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

		' z moves down twice before the header, which leaves one empty row above it; for example,
		' z = 5 puts the header on row 7.
		z = z + 1
		' inserimento per Consuntivo

		z = z + 1
		' If rrcd30 is at EOF the sub leaves without writing anything, but z has already moved on.
		If rrcd30.EOF = True Then Exit Sub


		' arrayLivelli(1) is the length of the level-1 prefix; for example, ContoReport "0102"
		' with length 2 gives "01".
		memoria_a = Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(1))


		TblInput2 = " select category,idchiave, NomeConto from conti"
		TblInput2 = TblInput2 & " where "
		' Apostrophes are doubled so that the SQL literal stays intact, and the trailing % matches
		' every account under the prefix.
		TblInput2 = TblInput2 & " Category like '" & Replace(memoria_a, "'", "''") & "%'"
		TblInput2 = TblInput2 & " and idprogetto = " & Id_Progetto
		TblInput2 = TblInput2 & " order by idchiave "
		rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)


		N = 1

		' Columns 1 to 24 of the header row get a bold 12-point font and fill colour 33.
		Do Until N > 24
			MyXl.Application.Cells(z, N).select()
			With MyXl.Application.Cells(z, N).Font
				.Bold = True
			End With


			With MyXl.Application.Selection.Font
				.NAME = "Times New Roman"
				.Size = 12
			End With

			With MyXl.Application.Selection.Interior
				.ColorIndex = 33
			End With

			N = N + 1
		Loop


		 
		' From here to the end of the sub, runtime errors are skipped and execution goes on.
		On Error Resume Next
		' If conti has no matching account, the name is taken from the current rrcd30 row instead.
		If rrcd2.EOF = False Then

            With MyXl.Application.Cells(z, 1)
                .Font.Bold = True
                .Value = memoria_a
            End With
            With MyXl.Application.Cells(z, 3)
				.Font.Bold = True
				.Value = rrcd2.Fields("nomeconto").Value
			End With
		Else
            With MyXl.Application.Cells(z, 1)
                .Font.Bold = True
                .Value = memoria_a
            End With
            With MyXl.Application.Cells(z, 3)
				.Font.Bold = True
				.Value = rrcd30.Fields("nomeconto").Value
			End With
		End If
		 
		rrcd2.Close()


		' A new level-1 block starts all four levels on the row below this header.
		Riga_InizioA = z + 1
		Riga_InizioB = z + 1
		Riga_InizioC = z + 1
		Riga_InizioD = z + 1

		VeroC = False
		memoria_b = ""
		memoria_c = ""


	End Sub
	Private Sub Intestazione_B(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)


		z = z + 1
		' Unlike Intestazione_A, z moves down only once, so no empty row is left above the header.
		If rrcd30.EOF = True Then Exit Sub

		memoria_b = Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(2))

		TblInput2 = " select idchiave, NomeConto from conti"
		TblInput2 = TblInput2 & " where "
		TblInput2 = TblInput2 & " Category like '" & Replace(memoria_b, "'", "''") & "%'"
		TblInput2 = TblInput2 & " and idprogetto = " & Id_Progetto
		TblInput2 = TblInput2 & " order by idchiave "
		rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)

		N = 1

		' A 10-point font and colour 34 set level-2 headers apart from level-1 ones.
		Do Until N > 24
			MyXl.Application.Cells(z, N).select()
			With MyXl.Application.Cells(z, N).Font
				.Bold = True
			End With

			With MyXl.Application.Selection.Font
				.NAME = "Times New Roman"
				.Size = 10
			End With

			With MyXl.Application.Selection.Interior
				.ColorIndex = 34
			End With

			N = N + 1
		Loop




		If rrcd2.EOF = False Then

            With MyXl.Application.Cells(z, 1)
                .Font.Bold = True
                .Value = memoria_b
            End With
            With MyXl.Application.Cells(z, 3)
				.Font.Bold = True
				.Value = rrcd2.Fields("nomeconto").Value
			End With
		Else
            With MyXl.Application.Cells(z, 1)
                .Font.Bold = True
                .Value = memoria_b
            End With
            With MyXl.Application.Cells(z, 3)
				.Font.Bold = True
				.Value = rrcd30.Fields("nomeconto").Value
			End With
		End If


		rrcd2.Close()

		' Riga_InizioA is not changed here, so the enclosing level-1 block keeps its starting row.
		Riga_InizioB = z + 1
		Riga_InizioC = z + 1
		Riga_InizioD = z + 1

	End Sub

End Module
