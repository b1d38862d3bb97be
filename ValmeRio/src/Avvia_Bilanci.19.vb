' Rebuilds the database view EstrazioneBilancioProgetto by dropping it and creating it again from
' one SQL string, so the view holds per-project balance totals for a date range. The string is the
' UNION ALL of three grouped SELECTs. The first takes project lines on mastro 1 or 4 outside areas
' 4 and 5. The second takes lines on project 10000001 or on area 4 and 5 accounts. The third takes
' lines on the other mastri. All three read the same form state (Check3, Id_Area, C_Sede, C_Coord,
' C_Donor, C_Stato) and the same ledger table NomeContabilità, so they add matching optional
' columns and filters. The drop runs before the create, and RefreshLinks runs only after the
' create succeeds.
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form
		Public Sub StampaBilancioRiepProgetto(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String)

        ' A missing start date, end date or currency leaves the existing view untouched, since
        ' these checks come before the drop.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' From here until the handler is switched off, any error jumps to errore and resumes, so a
        ' failing drop does not stop the rebuild.
        On Error GoTo errore
            Dim StrSql = "drop view EstrazioneBilancioProgetto "
            EseguiSqlComm(StrSql)
            ' The view body is wrapped in parentheses; the closing one is appended after the last
            ' GROUP BY.
            StrSql = "Create view EstrazioneBilancioProgetto as ("

			StrSql = StrSql & vbCrLf & " SELECT "
			' The currency code is written as a text literal with each single quote doubled, so
			' O'X becomes 'O''X' in the SQL.
			StrSql = StrSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
			' Inizio and Fine hold the dates as CStr text, which follows the current culture's
			' date format, while the filters below use StringaData's form.
			StrSql = StrSql & vbCrLf & "'" & CStr(DataIni) & "' as Inizio , "
			StrSql = StrSql & vbCrLf & "'" & CStr(DataFin) & "' as Fine , "
			' With an area chosen, IdAreaBil is that constant and is left out of GROUP BY; without
			' one, each project's area from AreaBilProgetti becomes a grouping column.
			If IsNt(Id_Area) = False Then
				StrSql = StrSql & Id_Area & " as IdAreaBil, "
			Else
				StrSql = StrSql & vbCrLf & " AreaBilProgetti.IdAreaBil, "
			End If
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Ordine, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.IDMacro, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Natura, "
			' Saldo is deposits minus withdrawals summed per group, e.g. a line of 100 in and 30
			' out plus a line of 0 in and 20 out give 50.00.
			StrSql = StrSql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "

			StrSql = StrSql & vbCrLf & ""
			StrSql = StrSql & vbCrLf & " P.idprogettorendiconto"
			' idSedeCompetenza takes C_Sede when set, otherwise C_Coord, otherwise the column is
			' absent; each block repeats this so the three SELECTs keep the same column count.
			If IsNt(C_Sede) = False Then
				StrSql = StrSql & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
			Else
				If IsNt(C_Coord) = False Then
					StrSql = StrSql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
				End If
			End If
			' Donor and IdStato are constants copied into every row, so they need no GROUP BY
			' entry.
			If IsNt(C_Donor) = False Then
				StrSql = StrSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
			End If
			If IsNt(C_Stato) = False Then
				StrSql = StrSql & vbCrLf & ", " & C_Stato & " as IdStato"
			End If
			' F_AreaBilProg's text goes between the column list and WHERE, so it must make the P,
			' conti, OrdineBilancio and AreaBilProgetti names used around it resolvable.
			StrSql = StrSql & vbCrLf & F_AreaBilProg() 'spostato prima del where


			StrSql = StrSql & vbCrLf & " WHERE "
			StrSql = StrSql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
			' This block takes projects above 10000001 and excludes accounts in areas 4 and 5. The
			' second block takes exactly those cases, so no ledger line meets both blocks'
			' conditions. Projects below 10000001 on accounts outside those areas reach neither
			' block.
			StrSql = StrSql & vbCrLf & "(P.idprogettorendiconto > 10000001) and "

			StrSql = StrSql & vbCrLf & vbCrLf & " P.DataTransazione Between "


			StrSql = StrSql & StringaData(DataIni)
			StrSql = StrSql & vbCrLf & " And "
			StrSql = StrSql & StringaData(DataFin)
			StrSql = StrSql & vbCrLf & " and not ( EXISTS"
			StrSql = StrSql & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
			StrSql = StrSql & vbCrLf & "  WHERE"
			StrSql = StrSql & vbCrLf & " ABO.idconto = P.IdConto"
			StrSql = StrSql & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
			StrSql = StrSql & vbCrLf & " ))  "


			' When Check3 is checked, only transactions that include a line on the opening account
			' in the same sede are kept. Otherwise, transactions with any line on either closing
			' account are dropped. All three blocks repeat the same test.
			If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
				StrSql = StrSql & vbCrLf & " and ( EXISTS"
				StrSql = StrSql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "
				StrSql = StrSql & vbCrLf & "  WHERE"
				StrSql = StrSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
				StrSql = StrSql & vbCrLf & " and B.idsede = P.idsede"
				StrSql = StrSql & vbCrLf & " and ("
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoApertura
				StrSql = StrSql & vbCrLf & " )))  "
			Else
				StrSql = StrSql & vbCrLf & " and (NOT EXISTS"
				StrSql = StrSql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "
				StrSql = StrSql & vbCrLf & "  WHERE"
				StrSql = StrSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
				StrSql = StrSql & vbCrLf & " and B.idsede = P.idsede"
				StrSql = StrSql & vbCrLf & " and ("
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
				StrSql = StrSql & vbCrLf & " or"
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
				StrSql = StrSql & vbCrLf & " )))  "
			End If

			' The exists test keeps only projects linked to the chosen area. This block also pins
			' the joined AreaBilProgetti row to that area, which the other blocks do not do.
			If IsNt(Id_Area) = False Then
				StrSql = StrSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
				StrSql = StrSql & vbCrLf & " where IdAreaBil =" & Id_Area
				StrSql = StrSql & vbCrLf & " and  "
				StrSql = StrSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
				StrSql = StrSql & vbCrLf & "  ) "
				StrSql = StrSql & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area


			End If
			' Every column of the select list that is neither an aggregate nor a constant must
			' appear here, or the create fails.
			StrSql = StrSql & vbCrLf & " GROUP BY "
			If IsNt(Id_Area) = False Then
			Else
				StrSql = StrSql & vbCrLf & " AreaBilProgetti.IdAreaBil, "
			End If
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Ordine, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.IDMacro, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Natura, "
			StrSql = StrSql & vbCrLf & ""
			StrSql = StrSql & vbCrLf & " P.idprogettorendiconto"

			' UNION ALL, not UNION, keeps rows that are equal in every column, Saldo included.
			' All three blocks must list the same columns in the same order.
			StrSql = StrSql & vbCrLf & " UNION ALL SELECT "
			StrSql = StrSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

			StrSql = StrSql & vbCrLf & "'" & CStr(DataIni) & "' as Inizio , "
			StrSql = StrSql & vbCrLf & "'" & CStr(DataFin) & "' as Fine , "
			' Here the area comes from AreaBilOng, the account's area, rather than from the
			' project's area as in the first block.
			If IsNt(Id_Area) = False Then
				StrSql = StrSql & Id_Area & " as IdAreaBil, "
			Else
				StrSql = StrSql & vbCrLf & " AreaBilOng.IdAreaBil, "
			End If
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Ordine, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.IDMacro, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Natura, "
			StrSql = StrSql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
			StrSql = StrSql & vbCrLf & ""
			StrSql = StrSql & vbCrLf & " P.idprogettorendiconto"
			If IsNt(C_Sede) = False Then
				StrSql = StrSql & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
			Else
				If IsNt(C_Coord) = False Then
					StrSql = StrSql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
				End If
			End If
			If IsNt(C_Donor) = False Then
				StrSql = StrSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
			End If
			If IsNt(C_Stato) = False Then
				StrSql = StrSql & vbCrLf & ", " & C_Stato & " as IdStato"
			End If

			' F_AreaBilONG supplies the table part for this block, which must make AreaBilOng,
			' conti, OrdineBilancio and P resolvable.
			StrSql = StrSql & vbCrLf & F_AreaBilONG() 'spostato prima del where

			StrSql = StrSql & vbCrLf & " WHERE "
			' The outer parentheses keep the OR of the two cases from swallowing the date and
			' transaction filters that follow.
			StrSql = StrSql & vbCrLf & " ( "
			StrSql = StrSql & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
			' This block takes lines of project 10000001 on mastro 1 or 4, or mastro 1 or 4 lines on
			' any project whose account is in area 4 or 5.
			StrSql = StrSql & vbCrLf & " (P.idprogettorendiconto = 10000001) ) "
			StrSql = StrSql & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
			StrSql = StrSql & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
			StrSql = StrSql & vbCrLf & "      WHERE"
			StrSql = StrSql & vbCrLf & "      ABO.idconto = P.IdConto"
			StrSql = StrSql & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
			StrSql = StrSql & vbCrLf & "  ))  "
			StrSql = StrSql & vbCrLf & " ) and  "
			StrSql = StrSql & vbCrLf & vbCrLf & " P.DataTransazione Between "


			StrSql = StrSql & StringaData(DataIni)
			StrSql = StrSql & vbCrLf & " And "
			StrSql = StrSql & StringaData(DataFin)


			If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
				StrSql = StrSql & vbCrLf & " and ( EXISTS"
				StrSql = StrSql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "
				StrSql = StrSql & vbCrLf & "  WHERE"
				StrSql = StrSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
				StrSql = StrSql & vbCrLf & " and B.idsede = P.idsede"
				StrSql = StrSql & vbCrLf & " and ("
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoApertura
				StrSql = StrSql & vbCrLf & " )))  "
			Else
				StrSql = StrSql & vbCrLf & " and (NOT EXISTS"
				StrSql = StrSql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "
				StrSql = StrSql & vbCrLf & "  WHERE"
				StrSql = StrSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
				StrSql = StrSql & vbCrLf & " and B.idsede = P.idsede"
				StrSql = StrSql & vbCrLf & " and ("
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
				StrSql = StrSql & vbCrLf & " or"
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
				StrSql = StrSql & vbCrLf & " )))  "
			End If


			' Unlike the first block, no condition is put on the joined area row, so an area 4 or
			' 5 account is filtered only by its project's link to the chosen area.
			If IsNt(Id_Area) = False Then
				StrSql = StrSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
				StrSql = StrSql & vbCrLf & " where IdAreaBil =" & Id_Area
				StrSql = StrSql & vbCrLf & " and  "
				StrSql = StrSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
				StrSql = StrSql & vbCrLf & "  ) "
			End If
			StrSql = StrSql & vbCrLf & " GROUP BY "
			If IsNt(Id_Area) = False Then
			Else
				StrSql = StrSql & vbCrLf & " AreaBilOng.IdAreaBil, "
			End If
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Ordine, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.IDMacro, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Natura, "
			StrSql = StrSql & vbCrLf & ""
			StrSql = StrSql & vbCrLf & " P.idprogettorendiconto"

			'personalizzazione consorzio/ on the ground

			StrSql = StrSql & vbCrLf & " UNION ALL SELECT "
			StrSql = StrSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

			StrSql = StrSql & vbCrLf & "'" & CStr(DataIni) & "' as Inizio , "
			StrSql = StrSql & vbCrLf & "'" & CStr(DataFin) & "' as Fine , "

			' Lines on these mastri carry no area of their own: they get the chosen area, or 0
			' when none is chosen.
			If IsNt(Id_Area) = False Then
				StrSql = StrSql & Id_Area & " as IdAreaBil, "
			Else
				StrSql = StrSql & vbCrLf & " 0 as IdAreaBil, "
			End If
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Ordine, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.IDMacro, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Natura, "
			StrSql = StrSql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
			StrSql = StrSql & vbCrLf & ""
			StrSql = StrSql & vbCrLf & " P.idprogettorendiconto"
			If IsNt(C_Sede) = False Then
				StrSql = StrSql & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
			Else
				If IsNt(C_Coord) = False Then
					StrSql = StrSql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
				End If
			End If
			If IsNt(C_Donor) = False Then
				StrSql = StrSql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
			End If
			If IsNt(C_Stato) = False Then
				StrSql = StrSql & vbCrLf & ", " & C_Stato & " as IdStato"
			End If

			' Unlike the first two blocks, this one writes its joins inline. AreaBilOng and
			' AreeBilanci are left-joined, so accounts with no area row still count.
			StrSql = StrSql & vbCrLf & " FROM "
			StrSql = StrSql & vbCrLf & "        conti INNER JOIN"
			StrSql = StrSql & vbCrLf & "        OrdineBilancio INNER JOIN"
			StrSql = StrSql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
			StrSql = StrSql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
			StrSql = StrSql & vbCrLf & "        INNER JOIN " & NomeContabilità & "  P ON  conti.IdConto = P.IDConto "
			StrSql = StrSql & vbCrLf & "        LEFT JOIN  AreaBilOng "
			StrSql = StrSql & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
			StrSql = StrSql & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"
			' With a coordination set, the inner join to AreeGeografiche keeps only lines whose
			' IdSedeAmm has a row there. The join is added even when C_Sede supplied the column
			' instead.
			If IsNt(C_Coord) = False Then
				StrSql = StrSql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
			End If

			StrSql = StrSql & vbCrLf & " WHERE "
			' Mastri 2 and 3 and those above 4 complement the mastro 1 and 4 test of the other
			' blocks, so a ledger line can pass the mastro test of this block or of the others,
			' not both.
			StrSql = StrSql & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
			StrSql = StrSql & vbCrLf & " (P.DataTransazione BETWEEN "

			' The range start is chosen by year. With DataIni in year N-1 and F_DataEsercizio in
			' year N, the range starts at DataIni. With both in year N, it starts at
			' F_DataEsercizio, so lines from before DataIni in that year are still taken.
			If Year(DataIni) < Year(F_DataEsercizio) Then
				StrSql = StrSql & StringaData(DataIni)
			Else
				StrSql = StrSql & StringaData(F_DataEsercizio)
			End If

			StrSql = StrSql & vbCrLf & " AND " & StringaData(DataFin)
			StrSql = StrSql & vbCrLf & " )"
			If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
				StrSql = StrSql & vbCrLf & " and ( EXISTS"
				StrSql = StrSql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "
				StrSql = StrSql & vbCrLf & "  WHERE"
				StrSql = StrSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
				StrSql = StrSql & vbCrLf & " and B.idsede = P.idsede"
				StrSql = StrSql & vbCrLf & " and ("
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoApertura
				StrSql = StrSql & vbCrLf & " )))  "
			Else
				StrSql = StrSql & vbCrLf & " and (NOT EXISTS"
				StrSql = StrSql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "
				StrSql = StrSql & vbCrLf & "  WHERE"
				StrSql = StrSql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
				StrSql = StrSql & vbCrLf & " and B.idsede = P.idsede"
				StrSql = StrSql & vbCrLf & " and ("
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
				StrSql = StrSql & vbCrLf & " or"
				StrSql = StrSql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
				StrSql = StrSql & vbCrLf & " )))  "
			End If

			'personalizzazione consorzio

			If IsNt(Id_Area) = False Then
				StrSql = StrSql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
				StrSql = StrSql & vbCrLf & " where IdAreaBil =" & Id_Area
				StrSql = StrSql & vbCrLf & " and  "
				StrSql = StrSql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
				StrSql = StrSql & vbCrLf & "  ) "
			End If

			' Only the ordering columns and the project are grouped here, since IdAreaBil is a
			' constant in this block.
			StrSql = StrSql & vbCrLf & " GROUP BY "

			StrSql = StrSql & vbCrLf & " OrdineBilancio.Ordine, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.IDMacro, "
			StrSql = StrSql & vbCrLf & " OrdineBilancio.Natura, "
			StrSql = StrSql & vbCrLf & ""
			StrSql = StrSql & vbCrLf & " P.idprogettorendiconto"
			' Closes the parenthesis opened after "as" in the create statement.
			StrSql = StrSql & vbCrLf & " )"
            On Error GoTo 0
            cn.Execute(StrSql)
			' RefreshLinks is reached only once the new view exists, because a failed create
			' leaves the method before this line.
			RefreshLinks()
			Exit Sub
errore:
			' Errors before the create land here and resume at the next statement. A failed drop,
			' such as on the first run when the view does not exist yet, goes on to the create. A failed
			' create is raised to the caller.
			Resume Next
		End Sub
End Class
