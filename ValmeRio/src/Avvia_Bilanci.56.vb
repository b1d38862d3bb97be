' Rebuilds the database view EstrazioneBilancioProgetto, which holds one project's ledger
' movements grouped along the reclassified balance-sheet structure for a date range. It first
' drops the old view and then creates a new one from one SQL string. That string is the UNION of
' two grouped SELECTs: one over accounts with idmastro 1 or 4, and one over idmastro 2 or 3. Both
' parts read the same form-level filters (C_Sede, C_Coord, Id_Area, Check3 and the opening and
' closing account ids), so the two column lists stay aligned. When Report is set, RefreshLinks
' runs after the view is created.
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form
	Sub StampaBilancioCeeProgValuteCD(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef Opzione As Boolean, ByVal Report As Boolean)
		' If IsNt reports any of the four required arguments as missing, the routine returns
		' before the database is touched.
		If IsNothing.IsNt(DataIni) Then Exit Sub
		If IsNothing.IsNt(DataFin) Then Exit Sub
		If IsNothing.IsNt(C_Progetto) Then Exit Sub
		If IsNothing.IsNt(IsoValuta) Then Exit Sub
		
		On Error GoTo errore
		' This replaces the handler set just above, so errors are skipped while the text is built.
		' In particular, dropping a view that does not exist yet does not stop the rebuild.
		On Error Resume Next
		
		Dim stringa As String
		' The old view is dropped first because Create view fails when the name already exists.
		stringa = "drop view EstrazioneBilancioProgetto "
		EseguiSqlComm(stringa)
		
		stringa = "Create view EstrazioneBilancioProgetto as ("
		
		stringa = stringa & vbCrLf & " SELECT " 
		' Single quotes in the currency code are doubled so the code stays one SQL string literal.
		stringa = stringa & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
		' The dates are embedded with Visual Basic's default Date-to-string conversion, not
		' StringaData. They are only label columns and play no part in filtering.
		stringa = stringa & vbCrLf & "'" & DataIni & "' as Inizio , "
		stringa = stringa & vbCrLf & "'" & DataFin & "' as Fine , "
		
		stringa = stringa & vbCrLf & " OrdineBilancio.Ordine, "
		stringa = stringa & vbCrLf & " OrdineBilancio.IDMacro, "
		stringa = stringa & vbCrLf & " gruppicoge.IdGruppi, "
		stringa = stringa & vbCrLf & " OrdineBilancio.Natura, "
		stringa = stringa & vbCrLf & " gruppicoge.CDir,"
		' CD is filled only for rows whose IDMacro is 4: CDir = 1 gives 'C.Diretti' and any other
		' CDir gives 'C.Indiretti'. Every other macro gets an empty string.
		stringa = stringa & vbCrLf & " IIF (OrdineBilancio.IDMacro<>4, '', IIF( gruppicoge.CDir=1 , 'C.Diretti', 'C.Indiretti' )) as CD, "
		stringa = stringa & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		stringa = stringa & vbCrLf & " GruppiCogeRiclCee.Conto, "
		stringa = stringa & vbCrLf & " EGCR.Conto As Mastro, "
		stringa = stringa & vbCrLf & " gruppicoge.Gruppi, "
		stringa = stringa & vbCrLf & " gruppicoge.Sottogruppi, "
		stringa = stringa & vbCrLf & " gruppicoge.category,  "
		stringa = stringa & vbCrLf & " gruppicoge.Number, "
		stringa = stringa & vbCrLf & " conti.Contoreport, "
		stringa = stringa & vbCrLf & " conti.NomeConto AS Dettagli, "
		' Euro sums the importo columns and Saldo sums the euro columns, each as deposits minus
		' withdrawals rounded to two decimals. For example, deposits 100 and withdrawals 30 give
		' 70.00.
		stringa = stringa & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Euro, "
		stringa = stringa & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
		stringa = stringa & vbCrLf & " P.idprogettorendiconto as idprogettorendiconto"
		' With Opzione set, idvaluta becomes an output column, which splits every group by
		' currency. The same column is added to the GROUP BY and to the second SELECT.
		If Opzione Then
			stringa = stringa & vbCrLf & ",P.idvaluta"
		End If
		
		' The site column is a constant: C_Sede when present, otherwise C_Coord, otherwise it is
		' left out. The second SELECT repeats exactly this choice so the UNION keeps matching
		' column counts.
		If Not IsNothing.IsNt(C_Sede) Then
			stringa = stringa & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
		Else
			If Not IsNothing.IsNt(C_Coord) Then
				stringa = stringa & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
			End If
		End If
		
		' The area id is likewise a constant column, added only when Id_Area is present.
		If Not IsNothing.IsNt(Id_Area) Then
			stringa = stringa & vbCrLf & ", " & Id_Area & " as idAreaBil"
		End If
		
		stringa = stringa & vbCrLf & " FROM "
		stringa = stringa & vbCrLf & "        conti INNER JOIN"
		stringa = stringa & vbCrLf & "        OrdineBilancio INNER JOIN"
		stringa = stringa & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		stringa = stringa & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		' NomeContabilità supplies the name of the movement table, aliased P. Every P column below
		' refers to it.
		stringa = stringa & vbCrLf & "        INNER JOIN " & NomeContabilità & "  P " & "ON  conti.IdConto = P.IDConto "
		' Both reclassification joins are outer joins, so accounts without a reclassified group
		' still appear, with nulls in IdGruppoC, Conto and Mastro. EGCR is the parent row of the
		' matched reclassified group.
		stringa = stringa & vbCrLf & "         LEFT OUTER JOIN GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND" 
		stringa = stringa & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge" 
		stringa = stringa & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND" 
		stringa = stringa & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
		' AreeGeografiche is joined only when C_Coord is set, because only the coordination filter
		' reads IdSedePrincipale.
		If Not IsNothing.IsNt(C_Coord) Then
			stringa = stringa & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
		End If
		
		stringa = stringa & vbCrLf & " WHERE "
		' The first part takes accounts with idmastro 1 or 4, filtered strictly between DataIni
		' and DataFin.
		stringa = stringa & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
		stringa = stringa & vbCrLf & " P.DataTransazione Between "  & StringaData(DataIni)   
		stringa = stringa & vbCrLf & " And "   & StringaData(DataFin)  
		' A set C_Sede wins: only movements whose competence site is that site are kept. Otherwise
		' a set C_Coord keeps movements whose competence site, administrative site or area's main
		' site is C_Coord.
		If Not IsNothing.IsNt(C_Sede) Then
			stringa = stringa & vbCrLf & " and ("
			stringa = stringa & vbCrLf & " P.idsedecompetenza= " & C_Sede
			stringa = stringa & vbCrLf & "   )"
		Else
			If Not IsNothing.IsNt(C_Coord) Then
				stringa = stringa & vbCrLf & " and ("
				stringa = stringa & vbCrLf & " P.idsedecompetenza= " & C_Coord
				stringa = stringa & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
				stringa = stringa & vbCrLf & "  Or "
				stringa = stringa & vbCrLf & " P.idsedeamm= " & C_Coord
				stringa = stringa & vbCrLf & "   )"
			End If
		End If
		
		
		' When Check3 is checked, only transactions that have a line on the opening account are
		' kept, matched by NumeroTransazione and idsede.
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			stringa = stringa & vbCrLf & " and ( EXISTS"
			stringa = stringa & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  " 
			stringa = stringa & vbCrLf & "  WHERE" 
			stringa = stringa & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione" 
			stringa = stringa & vbCrLf & " and B.idsede = P.idsede"
			stringa = stringa & vbCrLf & " and ("
			stringa = stringa & vbCrLf & " b.idconto = " & Id_contoApertura
			stringa = stringa & vbCrLf & " )))  "
		Else
			' When Check3 is unchecked, the opposite holds: every transaction that has a line on
			' either closing account is excluded, whatever its own account.
			stringa = stringa & vbCrLf & " and (NOT EXISTS"
			stringa = stringa & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  " 
			stringa = stringa & vbCrLf & "  WHERE" 
			stringa = stringa & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione" 
			stringa = stringa & vbCrLf & " and B.idsede = P.idsede"
			stringa = stringa & vbCrLf & " and ("
			stringa = stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraP
			stringa = stringa & vbCrLf & " or" 
			stringa = stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraE
			stringa = stringa & vbCrLf & " )))  "
			
		End If
		
		' Every non-aggregated column selected above must appear here, including idvaluta when
		' Opzione adds it.
		stringa = stringa & vbCrLf & " GROUP BY "
		stringa = stringa & vbCrLf & " OrdineBilancio.Ordine, "
		stringa = stringa & vbCrLf & " OrdineBilancio.IDMacro, "
		stringa = stringa & vbCrLf & " gruppicoge.IdGruppi, "
		stringa = stringa & vbCrLf & " OrdineBilancio.Natura, "
		stringa = stringa & vbCrLf & " gruppicoge.CDir, "
		stringa = stringa & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		stringa = stringa & vbCrLf & " GruppiCogeRiclCee.Conto, "
		stringa = stringa & vbCrLf & " EGCR.Conto, "
		stringa = stringa & vbCrLf & " gruppicoge.Gruppi, "
		stringa = stringa & vbCrLf & " gruppicoge.Sottogruppi, "
		stringa = stringa & vbCrLf & " gruppicoge.category,  "
		stringa = stringa & vbCrLf & " gruppicoge.Number, "
		stringa = stringa & vbCrLf & " conti.Contoreport, "
		stringa = stringa & vbCrLf & " conti.NomeConto, "
		stringa = stringa & vbCrLf & " gruppicoge.CDir,"
		If Opzione Then
			stringa = stringa & vbCrLf & " P.idvaluta,"
		End If
		stringa = stringa & vbCrLf & " P.idprogettorendiconto"
		' The project filter sits in HAVING on a grouped column, so it acts the same as a WHERE
		' filter on idprogettorendiconto.
		stringa = stringa & vbCrLf & " HAVING (((P.idprogettorendiconto)=" & C_Progetto & "))"
		
		' The SQL UNION also removes duplicate rows across the two parts.
		stringa = stringa & vbCrLf & " UNION " & " SELECT " 
		stringa = stringa & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
		stringa = stringa & vbCrLf & "'" & DataIni & "' as Inizio , "
		stringa = stringa & vbCrLf & "'" & DataFin & "' as Fine , "
		
		stringa = stringa & vbCrLf & " OrdineBilancio.Ordine, "
		stringa = stringa & vbCrLf & " OrdineBilancio.IDMacro, "
		stringa = stringa & vbCrLf & " gruppicoge.IdGruppi, "
		stringa = stringa & vbCrLf & " OrdineBilancio.Natura, "
		' The literal 0 fills the CDir position, and CD is always empty here. That is why CDir is
		' missing from this part's GROUP BY.
		stringa = stringa & vbCrLf & " 0,"
		stringa = stringa & vbCrLf & " '' as CD, "
		stringa = stringa & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		stringa = stringa & vbCrLf & " GruppiCogeRiclCee.Conto, "
		stringa = stringa & vbCrLf & " EGCR.Conto As Mastro, "
		stringa = stringa & vbCrLf & " gruppicoge.Gruppi, "
		stringa = stringa & vbCrLf & " gruppicoge.Sottogruppi, "
		stringa = stringa & vbCrLf & " gruppicoge.category,  "
		stringa = stringa & vbCrLf & " gruppicoge.Number, "
		stringa = stringa & vbCrLf & " conti.Contoreport, "
		stringa = stringa & vbCrLf & " conti.NomeConto AS Dettagli, "
		stringa = stringa & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Euro, "
		stringa = stringa & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
		stringa = stringa & vbCrLf & " P.idprogettorendiconto"
		If Opzione Then
			stringa = stringa & vbCrLf & ",P.idvaluta"
		End If
		
		If Not IsNothing.IsNt(C_Sede) Then
			stringa = stringa & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
		Else
			If Not IsNothing.IsNt(C_Coord) Then
				stringa = stringa & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
			End If
		End If
		
		If Not IsNothing.IsNt(Id_Area) Then
			stringa = stringa & vbCrLf & ", " & Id_Area & " as idAreaBil"
		End If
		
		stringa = stringa & vbCrLf & " FROM "
		stringa = stringa & vbCrLf & "        conti INNER JOIN"
		stringa = stringa & vbCrLf & "        OrdineBilancio INNER JOIN"
		stringa = stringa & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		stringa = stringa & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		stringa = stringa & vbCrLf & "        INNER JOIN " & NomeContabilità & " P" & " ON conti.IdConto = P.IDConto "
		stringa = stringa & vbCrLf & "         LEFT OUTER JOIN GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND" 
		stringa = stringa & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge" 
		stringa = stringa & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND" 
		stringa = stringa & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
		If Not IsNothing.IsNt(C_Coord) Then
			stringa = stringa & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
		End If
		
		stringa = stringa & vbCrLf & " WHERE "
		' The second part takes accounts with idmastro 2 or 3, and its start date is chosen
		' differently.
		stringa = stringa & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3) and  "
		
		stringa = stringa & vbCrLf & " (P.DataTransazione BETWEEN "
		' If DataIni falls in an earlier year than the date F_DataEsercizio returns, DataIni is
		' used. Otherwise that date is used. For example, with DataIni in 2023 and that date in
		' 2024, the range starts at DataIni. With both in 2024, it starts at F_DataEsercizio's
		' date.
		If Year(DataIni) < Year(F_DataEsercizio()) Then
			stringa = stringa & StringaData(DataIni)
		Else
			stringa = stringa & StringaData(F_DataEsercizio())
		End If
		stringa = stringa & vbCrLf & " AND " & StringaData(DataFin)
		stringa = stringa & vbCrLf & " )"
		
		If Not IsNothing.IsNt(C_Sede) Then
			stringa = stringa & vbCrLf & " and ("
			stringa = stringa & vbCrLf & " P.idsedecompetenza= " & C_Sede
			stringa = stringa & vbCrLf & "   )"
		Else
			If Not IsNothing.IsNt(C_Coord) Then
				stringa = stringa & vbCrLf & " and ("
				stringa = stringa & vbCrLf & " P.idsedecompetenza= " & C_Coord
				stringa = stringa & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
				stringa = stringa & vbCrLf & "  Or "
				stringa = stringa & vbCrLf & " P.idsedeamm= " & C_Coord
				stringa = stringa & vbCrLf & "   )"
			End If
		End If
		
		
		
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			stringa = stringa & vbCrLf & " and ( EXISTS"
			stringa = stringa & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  " 
			stringa = stringa & vbCrLf & "  WHERE" 
			stringa = stringa & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione" 
			stringa = stringa & vbCrLf & " and B.idsede = P.idsede"
			stringa = stringa & vbCrLf & " and ("
			stringa = stringa & vbCrLf & " b.idconto = " & Id_contoApertura
			stringa = stringa & vbCrLf & " )))  "
		Else
			stringa = stringa & vbCrLf & " and (NOT EXISTS"
			stringa = stringa & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  " 
			stringa = stringa & vbCrLf & "  WHERE" 
			stringa = stringa & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione" 
			stringa = stringa & vbCrLf & " and B.idsede = P.idsede"
			stringa = stringa & vbCrLf & " and ("
			stringa = stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraP
			stringa = stringa & vbCrLf & " or" 
			stringa = stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraE
			stringa = stringa & vbCrLf & " )))  "
			
		End If
		
		
		
		' This list matches the second SELECT. It has no CDir because a constant stands in its
		' place.
		stringa = stringa & vbCrLf & " GROUP BY "
		stringa = stringa & vbCrLf & " OrdineBilancio.Ordine, "
		stringa = stringa & vbCrLf & " OrdineBilancio.IDMacro, "
		stringa = stringa & vbCrLf & " gruppicoge.IdGruppi, "
		stringa = stringa & vbCrLf & " OrdineBilancio.Natura, "
		stringa = stringa & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		stringa = stringa & vbCrLf & " GruppiCogeRiclCee.Conto, "
		stringa = stringa & vbCrLf & " EGCR.Conto, "
		stringa = stringa & vbCrLf & " gruppicoge.Gruppi, "
		stringa = stringa & vbCrLf & " gruppicoge.Sottogruppi, "
		stringa = stringa & vbCrLf & " gruppicoge.category,  "
		stringa = stringa & vbCrLf & " gruppicoge.Number, "
		stringa = stringa & vbCrLf & " conti.Contoreport, "
		stringa = stringa & vbCrLf & " conti.NomeConto, "
		If Opzione Then
			stringa = stringa & vbCrLf & " P.idvaluta,"
		End If
		stringa = stringa & vbCrLf & " P.idprogettorendiconto"
		stringa = stringa & vbCrLf & " HAVING (((P.idprogettorendiconto)=" & C_Progetto & "))"
		' This parenthesis closes the one opened after "Create view ... as".
		stringa = stringa & vbCrLf & " )"
		
		' From here on, errors jump to the handler, so a failing create is reported to the user.
		On Error GoTo errore
		
		' The DDL runs on the shared connection cn. The view is only created here, not queried.
		cn.Execute(stringa)
		
		' RefreshLinks runs only on request. Because the handler resumes, it also runs after a
		' failed create.
		If Report Then
			RefreshLinks()
		End If
		
		Exit Sub
errore: 
		' Err.Description is shown, and Resume Next continues with the statement after the one
		' that failed.
		MsgBox(Err.Description)
		Resume Next
	End Sub
End Class
