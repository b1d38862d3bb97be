' Builds three database views on the connection cn for a balance report covering a date range and
' a currency. The first view sums ledger movements per account group and currency from the table
' named by NomeContabilità. The second sums the same groups from PN_Loco, and the third left-joins
' the second onto the first so that each row carries both totals. The views must be created in
' that order because the third reads the other two, and each one is dropped and then recreated
' from SQL text assembled at run time. Filters come from the parameters, the Check3 and Check7
' boxes, and values such as C_Coord, Id_Area, C_Donor, C_Stato and Escluso, which are not passed
' in and must already be set before the call.
Imports ADODB
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Recreates EstrazioneBilancioProgettoCompl, then EstrazioneBilancioProgettoSoloLoco, then
	''' EstrazioneBilancioProgetto, and refreshes linked tables only when Report is True. Nothing is
	''' returned; the result is the set of views left in the database.
	''' </summary>
	Public Sub StampaBilancioMSCCD(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String, ByVal Report As Boolean)
		' The method returns before touching the database when IsNothing.IsNt reports that either
		' date or the currency code is unset, so any older views are left unchanged.
		If IsNothing.IsNt(DataIni) Then Exit Sub
		If IsNothing.IsNt(DataFin) Then Exit Sub
		If IsNothing.IsNt(IsoValuta) Then Exit Sub
		' Errors are ignored around the drop so that a view missing on the first run does not stop
		' its creation.
		On Error Resume Next
		Dim MySql As String = "drop view EstrazioneBilancioProgettoCompl "
		cn.Execute(MySql)
		' From here on, a failure jumps to Errori, which shows the message and resumes at the
		' following statement. Later drops and creates still run after a failed step.
		On Error GoTo Errori
		MySql = "Create view EstrazioneBilancioProgettoCompl as ("
		MySql = MySql & vbCrLf & " SELECT "
		' Single quotes in the currency code are doubled so it stays one SQL string literal. The
		' code is stored as a constant column, and so are the two dates on the next lines.
		MySql = MySql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
		MySql = MySql & vbCrLf & "'" & DataIni & "' as Inizio , "
		MySql = MySql & vbCrLf & "'" & DataFin & "' as Fine , "
		MySql = MySql & vbCrLf & " OrdineBilancio.Ordine, "
		MySql = MySql & vbCrLf & " OrdineBilancio.IDMacro, "
		MySql = MySql & vbCrLf & " gruppicoge.IdGruppi, "
		MySql = MySql & vbCrLf & " OrdineBilancio.Natura, "
		MySql = MySql & vbCrLf & " gruppicoge.CDir,"
		' CD labels costs only for macro 4. For example, IDMacro 4 with CDir 1 gives 'C.Diretti',
		' IDMacro 4 with CDir 0 gives 'C.Indiretti', and IDMacro 2 gives an empty string.
		MySql = MySql & vbCrLf & " IIF (OrdineBilancio.IDMacro<>4, '', IIF( gruppicoge.CDir=1 , 'C.Diretti', 'C.Indiretti' )) as CD, "
		MySql = MySql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		MySql = MySql & vbCrLf & " GruppiCogeRiclCee.Conto, "
		MySql = MySql & vbCrLf & " EGCR.Conto As Mastro, "
		MySql = MySql & vbCrLf & " gruppicoge.Gruppi, "
		MySql = MySql & vbCrLf & " gruppicoge.Sottogruppi, "
		MySql = MySql & vbCrLf & " gruppicoge.category,  "
		MySql = MySql & vbCrLf & " gruppicoge.Number, "
		MySql = MySql & vbCrLf & " gruppicoge.budgetitem as contoreport, "
		MySql = MySql & vbCrLf & " gruppicoge.Dettagli, "
		' Three balances come from each group's movements: deposits minus withdrawals in the
		' transaction amount (Valuta), in euro (Saldo), and as local debit minus credit
		' (SaldoCurr). Each is rounded to decimal(18, 2).
		MySql = MySql & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
		MySql = MySql & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo "
		MySql = MySql & vbCrLf & ", cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As SaldoCurr "
		' id_sede is a constant: C_Sede if set, otherwise C_Coord, otherwise 0.
		If Not IsNothing.IsNt(C_Sede) Then
			MySql = MySql & vbCrLf & ", " & C_Sede & " as id_sede"
		Else
			If Not IsNothing.IsNt(C_Coord) Then
				MySql = MySql & vbCrLf & ", " & C_Coord & " as id_sede"
			Else
				MySql = MySql & vbCrLf & ", 0 as id_sede"
			End If
		End If
		' The area, donor and state columns appear only when those values are set, so the view's
		' column list varies between calls.
		If Not IsNothing.IsNt(Id_Area) Then
			MySql = MySql & vbCrLf & ", " & Id_Area & " as idAreaBil"
		End If
		If Not IsNothing.IsNt(C_Donor) Then
			MySql = MySql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
		End If
		If Not IsNothing.IsNt(C_Stato) Then
			MySql = MySql & vbCrLf & ", " & C_Stato & " as IdStato"
		End If
		' Grouping by IdValuta gives one row per account per currency. The local view groups the
		' same way, and the combined view joins on the currency too.
		MySql = MySql & vbCrLf & ", P.IdValuta"
		' Account groups are matched to their order row by macro, then to ledger rows in the table
		' named by NomeContabilità under alias P.
		MySql = MySql & vbCrLf & "         FROM  gruppicoge INNER JOIN"
		MySql = MySql & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		MySql = MySql & vbCrLf & "         LEFT OUTER JOIN " & NomeContabilità & " AS P ON gruppicoge.IDGruppo = P.idgruppo "
		' Two joins read the reclassification table: the first finds the group's own entry, and
		' the EGCR copy finds the parent entry named by IdGruppoC, whose Conto becomes Mastro.
		MySql = MySql & vbCrLf & "         LEFT OUTER JOIN GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
		MySql = MySql & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
		MySql = MySql & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
		MySql = MySql & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"

		' AreeGeografiche is joined only in the coordinator case because only that WHERE branch
		' reads IdSedePrincipale. As an inner join, it drops rows whose administrative site has no
		' entry there.
		If Not IsNothing.IsNt(C_Coord) Then
			MySql = MySql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
		End If
		MySql = MySql & vbCrLf & " WHERE "
		' Only macros 1 through 4 are kept. The date range is inclusive at both ends and uses the
		' literals produced by StringaData.
		MySql = MySql & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
		MySql = MySql & vbCrLf & "  and  "
		MySql = MySql & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
		MySql = MySql & vbCrLf & " And " & StringaData(DataFin)
		' With a site given and Check7 checked, rows are matched on the administrative site.
		' Otherwise they are matched on the competence site, whatever Escluso is.
		If Not IsNothing.IsNt(C_Sede) Then
			If Check7.CheckState = CheckState.Checked Then
				MySql = MySql & vbCrLf & " and  ("
				MySql = MySql & vbCrLf & " P.idsedeamm= " & C_Sede
				MySql = MySql & vbCrLf & "   )"
			Else
				If Escluso Then
					MySql = MySql & vbCrLf & " and ("
					MySql = MySql & vbCrLf & " P.idsedecompetenza= " & C_Sede
					MySql = MySql & vbCrLf & "   )"
				Else
					MySql = MySql & vbCrLf & " and ("
					MySql = MySql & vbCrLf & " P.idsedecompetenza= " & C_Sede
					MySql = MySql & vbCrLf & "   )"
				End If
			End If
		Else
			' With no site but a coordinator, a row is kept when its competence site, its
			' administrative site, or the main site of its administrative site equals C_Coord.
			If Not IsNothing.IsNt(C_Coord) Then
				MySql = MySql & vbCrLf & " and ("
				MySql = MySql & vbCrLf & " P.idsedecompetenza= " & C_Coord
				MySql = MySql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
				MySql = MySql & vbCrLf & "  Or "
				MySql = MySql & vbCrLf & " P.idsedeamm= " & C_Coord
				MySql = MySql & vbCrLf & "   )"
			Else
				' With only a state, the condition text comes from StringheSedi and is built on
				' alias P. SediBilAmm is used when Check7 is unchecked and Escluso is False;
				' SediBilSoloAmm is used otherwise.
				If Not IsNothing.IsNt(C_Stato) Then
					If Not (Check7.CheckState = CheckState.Checked) And Not Escluso Then
						If Not IsNothing.IsNt(C_Stato) Then
							StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
							MySql = MySql & vbCrLf & " and "
							MySql = MySql & vbCrLf & StringaUtile
						End If
					Else
						If Not IsNothing.IsNt(C_Stato) Then
							StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
							MySql = MySql & vbCrLf & " and "
							MySql = MySql & vbCrLf & StringaUtile
						End If
					End If
				End If
			End If
		End If
		If Escluso Then
			' The returned text is appended with no separator or 'and', so it has to start with
			' its own connector for the WHERE clause to stay valid.
			MySql = MySql & StampaRicevuta.ESoloLocoRifatta(C_Sede)
		End If
		' With an area set, only rows whose idprogettorendiconto is listed for that area in
		' AreaBilProgetti are counted.
		If Not IsNothing.IsNt(Id_Area) Then
			MySql = MySql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
			MySql = MySql & vbCrLf & " where IdAreaBil =" & Id_Area
			MySql = MySql & vbCrLf & " and  "
			MySql = MySql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
			MySql = MySql & vbCrLf & "  ) "
		End If
		' With Check3 checked (state 1), only transactions that also post to the opening account
		' are counted. A transaction is identified by NumeroTransazione plus idsede.
		If Check3.CheckState = 1 Then
			MySql = MySql & vbCrLf & " and ( EXISTS"
			MySql = MySql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
			MySql = MySql & vbCrLf & "  WHERE"
			MySql = MySql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			MySql = MySql & vbCrLf & " and B.idsede = P.idsede"
			MySql = MySql & vbCrLf & " and ("
			MySql = MySql & vbCrLf & " b.idconto = " & Id_contoApertura()
			MySql = MySql & vbCrLf & " )))  "
		Else
			' Otherwise, any transaction with a line on either closing account is left out
			' entirely, so closing entries do not cancel the balances.
			MySql = MySql & vbCrLf & " and (NOT EXISTS"
			MySql = MySql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
			MySql = MySql & vbCrLf & "  WHERE"
			MySql = MySql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			MySql = MySql & vbCrLf & " and B.idsede = P.idsede"
			MySql = MySql & vbCrLf & " and ("
			MySql = MySql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
			MySql = MySql & vbCrLf & " or"
			MySql = MySql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
			MySql = MySql & vbCrLf & " )))  "
		End If
		' The grouping lists every non-aggregated column and adds BExcl, which HAVING reads.
		' P.IdValuta gives one row per group per currency.
		MySql = MySql & vbCrLf & " GROUP BY "
		MySql = MySql & vbCrLf & " OrdineBilancio.Ordine, "
		MySql = MySql & vbCrLf & " OrdineBilancio.IDMacro, "
		MySql = MySql & vbCrLf & " gruppicoge.IdGruppi, "
		MySql = MySql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		MySql = MySql & vbCrLf & " GruppiCogeRiclCee.Conto, "
		MySql = MySql & vbCrLf & " EGCR.Conto , "
		MySql = MySql & vbCrLf & " OrdineBilancio.Natura, "
		MySql = MySql & vbCrLf & " gruppicoge.Gruppi, "
		MySql = MySql & vbCrLf & " gruppicoge.Sottogruppi, "
		MySql = MySql & vbCrLf & " gruppicoge.category,  "
		MySql = MySql & vbCrLf & " gruppicoge.Number, "
		MySql = MySql & vbCrLf & " gruppicoge.budgetitem, "
		MySql = MySql & vbCrLf & " gruppicoge.CDir,"
		MySql = MySql & vbCrLf & " gruppicoge.Dettagli"
		MySql = MySql & vbCrLf & ", gruppicoge.BExcl"
		MySql = MySql & vbCrLf & ", P.IdValuta"
		' A group with a nonzero euro balance is always kept. A zero or NULL balance is kept only
		' when BExcl is not 1. For example, a sum of 0 with BExcl 1 is dropped, and a sum of 0
		' with BExcl 0 is kept. A NULL BExcl makes the test unknown, so that zero group is dropped
		' as well.
		MySql = MySql & vbCrLf & " HAVING  "
		MySql = MySql & vbCrLf & " ((Sum(Eurodepositi-EuroPrelievi) <>0) "
		MySql = MySql & vbCrLf & " OR (Sum(Eurodepositi-EuroPrelievi) IS NULL and NOT BExcl =1) "
		MySql = MySql & vbCrLf & " OR (Sum(Eurodepositi-EuroPrelievi) =0 and NOT BExcl =1))"
		' This closes the parenthesis opened after 'as ('.
		MySql = MySql & vbCrLf & " )"

		On Error GoTo Errori

		cn.Execute(MySql)

		On Error Resume Next
		' The second view repeats the first over PN_Loco, and its sums are named ValutaLoco,
		' SaldoLoco and SaldoCurrLoco so the combined view can tell the two sets apart.
		MySql = "drop view EstrazioneBilancioProgettoSoloLoco "
		cn.Execute(MySql)
		On Error GoTo Errori
		MySql = "Create view EstrazioneBilancioProgettoSoloLoco as ("
		MySql = MySql & vbCrLf & " SELECT "
		MySql = MySql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
		MySql = MySql & vbCrLf & "'" & DataIni & "' as Inizio , "
		MySql = MySql & vbCrLf & "'" & DataFin & "' as Fine , "
		MySql = MySql & vbCrLf & " OrdineBilancio.Ordine, "
		MySql = MySql & vbCrLf & " OrdineBilancio.IDMacro, "
		MySql = MySql & vbCrLf & " gruppicoge.IdGruppi, "
		MySql = MySql & vbCrLf & " OrdineBilancio.Natura, "
		MySql = MySql & vbCrLf & " gruppicoge.CDir,"
		MySql = MySql & vbCrLf & " IIF (OrdineBilancio.IDMacro<>4, '', IIF( gruppicoge.CDir=1 , 'C.Diretti', 'C.Indiretti' )) as CD, "
		MySql = MySql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		MySql = MySql & vbCrLf & " GruppiCogeRiclCee.Conto, "
		MySql = MySql & vbCrLf & " EGCR.Conto As Mastro, "
		MySql = MySql & vbCrLf & " gruppicoge.Gruppi, "
		MySql = MySql & vbCrLf & " gruppicoge.Sottogruppi, "
		MySql = MySql & vbCrLf & " gruppicoge.category,  "
		MySql = MySql & vbCrLf & " gruppicoge.Number, "
		MySql = MySql & vbCrLf & " gruppicoge.budgetitem as contoreport, "
		MySql = MySql & vbCrLf & " gruppicoge.Dettagli, "
		MySql = MySql & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As ValutaLoco, "
		MySql = MySql & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As SaldoLoco "
		MySql = MySql & vbCrLf & ", cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As SaldoCurrLoco "
		If Not IsNothing.IsNt(C_Sede) Then
			MySql = MySql & vbCrLf & ", " & C_Sede & " as id_sede"
		Else
			If Not IsNothing.IsNt(C_Coord) Then
				MySql = MySql & vbCrLf & ", " & C_Coord & " as id_sede"
			Else
				MySql = MySql & vbCrLf & ", 0 as id_sede"
			End If
		End If
		If Not IsNothing.IsNt(Id_Area) Then
			MySql = MySql & vbCrLf & ", " & Id_Area & " as idAreaBil"
		End If
		If Not IsNothing.IsNt(C_Donor) Then
			MySql = MySql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
		End If
		If Not IsNothing.IsNt(C_Stato) Then
			MySql = MySql & vbCrLf & ", " & C_Stato & " as IdStato"
		End If
		MySql = MySql & vbCrLf & ", P.IdValuta"
		MySql = MySql & vbCrLf & "         FROM  gruppicoge INNER JOIN"
		MySql = MySql & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"
		' PN_Loco is inner joined, so a group appears here only if it has local rows.
		MySql = MySql & vbCrLf & "         PN_Loco P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
		MySql = MySql & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
		MySql = MySql & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
		MySql = MySql & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
		MySql = MySql & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"

		If Not IsNothing.IsNt(C_Coord) Then
			MySql = MySql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
		End If
		MySql = MySql & vbCrLf & " WHERE "
		MySql = MySql & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
		MySql = MySql & vbCrLf & "  and  "
		MySql = MySql & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
		MySql = MySql & vbCrLf & " And " & StringaData(DataFin)
		If Not IsNothing.IsNt(C_Sede) Then
			If Check7.CheckState = CheckState.Checked Then
				MySql = MySql & vbCrLf & " and  ("
				MySql = MySql & vbCrLf & " P.idsedeamm= " & C_Sede
				MySql = MySql & vbCrLf & "   )"
			Else
				If Escluso Then
					MySql = MySql & vbCrLf & " and ("
					MySql = MySql & vbCrLf & " P.idsedecompetenza= " & C_Sede
					MySql = MySql & vbCrLf & "   )"
				Else
					MySql = MySql & vbCrLf & " and ("
					MySql = MySql & vbCrLf & " P.idsedecompetenza= " & C_Sede
					MySql = MySql & vbCrLf & "   )"
				End If
			End If
		Else
			If Not IsNothing.IsNt(C_Coord) Then
				MySql = MySql & vbCrLf & " and ("
				MySql = MySql & vbCrLf & " P.idsedecompetenza= " & C_Coord
				MySql = MySql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
				MySql = MySql & vbCrLf & "  Or "
				MySql = MySql & vbCrLf & " P.idsedeamm= " & C_Coord
				MySql = MySql & vbCrLf & "   )"
			Else
				If Not IsNothing.IsNt(C_Stato) Then
					' Here the state filter always uses SediBilSoloAmm, whatever Check7 and
					' Escluso are.
					StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
					MySql = MySql & vbCrLf & " and "
					MySql = MySql & vbCrLf & StringaUtile
				End If
			End If
		End If
		' Unlike the first view, this clause is appended whether or not Escluso is set.
		MySql = MySql & StampaRicevuta.ESoloLocoRifatta(C_Sede)

		If Not IsNothing.IsNt(Id_Area) Then
			MySql = MySql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
			MySql = MySql & vbCrLf & " where IdAreaBil =" & Id_Area
			MySql = MySql & vbCrLf & " and  "
			MySql = MySql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
			MySql = MySql & vbCrLf & "  ) "
		End If
		If Check3.CheckState = 1 Then
			MySql = MySql & vbCrLf & " and ( EXISTS"
			' The opening and closing checks still look in the table named by NomeContabilità, so
			' local rows are matched against it by NumeroTransazione and idsede.
			MySql = MySql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
			MySql = MySql & vbCrLf & "  WHERE"
			MySql = MySql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			MySql = MySql & vbCrLf & " and B.idsede = P.idsede"
			MySql = MySql & vbCrLf & " and ("
			MySql = MySql & vbCrLf & " b.idconto = " & Id_contoApertura()
			MySql = MySql & vbCrLf & " )))  "
		Else
			MySql = MySql & vbCrLf & " and (NOT EXISTS"
			MySql = MySql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
			MySql = MySql & vbCrLf & "  WHERE"
			MySql = MySql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			MySql = MySql & vbCrLf & " and B.idsede = P.idsede"
			MySql = MySql & vbCrLf & " and ("
			MySql = MySql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
			MySql = MySql & vbCrLf & " or"
			MySql = MySql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
			MySql = MySql & vbCrLf & " )))  "
		End If
		MySql = MySql & vbCrLf & " GROUP BY "
		MySql = MySql & vbCrLf & " OrdineBilancio.Ordine, "
		MySql = MySql & vbCrLf & " OrdineBilancio.IDMacro, "
		MySql = MySql & vbCrLf & " gruppicoge.IdGruppi, "
		MySql = MySql & vbCrLf & " OrdineBilancio.Natura, "
		MySql = MySql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		MySql = MySql & vbCrLf & " GruppiCogeRiclCee.Conto, "
		MySql = MySql & vbCrLf & " EGCR.Conto, "
		MySql = MySql & vbCrLf & " gruppicoge.Gruppi, "
		MySql = MySql & vbCrLf & " gruppicoge.Sottogruppi, "
		MySql = MySql & vbCrLf & " gruppicoge.category,  "
		MySql = MySql & vbCrLf & " gruppicoge.Number, "
		MySql = MySql & vbCrLf & " gruppicoge.budgetitem, "
		MySql = MySql & vbCrLf & " gruppicoge.CDir,"
		MySql = MySql & vbCrLf & " gruppicoge.Dettagli"
		MySql = MySql & vbCrLf & ", gruppicoge.BExcl"
		MySql = MySql & vbCrLf & ", P.IdValuta"
		' This HAVING clause has no NULL-sum branch. A zero balance is kept only when BExcl is not
		' 1.
		MySql = MySql & vbCrLf & " HAVING  ((Sum(Eurodepositi-EuroPrelievi) <>0) OR (Sum(Eurodepositi-EuroPrelievi) =0 and NOT BExcl =1))"
		MySql = MySql & vbCrLf & " )"

		On Error GoTo Errori

		cn.Execute(MySql)

		On Error Resume Next
		' The combined view is built last because it selects from the two views just created.
		MySql = "drop view EstrazioneBilancioProgetto "
		cn.Execute(MySql)
		On Error GoTo Errori
		MySql = "Create view EstrazioneBilancioProgetto as ("
		MySql = MySql & vbCrLf & " SELECT "
		MySql = MySql & vbCrLf & " EstrazioneBilancioProgettoCompl.IsoValuta"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Inizio"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Fine"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Ordine"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.IDMacro"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdGruppi"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Natura"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.CDir"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.CD "
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdGruppoC"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Conto "
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Mastro "
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Gruppi"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Sottogruppi"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.category"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Number"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.contoreport"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Dettagli"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Valuta"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Saldo"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.SaldoCurr"
		' A full-ledger row with no local match gets 0 instead of NULL. For example, Saldo 500
		' with no local row gives SaldoLoco 0. SaldoCurrLoco is not carried into this view.
		MySql = MySql & vbCrLf & " , case when EstrazioneBilancioProgettoSoloLoco.ValutaLoco IS NULL THEN 0 ELSE EstrazioneBilancioProgettoSoloLoco.ValutaLoco END AS ValutaLoco"
		MySql = MySql & vbCrLf & " , case when EstrazioneBilancioProgettoSoloLoco.SaldoLoco IS NULL THEN 0 ELSE EstrazioneBilancioProgettoSoloLoco.SaldoLoco END as SaldoLoco"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.Id_sede"
		MySql = MySql & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdValuta"
		MySql = MySql & vbCrLf & " FROM  EstrazioneBilancioProgettoCompl LEFT  JOIN"
		' Rows are matched on order, macro, group, report account and currency. A NULL in any of
		' these never equals anything, so such rows get 0 local amounts.
		MySql = MySql & vbCrLf & " EstrazioneBilancioProgettoSoloLoco ON EstrazioneBilancioProgettoCompl.Ordine = EstrazioneBilancioProgettoSoloLoco.Ordine "
		MySql = MySql & vbCrLf & " AND EstrazioneBilancioProgettoCompl.IDMacro = EstrazioneBilancioProgettoSoloLoco.IDMacro"
		MySql = MySql & vbCrLf & " AND EstrazioneBilancioProgettoCompl.IdGruppi = EstrazioneBilancioProgettoSoloLoco.IdGruppi"
		MySql = MySql & vbCrLf & " AND EstrazioneBilancioProgettoCompl.contoreport = EstrazioneBilancioProgettoSoloLoco.contoreport "
		MySql = MySql & vbCrLf & " AND EstrazioneBilancioProgettoCompl.IdValuta = EstrazioneBilancioProgettoSoloLoco.IdValuta "

		MySql = MySql & vbCrLf & " )"

		On Error GoTo Errori

		cn.Execute(MySql)
		' Links are refreshed only after all three views exist, and only when Report is True.
		If Report = True Then
			CollegaTabelleLinked.RefreshLinks()
		End If
		' Exit Sub keeps the normal path from running into the error handler below.
		Exit Sub
Errori:
		' The handler only shows the error text. Resume Next then continues after the failed
		' statement, so the remaining steps still run.
		MsgBox(Err.Description)
		Resume Next
	End Sub

End Class
