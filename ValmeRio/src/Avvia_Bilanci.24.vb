' Builds and runs the SQL that drops and recreates the database view EstrazioneBilancioProgetto,
' which holds one project's balance rows in a chosen currency, and keeps two option buttons and a
' tab control in step. The view is a UNION of three grouped SELECTs over the ledger table named by
' NomeContabilità, aliased P: project rows for income/expense masters 1 and 4, rows of the single
' project id 10000001, and rows of every other master. Form-level filters (Id_Area, C_Sede,
' C_Coord, C_Donor, C_Stato, Check3) shape all three branches in the same way. When the caller
' asks for a report, linked tables are refreshed after the view is created.
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Creates the view for project C_Progetto over DataIni..DataFin, labelling rows with
	''' IsoValuta; Vero adds a currency-amount column and groups by P.idValuta, Report triggers a
	''' link refresh. Errors are shown to the user and then raised again to the caller.
	''' </summary>
	Private Sub StampaBilancioProgettoValuta(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Progetto As Double, ByVal IsoValuta As String, ByVal Vero As Boolean, ByVal Report As Boolean)
		Dim C As String
		' If IsNothing.IsNt reports any parameter as missing, the sub returns before the DROP, so
		' the view that already exists is left as it was.
		If IsNothing.IsNt(DataIni) Then
			Exit Sub
		End If
		
		If IsNothing.IsNt(DataFin) Then
			Exit Sub
		End If
		
		If IsNothing.IsNt(C_Progetto) Then
			Exit Sub
		End If
		
		If IsNothing.IsNt(IsoValuta) Then
			Exit Sub
		End If
		
		' The DROP fails when the view does not exist yet, for example on first use, so its error
		' is ignored here.
		On Error Resume Next
		
		
		C = "drop view EstrazioneBilancioProgetto "
		cn.Execute(C)
		
		' From here on, any failure jumps to errore, which reports it and passes it to the caller.
		On Error GoTo errore
		C = "Create view EstrazioneBilancioProgetto as ("
		C = C & vbCrLf & " SELECT "
		
		' Single quotes are doubled so the currency code stays inside the SQL string literal; for
		' example O'X becomes 'O''X'.
		C = C & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
		' The dates go in as text literals through VB's default Date-to-String conversion, so
		' their format follows the current culture.
		C = C & vbCrLf & "'" & DataIni & "' as Inizio , "
		C = C & vbCrLf & "'" & DataFin & "' as Fine , "
		' A fixed Id_Area becomes a constant column and is left out of GROUP BY; otherwise the
		' area column is selected and grouped. All three branches must make the same choice, or
		' the UNION columns stop lining up.
		If Not IsNothing.IsNt(Id_Area) Then
			C = C & Id_Area & " as IdAreaBil, "
		Else
			C = C & vbCrLf & " AreaBilProgetti.IdAreaBil, "
		End If
		C = C & vbCrLf & " OrdineBilancio.Ordine, "
		C = C & vbCrLf & " OrdineBilancio.IDMacro, "
		C = C & vbCrLf & " gruppicoge.IdGruppi, "
		C = C & vbCrLf & " OrdineBilancio.Natura, "
		C = C & vbCrLf & " gruppicoge.Gruppi, "
		C = C & vbCrLf & " gruppicoge.Sottogruppi, "
		C = C & vbCrLf & " gruppicoge.category,  "
		C = C & vbCrLf & " gruppicoge.Number, "
		C = C & vbCrLf & " conti.Contoreport, "
		C = C & vbCrLf & " conti.NomeConto AS Dettagli, "
		' UNION needs the same columns in the same order in every branch, so each Vero, sede,
		' donor and stato addition below is repeated in the other two SELECTs.
		If Vero Then
			C = C & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
		End If
		' Saldo is the euro net, deposits minus withdrawals, summed per group and cast to
		' decimal(18, 2).
		C = C & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo, "
		
		
		C = C & " P.idprogettorendiconto "
		C = C & vbCrLf & ", GruppiCogeRiclCee.conto"
		If Vero Then
			C = C & vbCrLf & ", P.idValuta "
		End If
		' C_Sede takes precedence over C_Coord; the chosen value is emitted as a constant
		' idSedeCompetenza column. If neither is set, the column is absent in all branches.
		If Not IsNothing.IsNt(C_Sede) Then
			C = C & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
		ElseIf Not IsNothing.IsNt(C_Coord) Then
			C = C & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
		End If
		' The donor name is copied as a literal column, with quotes doubled, so every row carries
		' the filter value.
		If Not IsNothing.IsNt(C_Donor) Then
			C = C & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
		End If
		
		If Not IsNothing.IsNt(C_Stato) Then
			C = C & vbCrLf & ", " & C_Stato & " as IdStato"
		End If
		
		' F_AreaBilProg supplies this branch's FROM clause. The inner join to GruppiCogeRiclCee
		' drops any account group that has no reclassification row.
		C = C & vbCrLf & F_AreaBilProg()
		C = C & vbCrLf & "        INNER JOIN GruppiCogeRiclCee ON gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge AND"
		C = C & vbCrLf & "                             GruppiCoge.IdGruppi = GruppiCogeRiclCee.IdCodice"
		C = C & vbCrLf & " WHERE "
		'non vanno PROI e ALTRE ONLUS
		C = C & vbCrLf & " (conti.idmastro = 1 or  conti.idmastro = 4 ) and  "
		' This branch takes project ids above 10000001; the second branch takes exactly 10000001,
		' so the two never share a row.
		C = C & vbCrLf & "( P.idprogetto > 10000001) and "
		' The range here comes from the DataInizio and DataFine text boxes rather than from
		' DataIni and DataFin. Text that CDate cannot parse raises an error and ends at errore.
		C = C & vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text))
		C = C & vbCrLf & " AND " & StringaData(CDate(DataFine.Text))
		C = C & vbCrLf & " )"
		
		' Excludes ledger rows whose account is mapped in AreaBilOng to area 4 or 5.
		C = C & vbCrLf & " and not ( EXISTS"
		C = C & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
		C = C & vbCrLf & "  WHERE"
		
		C = C & vbCrLf & " ABO.idconto =  P.IdConto"
		C = C & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
		C = C & vbCrLf & " ))  "
		
		' When Check3 is checked, only transactions that also hold a row on Id_contoApertura are
		' kept. The match is on the same NumeroTransazione and idsede.
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
			C = C & vbCrLf & "  WHERE"
			
			C = C & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
			C = C & vbCrLf & " and B.idsede =  P.idsede"
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " b.idconto = " & Id_contoApertura
			C = C & vbCrLf & " )))  "
		Else
			' When Check3 is unchecked, any transaction that touches Id_contoChiusuraP or
			' Id_contoChiusuraE at the same idsede is dropped whole.
			C = C & vbCrLf & " and (NOT EXISTS"
			C = C & vbCrLf & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
			C = C & vbCrLf & "  WHERE"
			
			C = C & vbCrLf & " (B.NumeroTransazione =  P.NumeroTransazione"
			C = C & vbCrLf & " and B.idsede =  P.idsede"
			C = C & vbCrLf & " ) and ("
			C = C & vbCrLf & " b.idconto = " & Id_contoChiusuraP
			C = C & vbCrLf & " or"
			C = C & vbCrLf & " b.idconto = " & Id_contoChiusuraE
			C = C & vbCrLf & " )))  "
		End If
		
		' With C_Sede, only its competence site counts. With C_Coord, a row passes if the
		' competence site, the administrative site, or the AreeGeografiche main site equals
		' C_Coord.
		If Not IsNothing.IsNt(C_Sede) Then
			C = C & vbCrLf & " and ("
			C = C & " P.idsedecompetenza= " & C_Sede
			C = C & vbCrLf & "   )"
		ElseIf Not IsNothing.IsNt(C_Coord) Then
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " P.idsedecompetenza= " & C_Coord
			C = C & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
			C = C & vbCrLf & "  Or "
			C = C & vbCrLf & " P.idsedeamm= " & C_Coord
			C = C & vbCrLf & "   )"
		End If
		
		' Keeps rows whose competence or administrative site appears in elencosedi with state
		' C_Stato.
		If Not IsNothing.IsNt(C_Stato) Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
			C = C & vbCrLf & "    WHERE"
			
			C = C & vbCrLf & "       (Es.idsede =  P.idsedecompetenza"
			C = C & vbCrLf & "          or es.idsede =  P.idsedeamm)"
			C = C & vbCrLf & "       and ("
			C = C & vbCrLf & "        ES.idstato = " & C_Stato
			C = C & vbCrLf & "   )))  "
		End If
		
		' LIKE is used, so any % or _ inside C_Donor acts as a wildcard against the funder name.
		If Not IsNothing.IsNt(C_Donor) Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
			C = C & vbCrLf & "    WHERE"
			
			C = C & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
			C = C & vbCrLf & "       and ("
			C = C & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
			C = C & vbCrLf & "   )))  "
		End If
		
		' Every column selected outside the SUMs has to appear here, including P.idValuta when
		' Vero is set. The constant columns are not listed.
		C = C & vbCrLf & " GROUP BY "
		
		If Not IsNothing.IsNt(Id_Area) Then
		Else
			C = C & vbCrLf & " AreaBilProgetti.IdAreaBil, "
		End If
		C = C & vbCrLf & " OrdineBilancio.Ordine, "
		C = C & vbCrLf & " OrdineBilancio.IDMacro, "
		C = C & vbCrLf & " gruppicoge.IdGruppi, "
		C = C & vbCrLf & " OrdineBilancio.Natura, "
		C = C & vbCrLf & " gruppicoge.Gruppi, "
		C = C & vbCrLf & " gruppicoge.Sottogruppi, "
		C = C & vbCrLf & " gruppicoge.category,  "
		C = C & vbCrLf & " gruppicoge.Number, "
		C = C & vbCrLf & " conti.Contoreport, "
		C = C & vbCrLf & " conti.NomeConto, "
		C = C & " P.idprogettorendiconto "
		C = C & vbCrLf & ", GruppiCogeRiclCee.conto"
		If Vero Then
			C = C & vbCrLf & ", P.idValuta "
		End If
		
		' The project filter is applied to the grouped rows, which works because
		' P.idprogettorendiconto is a grouping column.
		C = C & vbCrLf & " HAVING ((( P.idprogettorendiconto)=" & C_Progetto & "))"
		' UNION, not UNION ALL, so a row that is identical in every column across branches appears
		' once in the view.
		C = C & vbCrLf & " UNION  SELECT "
		C = C & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
		C = C & vbCrLf & "'" & DataIni & "' as Inizio , "
		C = C & vbCrLf & "'" & DataFin & "' as Fine , "
		If Not IsNothing.IsNt(Id_Area) Then
			C = C & Id_Area & " as IdAreaBil, "
		Else
			C = C & vbCrLf & " AreaBilOng.IdAreaBil, "
		End If
		C = C & vbCrLf & " OrdineBilancio.Ordine, "
		C = C & vbCrLf & " OrdineBilancio.IDMacro, "
		C = C & vbCrLf & " gruppicoge.IdGruppi, "
		C = C & vbCrLf & " OrdineBilancio.Natura, "
		C = C & vbCrLf & " gruppicoge.Gruppi, "
		C = C & vbCrLf & " gruppicoge.Sottogruppi, "
		C = C & vbCrLf & " gruppicoge.category,  "
		C = C & vbCrLf & " gruppicoge.Number, "
		C = C & vbCrLf & " conti.Contoreport, "
		C = C & vbCrLf & " conti.NomeConto AS Dettagli, "
		If Vero Then
			C = C & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
		End If
		C = C & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo, "
		
		C = C & " P.idprogettorendiconto "
		C = C & vbCrLf & ", GruppiCogeRiclCee.conto"
		If Vero Then
			C = C & vbCrLf & ", P.idValuta "
		End If
		If Not IsNothing.IsNt(C_Sede) Then
			C = C & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
		ElseIf Not IsNothing.IsNt(C_Coord) Then
			C = C & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
		End If
		If Not IsNothing.IsNt(C_Donor) Then
			C = C & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
		End If
		
		If Not IsNothing.IsNt(C_Stato) Then
			C = C & vbCrLf & ", " & C_Stato & " as IdStato"
		End If
		
		' F_AreaBilONG supplies this FROM clause. The LEFT join keeps account groups without a
		' reclassification row, and those rows get a null conto.
		C = C & vbCrLf & F_AreaBilONG()
		C = C & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
		C = C & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
		C = C & vbCrLf & " WHERE "
		C = C & vbCrLf & " ( "
		C = C & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
		' Only master 1 or 4 rows booked to project 10000001 enter this branch.
		C = C & vbCrLf & " ( P.idprogetto = 10000001) ) "
		C = C & vbCrLf & " ) and  "
		
		C = C & vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text))
		C = C & vbCrLf & " AND " & StringaData(CDate(DataFine.Text))
		C = C & vbCrLf & " )"
		
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
			C = C & vbCrLf & "  WHERE"
			
			C = C & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
			C = C & vbCrLf & " and B.idsede =  P.idsede"
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " b.idconto = " & Id_contoApertura
			C = C & vbCrLf & " )))  "
		Else
			C = C & vbCrLf & " and (NOT EXISTS"
			C = C & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
			C = C & vbCrLf & "  WHERE"
			
			C = C & vbCrLf & " (B.NumeroTransazione =  P.NumeroTransazione"
			C = C & vbCrLf & " and B.idsede =  P.idsede"
			C = C & vbCrLf & " ) and ("
			C = C & vbCrLf & " b.idconto = " & Id_contoChiusuraP
			C = C & vbCrLf & " or"
			C = C & vbCrLf & " b.idconto = " & Id_contoChiusuraE
			C = C & vbCrLf & " )))  "
		End If
		
		If Not IsNothing.IsNt(C_Sede) Then
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " P.idsedecompetenza= " & C_Sede
			C = C & vbCrLf & "   )"
		ElseIf Not IsNothing.IsNt(C_Coord) Then
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " P.idsedecompetenza= " & C_Coord
			C = C & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
			C = C & vbCrLf & "  Or "
			C = C & vbCrLf & " P.idsedeamm= " & C_Coord
			C = C & vbCrLf & "   )"
		End If
		If Not IsNothing.IsNt(C_Stato) Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
			C = C & vbCrLf & "    WHERE"
			
			C = C & vbCrLf & "       (Es.idsede =  P.idsedecompetenza"
			C = C & vbCrLf & "          or es.idsede =  P.idsedeamm)"
			C = C & vbCrLf & "       and ("
			C = C & vbCrLf & "        ES.idstato = " & C_Stato
			C = C & vbCrLf & "   )))  "
		End If
		
		If Not IsNothing.IsNt(C_Donor) Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
			C = C & vbCrLf & "    WHERE"
			
			C = C & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
			C = C & vbCrLf & "       and ("
			C = C & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
			C = C & vbCrLf & "   )))  "
		End If
		C = C & vbCrLf & " GROUP BY "
		
		If Not IsNothing.IsNt(Id_Area) Then
		Else
			C = C & vbCrLf & " AreaBilOng.IdAreaBil, "
		End If
		C = C & vbCrLf & " OrdineBilancio.Ordine, "
		C = C & vbCrLf & " OrdineBilancio.IDMacro, "
		C = C & vbCrLf & " gruppicoge.IdGruppi, "
		C = C & vbCrLf & " OrdineBilancio.Natura, "
		C = C & vbCrLf & " gruppicoge.Gruppi, "
		C = C & vbCrLf & " gruppicoge.Sottogruppi, "
		C = C & vbCrLf & " gruppicoge.category,  "
		C = C & vbCrLf & " gruppicoge.Number, "
		C = C & vbCrLf & " conti.Contoreport, "
		C = C & vbCrLf & " conti.NomeConto, "
		C = C & " P.idprogettorendiconto "
		C = C & vbCrLf & ", GruppiCogeRiclCee.conto"
		If Vero Then
			C = C & vbCrLf & ", P.idValuta "
		End If
		
		C = C & vbCrLf & " HAVING ((( P.idprogettorendiconto)=" & C_Progetto & "))"
		' The third branch takes accounts of every master except 1 and 4 and builds its own FROM
		' clause inline.
		C = C & vbCrLf & " UNION  SELECT "
		C = C & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
		C = C & vbCrLf & "'" & DataIni & "' as Inizio , "
		C = C & vbCrLf & "'" & DataFin & "' as Fine , "
		If Not IsNothing.IsNt(Id_Area) Then
			C = C & Id_Area & " as IdAreaBil, "
		Else
			C = C & vbCrLf & " AreeBilanci.IdAreaBil, "
		End If
		C = C & vbCrLf & " OrdineBilancio.Ordine, "
		C = C & vbCrLf & " OrdineBilancio.IDMacro, "
		C = C & vbCrLf & " gruppicoge.IdGruppi, "
		C = C & vbCrLf & " OrdineBilancio.Natura, "
		C = C & vbCrLf & " gruppicoge.Gruppi, "
		C = C & vbCrLf & " gruppicoge.Sottogruppi, "
		C = C & vbCrLf & " gruppicoge.category,  "
		C = C & vbCrLf & " gruppicoge.Number, "
		C = C & vbCrLf & " conti.Contoreport, "
		C = C & vbCrLf & " conti.NomeConto AS Dettagli, "
		If Vero Then
			C = C & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
		End If
		C = C & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
		
		C = C & vbCrLf & " P.idprogettorendiconto"
		C = C & vbCrLf & ", GruppiCogeRiclCee.conto"
		If Vero Then
			C = C & vbCrLf & ",P.idValuta "
		End If
		If Not IsNothing.IsNt(C_Sede) Then
			C = C & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
		ElseIf Not IsNothing.IsNt(C_Coord) Then
			C = C & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
		End If
		If Not IsNothing.IsNt(C_Donor) Then
			C = C & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
		End If
		
		If Not IsNothing.IsNt(C_Stato) Then
			C = C & vbCrLf & ", " & C_Stato & " as IdStato"
		End If
		' conti and OrdineBilancio are joined through gruppicoge using nested ON clauses. The
		' ledger P then attaches on IdConto.
		C = C & vbCrLf & " FROM "
		C = C & vbCrLf & "        conti INNER JOIN"
		C = C & vbCrLf & "        OrdineBilancio INNER JOIN"
		C = C & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		C = C & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		C = C & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
		' The nested LEFT join attaches AreaBilOng and AreeBilanci to P by account. Accounts with
		' no area mapping stay in the result with a null IdAreaBil.
		C = C & vbCrLf & "        LEFT JOIN  AreaBilOng "
		C = C & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
		C = C & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"
		C = C & vbCrLf & "           INNER JOIN GruppiCogeRiclCee ON gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge AND"
		C = C & vbCrLf & "                             GruppiCoge.IdGruppi = GruppiCogeRiclCee.IdCodice"
		' AreeGeografiche is joined only when C_Coord is set, and only the coordination filter
		' below refers to it.
		If Not IsNothing.IsNt(C_Coord) Then
			C = C & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
		End If
		
		C = C & vbCrLf & " WHERE "
		C = C & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro > 4) and  "
		C = C & vbCrLf & " (P.DataTransazione BETWEEN "
		' The start of the range depends on the fiscal-year date. A DataIni in an earlier year
		' than F_DataEsercizio is kept; a DataIni in the same year or later is replaced by
		' F_DataEsercizio. The end of the range is always DataFin.
		If Year(DataIni) < Year(F_DataEsercizio) Then
			C = C & StringaData(DataIni)
		Else
			C = C & StringaData(F_DataEsercizio)
		End If
		C = C & vbCrLf & " AND " & StringaData(DataFin)
		C = C & vbCrLf & " )"
		
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
			C = C & vbCrLf & "  WHERE"
			
			C = C & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			C = C & vbCrLf & " and B.idsede = P.idsede"
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " b.idconto = " & Id_contoApertura
			C = C & vbCrLf & " )))  "
		Else
			C = C & vbCrLf & " and (NOT EXISTS"
			C = C & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
			C = C & vbCrLf & "  WHERE"
			
			C = C & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
			C = C & vbCrLf & " and B.idsede = P.idsede"
			C = C & vbCrLf & " ) and ("
			C = C & vbCrLf & " b.idconto = " & Id_contoChiusuraP
			C = C & vbCrLf & " or"
			C = C & vbCrLf & " b.idconto = " & Id_contoChiusuraE
			C = C & vbCrLf & " )))  "
		End If
		
		' The guard at the top already returns on a missing C_Progetto, so by this point the
		' condition always holds.
		If Not IsNothing.IsNt(C_Progetto) Then
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
			C = C & vbCrLf & "   )"
		End If
		If Not IsNothing.IsNt(C_Sede) Then
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " P.idsedecompetenza= " & C_Sede
			C = C & vbCrLf & "   )"
		ElseIf Not IsNothing.IsNt(C_Coord) Then
			C = C & vbCrLf & " and ("
			C = C & vbCrLf & " P.idsedecompetenza= " & C_Coord
			C = C & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
			C = C & vbCrLf & "  Or "
			C = C & vbCrLf & " P.idsedeamm= " & C_Coord
			C = C & vbCrLf & "   )"
			
		End If
		If Not IsNothing.IsNt(C_Stato) Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
			C = C & vbCrLf & "    WHERE"
			C = C & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
			C = C & vbCrLf & "          or es.idsede = P.idsedeamm)"
			C = C & vbCrLf & "       and ("
			C = C & vbCrLf & "        ES.idstato = " & C_Stato
			C = C & vbCrLf & "   )))  "
			
		End If
		If Not IsNothing.IsNt(C_Donor) Then
			C = C & vbCrLf & " and ( EXISTS"
			C = C & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
			C = C & vbCrLf & "    WHERE"
			C = C & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
			C = C & vbCrLf & "       and ("
			C = C & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
			C = C & vbCrLf & "   )))  "
			
		End If
		' GROUP BY order does not matter to SQL. Only the set of columns has to match the SELECT.
		C = C & vbCrLf & " GROUP BY "
		C = C & vbCrLf & " OrdineBilancio.Ordine, "
		C = C & vbCrLf & " OrdineBilancio.IDMacro, "
		C = C & vbCrLf & " gruppicoge.IdGruppi, "
		If Not IsNothing.IsNt(Id_Area) Then
		Else
			C = C & vbCrLf & " AreeBilanci.IdAreaBil, "
		End If
		C = C & vbCrLf & " OrdineBilancio.Natura, "
		C = C & vbCrLf & " gruppicoge.Gruppi, "
		C = C & vbCrLf & " gruppicoge.Sottogruppi, "
		C = C & vbCrLf & " gruppicoge.category,  "
		C = C & vbCrLf & " gruppicoge.Number, "
		C = C & vbCrLf & " conti.Contoreport, "
		C = C & vbCrLf & " conti.NomeConto, "
		C = C & vbCrLf & " P.idprogettorendiconto"
		C = C & vbCrLf & ", GruppiCogeRiclCee.conto"
		If Vero Then
			C = C & vbCrLf & ",P.idValuta "
		End If
		
		C = C & vbCrLf & " HAVING (((P.idprogettorendiconto)=" & C_Progetto & "))"
		' Closes the parenthesis opened after CREATE VIEW ... AS, which wraps all three SELECTs.
		C = C & vbCrLf & " )"
		On Error GoTo errore
		' The DROP ran earlier, so if this CREATE fails, no view remains until the next successful
		' run.
		cn.Execute(C)
		' Linked tables are refreshed only when the caller intends to open a report on the new
		' view.
		If Report Then
			Call CollegaTabelleLinked.RefreshLinks()
		End If
		Exit Sub
' The message is shown and the same error is raised again, so callers see the failure as well as
' the user.
errore: 
		MsgBox(Err.Description)
		Err.Raise(Err.Number, Err.Source, Err.Description)
	End Sub
	
	''' <summary>
	''' Handles Click, not CheckedChanged. A click that checks Option3 clears Option5, so at most
	''' one of the two stays checked.
	''' </summary>
	Private Sub Option3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option3.Click
		If eventSender.Checked Then
			If Option3.Checked Then
				Option5.Checked = False
			Else
				Option5.Checked = True
			End If
		End If
	End Sub
	
	''' <summary>
	''' This mirrors Option3's handler: a click that checks Option5 clears Option3.
	''' </summary>
	Private Sub Option5_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option5.Click
		If eventSender.Checked Then
			If Option5.Checked Then
				Option3.Checked = False
			Else
				Option3.Checked = True
			End If
		End If
	End Sub
	
	
	''' <summary>
	''' Moves focus to DataInizio for tab indices 0, 1, 3 and 4; tab 2 leaves focus where it is.
	''' </summary>
	Private Sub SSTab2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab2.SelectedIndexChanged
		' The Static is initialised only on the first call, with the index selected at that
		' moment. After that it holds the tab selected before the change.
		Static PX As Short = SSTab2.SelectedIndex
		
		' The check uses the previous tab, not the new one. For example, going from tab 2 to tab 0
		' sets no focus, while going from tab 0 to tab 2 focuses DataInizio.
		Select Case PX
			Case 0
				DataInizio.Focus()
			Case 1
				DataInizio.Focus()
			Case 3
				DataInizio.Focus()
			Case 4
				DataInizio.Focus()
		End Select
		' Stores the current index so the next change can test it.
		PX = SSTab2.SelectedIndex
	End Sub
	
End Class
