' Fills the SituazioneFondi sheet with a funds overview. Projects are read from the database,
' filtered by an optional project, an optional site and a minimum extension year. For each
' project, every distinct site found in its partner revenues, forecasts, double-entry records and
' transfers is gathered. Each project-site pair gets two rows: heading columns first, then five
' export routines that receive site, project and year. The row counter, site list, sql text and
' recordsets are shared variables, reset here before use, and subtotal formulas are written in
' rows 3 to 5 once all pairs are done.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Module PerExcel_Previsionali
	''' <summary>
	''' An AnnoPrev of 0 means the current year. C_Progetto and C_Sede become filters only when IsNt
	''' reports them as set. A nonzero SiNo also calls AggiornaRendiconto once per project, before
	''' that project's rows are written.
	''' </summary>
	Public Sub ElaboraSituazioneFondiE(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer, ByRef SiNo As Double)
		Dim IdP As Double
		Dim RigTot As Double
		Dim NumeroSedi As Short
		Dim Rigafondi As Double
		Dim AnnoRif As Integer
		GestisciExcel.FocusSheet("SituazioneFondi")
		Close_rrcd
		'chiudo tutto
		On Error GoTo ErrorHandler
		sql = "SELECT "
		sql = sql & vbCrLf & " * "
		sql = sql & vbCrLf & "  FROM         "
		sql = sql & vbCrLf & "  progetti "
		' The base query holds no "where", so the first filter appended opens the clause and each
		' later one is joined with "and".
		If IsNt(C_Progetto) = False Then
			' RICERCA CAMPI SINGOLI
			Select Case InStr(1, sql, "where")
				Case > 0
					sql = sql & vbCrLf & " and "
				Case Else
					sql = sql & vbCrLf & " where "
			End Select
			sql = sql & vbCrLf & " Id= " & C_Progetto
		End If
		If IsNt(C_Sede) = False Then
			' RICERCA SEDE
			Select Case InStr(1, sql, "where")
				Case > 0
					sql = sql & vbCrLf & " and "
				Case Else
					sql = sql & vbCrLf & " where "
			End Select
			sql = sql & vbCrLf & " progetti.idSede = " & C_Sede
		End If
		' Elimino i progetti troppo vecchi rispetto all'anno di FISCALYEAR
		Select Case InStr(1, sql, "where")
			Case > 0
				sql = sql & vbCrLf & " and "
			Case Else
				sql = sql & vbCrLf & " where "
		End Select
		sql = sql & vbCrLf & " year(IdDateProroga) >"
		If AnnoPrev <> 0 Then
			AnnoRif = AnnoPrev
		Else
			AnnoRif = Year(Today)
		End If
		' & binds looser than -, so the year is reduced before being appended. The condition
		' becomes year(IdDateProroga) > AnnoRif - 1, keeping projects whose extension year is
		' AnnoRif or later.
		sql = sql & AnnoRif - 1
		sql = sql & vbCrLf & " order by  Titolobreve"
		' Data starts at row 6, because rows 3 to 5 receive the subtotal formulas at the end.
		Rig = 6
		RigTot = 6
		GestisciExcel.MyXl.Application.Visible = True
		With rrcd1
			' ADO arguments 1 and 2 open a keyset cursor with pessimistic locking; each rrcd2
			' query below uses the same pair.
			.Open(sql, cn, 1, 2)
			Do While (.EOF = False)
				' The site list restarts for every project with site 1 in slot 0, so each project
				' always gets at least one row pair, for site 1.
				ReDim ArrSedi(0)
				ArrSedi(0) = 1
				Col = 1
				MyXl.Application.Cells(Rig, Col).Select()
				' Columns A to BN cover the 66 columns that the later colouring and subtotal loops
				' reach.
				xlSheet.Range("A" & Rig + 1 & ":BN" & Rig + 1).Select()
				MyXl.Application.Selection.Interior.Pattern = Excel.Constants.xlBoth
				MyXl.Application.Selection.Interior.PatternColorIndex = Excel.Constants.xlAutomatic
				i = 0
				' With only slot 0 filled, this loop runs once: the project's own site is appended
				' unless it is site 1.
				If IsNt(.Fields("idsede").Value) = False Then
					NumeroSedi = i
					For N = 0 To NumeroSedi
						If ArrSedi(N) = .Fields("idsede").Value Then
						Else
							i = i + 1
							ReDim Preserve ArrSedi(i)
							ArrSedi(i) = .Fields("idsede").Value
						End If
					Next N
				End If

				' Each of the six queries below returns grouped site ids for the project. Each
				' non-null id is searched linearly in ArrSedi(0..i), and the GoTo skips the append
				' on a match, so i always holds the last used index of a duplicate-free list.
				sql = "select idsede from proventipartners where idprogetto= " & .Fields("id").Value & " group by idsede"
				rrcd2.Open(sql, cn, 1, 2)
				Do While (rrcd2.EOF = False)

					If IsNt(rrcd2.Fields("idsede").Value) = False Then
						For N = 0 To i
							If ArrSedi(N) = rrcd2.Fields("idsede").Value Then
								GoTo Successivo1
							End If
						Next N
						i = i + 1
						ReDim Preserve ArrSedi(i)
						ArrSedi(i) = rrcd2.Fields("idsede").Value
					End If
Successivo1:
					rrcd2.MoveNext()

				Loop
				rrcd2.Close()
				sql = "select idsedecompetenza "
				sql = sql & vbCrLf & " from PrevisionaleAnno "
				sql = sql & vbCrLf & " where IdProposta= " & .Fields("id").Value
				sql = sql & vbCrLf & " group by idsedecompetenza"
				rrcd2.Open(sql, cn, 1, 2)
				Do While (rrcd2.EOF = False)

					If IsNt(rrcd2.Fields("IdSedeCompetenza").Value) = False Then
						For N = 0 To i
							If ArrSedi(N) = rrcd2.Fields("IdSedeCompetenza").Value Then
								GoTo Successivo2
							End If
						Next N
						i = i + 1
						ReDim Preserve ArrSedi(i)
						ArrSedi(i) = rrcd2.Fields("IdSedeCompetenza").Value
					End If
Successivo2:
					rrcd2.MoveNext()

				Loop
				rrcd2.Close()
				' Sites of competence recorded in the double-entry ledger against this project.
				sql = "select idsedecompetenza from partitadoppia where idprogettorendiconto= " & .Fields("id").Value & " group by idsedecompetenza"
				rrcd2.Open(sql, cn, 1, 2)
				Do While (rrcd2.EOF = False)

					If IsNt(rrcd2.Fields("IdSedeCompetenza").Value) = False Then
						For N = 0 To i
							If ArrSedi(N) = rrcd2.Fields("IdSedeCompetenza").Value Then
								GoTo Successivo3
							End If
						Next N
						i = i + 1
						ReDim Preserve ArrSedi(i)
						ArrSedi(i) = rrcd2.Fields("IdSedeCompetenza").Value
					End If
Successivo3:
					rrcd2.MoveNext()

				Loop
				rrcd2.Close()
				' Transfers add both their sending site here and their receiving site in the next
				' query.
				sql = "select IdSedeInvio from ProgettiTransfers where idprogetto= " & .Fields("id").Value & " group by IdSedeInvio"
				rrcd2.Open(sql, cn, 1, 2)
				Do While (rrcd2.EOF = False)

					If IsNt(rrcd2.Fields("idsedeinvio").Value) = False Then
						For N = 0 To i
							If ArrSedi(N) = rrcd2.Fields("idsedeinvio").Value Then
								GoTo Successivo4
							End If
						Next N
						i = i + 1
						ReDim Preserve ArrSedi(i)
						ArrSedi(i) = rrcd2.Fields("idsedeinvio").Value
					End If
Successivo4:
					rrcd2.MoveNext()

				Loop
				rrcd2.Close()
				sql = "select IdSedeDestino from ProgettiTransfers where idprogetto= " & .Fields("id").Value & " group by IdSedeDestino"
				rrcd2.Open(sql, cn, 1, 2)
				Do While (rrcd2.EOF = False)

					If IsNt(rrcd2.Fields("IdSedeDestino").Value) = False Then
						For N = 0 To i
							If ArrSedi(N) = rrcd2.Fields("IdSedeDestino").Value Then
								GoTo Successivo5
							End If
						Next N
						i = i + 1
						ReDim Preserve ArrSedi(i)
						ArrSedi(i) = rrcd2.Fields("IdSedeDestino").Value
					End If
Successivo5:
					rrcd2.MoveNext()

				Loop
				rrcd2.Close()
				sql = "select idsedeamm from partitadoppia where idprogettorendiconto= " & .Fields("id").Value & " group by idsedeamm"
				rrcd2.Open(sql, cn, 1, 2)
				Do While (rrcd2.EOF = False)

					If IsNt(rrcd2.Fields("IdSedeAmm").Value) = False Then
						For N = 0 To i
							If ArrSedi(N) = rrcd2.Fields("IdSedeAmm").Value Then
								GoTo Successivo6
							End If
						Next N
						i = i + 1
						ReDim Preserve ArrSedi(i)
						ArrSedi(i) = rrcd2.Fields("IdSedeAmm").Value
					End If
Successivo6:
					rrcd2.MoveNext()

				Loop
				rrcd2.Close()

				' RigArr walks ArrSedi from 0 to i, producing one row pair per collected site.
				RigArr = 0
				MyXl.Application.Cells(1, 1).Select()
				MyXl.Application.Cells(1, 1).Value = "Period " & AnnoRif
				MyXl.Application.Cells(2, 1).Value = "AMOUNT IN Euro"
				Do While RigArr <= i
					'da dove cominciano le spese
					For i As Integer = 1 To 10
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 12 To 15
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 17 To 20
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 22 To 25
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 27 To 30
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 32 To 35
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 37 To 40
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 42 To 45
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 47 To 50
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 52 To 55
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					For i As Integer = 57 To 60
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i
					' da dove cominciano le entrate
					For i As Integer = 62 To 65
						ApriDbSede.Stringa = Lettera(i)
						MyXl.Application.Cells(Rig + 1, i).Select()
						With MyXl.Application.Selection.Interior
							.ColorIndex = 36
							.Pattern = Excel.Constants.xlBoth
						End With
					Next i

					' A change of project id marks the first pair of a new project. The row just
					' above it (Rig - 1), the last row of the previous project's block, is painted
					' with colour 40 across all 66 columns.
					If (IsNt(IdP) = True Or IdP <> .Fields("id").Value) Then
						If IsNt(IdP) = False Then
							For i As Integer = 1 To 66
								ApriDbSede.Stringa = Lettera(i)
								MyXl.Application.Cells(Rig - 1, i).Select()
								With MyXl.Application.Selection.Interior
									.ColorIndex = 40
									.Pattern = Excel.Constants.xlBoth
								End With
							Next i
						End If
						' solo se sto rendicontando salvo la situazione fondi qui
						If SiNo <> 0 Then
							' The rendiconto is saved once per project, before any of its site
							' rows are written.
							AggiornaRendiconto(AnnoRif, 0, .Fields("id").Value)
						End If
						IdP = .Fields("id").Value
					End If

					' Title, report currency, start date, extension date and the site's city go
					' into columns 1 to 5 of both rows of the pair.
					Col = 1
					MyXl.Application.Cells(1, 5).Value = AnnoRif
					MyXl.Application.Cells(Rig, Col).Select()
					ApriDbSede.Stringa = .Fields("titolobreve").Value
					MyXl.Application.Cells(Rig, Col).Value = ApriDbSede.Stringa
					MyXl.Application.Cells(Rig + 1, Col).Value = ApriDbSede.Stringa
					On Error GoTo ErrorHandler
					Col = Col + 1
					MyXl.Application.Cells(Rig, Col).Value = ValutaIdeale.StringaValuta(ValutaIdeale.F_ValutaReport(.Fields("id").Value))
					MyXl.Application.Cells(Rig + 1, Col).Value = ValutaIdeale.StringaValuta(ValutaIdeale.F_ValutaReport(.Fields("id").Value))

					Col = Col + 1
					ApriDbSede.Stringa = .Fields("IdDateStart").Value
					MyXl.Application.Cells(Rig, Col).Value = ApriDbSede.Stringa
					MyXl.Application.Cells(Rig + 1, Col).Value = ApriDbSede.Stringa
					Col = Col + 1
					ApriDbSede.Stringa = .Fields("IdDateProroga").Value
					MyXl.Application.Cells(Rig, Col).Value = ApriDbSede.Stringa
					MyXl.Application.Cells(Rig + 1, Col).Value = ApriDbSede.Stringa

					Col = Col + 1
					' The city is looked up in elencosedi by the site id at the current RigArr
					' position.
					MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", ArrSedi(RigArr))
					MyXl.Application.Cells(Rig + 1, Col).Value = CaricaValore("elencosedi", "città", "idsede", ArrSedi(RigArr))

					' The export routines run while Rig still points at the pair's first row,
					' since it is advanced only afterwards.
					ExpSaldoLiquidoE(ArrSedi(RigArr), .Fields("id").Value, AnnoRif)
					ExpIncassiPrevE(ArrSedi(RigArr), .Fields("id").Value, AnnoRif)
					ExpRicevutiPrevE(ArrSedi(RigArr), .Fields("id").Value, AnnoRif)
					ExpInviiPrevE(ArrSedi(RigArr), .Fields("id").Value, AnnoRif)
					ExpSpesePrevE(ArrSedi(RigArr), .Fields("id").Value, AnnoRif)

					' Two rows per site; for example, a single project with sites 1 and 4 fills
					' rows 6 to 9 and leaves Rig at 10.
					Rig = Rig + 2
					RigArr = RigArr + 1
				Loop
				.MoveNext()

			Loop
			.Close()
		End With
		' RigTot is the first row past the data, so the subtotal ranges end one row beyond the
		' last pair.
		RigTot = Rig
		'inserisco tutto
		For i = 6 To 66
			Rigafondi = 5
			ApriDbSede.Stringa = "=SUBTOTAL(9, " + Lettera(i) & Rigafondi
			ApriDbSede.Stringa = ApriDbSede.Stringa + ":" + Lettera(i) & RigTot
			ApriDbSede.Stringa = ApriDbSede.Stringa + ")"
			MyXl.Application.Cells(3, i).Select()
			MyXl.Application.Cells(3, i).Value = ApriDbSede.Stringa
		Next i
		' Rows 4 and 5 both sum from row 6, the first data row, to RigTot.
		For i = 6 To 66
			Rigafondi = 6
			ApriDbSede.Stringa = "=SUBTOTAL(9, " + Lettera(i) & Rigafondi
			ApriDbSede.Stringa = ApriDbSede.Stringa + ":" + Lettera(i) & RigTot
			ApriDbSede.Stringa = ApriDbSede.Stringa + ")"
			MyXl.Application.Cells(4, i).Select()
			MyXl.Application.Cells(4, i).Value = ApriDbSede.Stringa
		Next i

		For i = 6 To 66
			Rigafondi = 6
			ApriDbSede.Stringa = "=SUBTOTAL(9, " + Lettera(i) & Rigafondi
			ApriDbSede.Stringa = ApriDbSede.Stringa + ":" + Lettera(i) & RigTot
			ApriDbSede.Stringa = ApriDbSede.Stringa + ")"
			MyXl.Application.Cells(5, i).Select()
			MyXl.Application.Cells(5, i).Value = ApriDbSede.Stringa
		Next i

		' Recordsets are closed on success as well as in the handler below.
		Close_rrcd()
		Exit Sub
ErrorHandler:
		' Any error ends the whole run after showing its message, so projects not yet reached get
		' no rows and no subtotals are written.
		MsgBox(Err.Description)
		Close_rrcd()

	End Sub

End Module
