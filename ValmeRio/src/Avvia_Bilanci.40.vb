' Rebuilds three SQL Server views over the connection `cn` for a balance extract within a date
' range. The full view sums ledger entries from the table named by NomeContabilità by account
' group and currency. The local-only view sums the same columns from PN_Loco. The combined view
' left-joins the two, so each row carries both totals. Filters come from the method arguments and
' from form state (C_Coord, Id_Area, C_Donor, C_Stato, Escluso, Check3, Check7). The views must be
' created in this order because the last one reads the first two.
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Drops and recreates EstrazioneBilancioProgettoCompl, EstrazioneBilancioProgettoSoloLoco and
	''' EstrazioneBilancioProgetto in sequence, each from one concatenated SQL string executed on
	''' cn. When Report is True it then calls RefreshLinks. C_Sede takes priority over C_Coord, and
	''' C_Coord over C_Stato, when the site filter is chosen.
	''' </summary>
	Public Sub StampaBilancioMSC(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String, ByVal Report As Boolean)

    ' A missing start date, end date or currency leaves the method before any view is dropped, so
    ' the existing views stay as they were.
    If IsNt(DataIni) Then
      Exit Sub
    End If
    If IsNt(DataFin) Then
      Exit Sub
    End If
    If IsNt(IsoValuta) Then
      Exit Sub
    End If
    ' Errors are ignored only around the drop, so a view that does not exist yet (first run) does
    ' not stop the rebuild.
    On Error Resume Next
		Dim SS As String
		SS = "drop view EstrazioneBilancioProgettoCompl "

    cn.Execute(SS)
    ' From here a failure jumps to L0, which shows the error and resumes at the next statement, so
    ' the later views are still attempted.
    On Error GoTo L0
		SS = "Create view EstrazioneBilancioProgettoCompl as ("
		SS = SS & vbCrLf & " SELECT "
		' The currency code becomes a constant text column. Single quotes are doubled so that a
		' value such as O'X stays one SQL literal.
		SS = SS & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
		' The dates are turned into text by the default Date-to-String conversion of the current
		' culture. The WHERE clause formats them through StringaData instead.
		SS = SS & vbCrLf & "'" & DataIni & "' as Inizio , "
		SS = SS & vbCrLf & "'" & DataFin & "' as Fine , "
		SS = SS & vbCrLf & " OrdineBilancio.Ordine, "
		SS = SS & vbCrLf & " OrdineBilancio.IDMacro, "
		SS = SS & vbCrLf & " gruppicoge.IdGruppi, "
    SS = SS & vbCrLf & " OrdineBilancio.Natura, "
    SS = SS & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
    SS = SS & vbCrLf & " GruppiCogeRiclCee.Conto, "
    SS = SS & vbCrLf & " EGCR.Conto As Mastro, "
    SS = SS & vbCrLf & " gruppicoge.Gruppi, "
		SS = SS & vbCrLf & " gruppicoge.Sottogruppi, "
		SS = SS & vbCrLf & " gruppicoge.category,  "
		SS = SS & vbCrLf & " gruppicoge.Number, "
		SS = SS & vbCrLf & " gruppicoge.budgetitem as contoreport, "
		SS = SS & vbCrLf & " gruppicoge.Dettagli, "
		' Three sums per group are each cast to decimal(18,2), which rounds the result. For
		' example, deposits 150.256 minus withdrawals 50 gives 100.26 in Valuta. Saldo uses the
		' euro columns and SaldoCurr uses DareBLoco minus AvereBLoco.
		SS = SS & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As Valuta, "
		SS = SS & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As Saldo "
		SS = SS & vbCrLf & ", cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As SaldoCurr "
		' The id_sede column takes C_Sede when set, otherwise C_Coord, otherwise 0. For example,
		' with C_Sede unset and C_Coord = 12, the text appended is ", 12 as id_sede".
		If Not IsNothing.IsNt(C_Sede) Then
      SS = SS & vbCrLf & ", " & C_Sede & " as id_sede"
    Else
      If Not IsNothing.IsNt(C_Coord) Then
        SS = SS & vbCrLf & ", " & C_Coord & " as id_sede"
      Else
        SS = SS & vbCrLf & ", 0 as id_sede"
      End If
    End If
    ' Area, donor and state columns are added only when their values are set, so the column list
    ' of this view changes between runs. The combined view selects none of them.
    If Not IsNothing.IsNt(Id_Area) Then
      SS = SS & vbCrLf & ", " & Id_Area & " as idAreaBil"
    End If
    If Not IsNothing.IsNt(C_Donor) Then
			SS = SS & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
		End If
		If Not IsNothing.IsNt(C_Stato) Then
			SS = SS & vbCrLf & ", " & C_Stato & " as IdStato"
		End If
		SS = SS & vbCrLf & ", P.IdValuta"
		SS = SS & vbCrLf & "         FROM  gruppicoge INNER JOIN"
		SS = SS & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
    ' The WHERE test on P.DataTransazione fails for NULL, so account groups with no entry in the
    ' range drop out despite the outer join.
    SS = SS & vbCrLf & "         LEFT OUTER JOIN " & NomeContabilità & " AS P ON gruppicoge.IDGruppo = P.idgruppo "
    ' The first join maps the group to its reclassification row. The EGCR self-join then fetches
    ' the row whose IdCodice equals that row's IdGruppoC, giving the Mastro column.
    SS = SS & vbCrLf & "         LEFT OUTER JOIN GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
    SS = SS & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
    SS = SS & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
    SS = SS & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
    ' AreeGeografiche is joined only when C_Coord is set. Being an inner join, it drops entries
    ' whose IdSedeAmm has no row there, even when C_Sede is set and the coordination filter below
    ' is not used.
    If Not IsNothing.IsNt(C_Coord) Then
      SS = SS & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
    End If

	SS = SS & vbCrLf & " WHERE "
		' Only account groups with idmacro from 1 to 4 inclusive are read.
		SS = SS & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "

		SS = SS & vbCrLf & "  and  "
		SS = SS & vbCrLf & " P.DataTransazione Between "

    ' StringaData follows "Between " on the same line, since no line break is added before it.
    SS = SS & StringaData(DataIni)
		SS = SS & vbCrLf & " And "
    SS = SS & StringaData(DataFin)

		' With Check7 checked, a site matches on its administrative site (idsedeamm). Otherwise it
		' matches on the competence site (idsedecompetenza).
		If Not IsNothing.IsNt(C_Sede) Then
			If Check7.CheckState = System.Windows.Forms.CheckState.Checked Then
				SS = SS & vbCrLf & " and  ("
				SS = SS & vbCrLf & " P.idsedeamm= " & C_Sede
				SS = SS & vbCrLf & "   )"
      Else
        If Escluso Then

          SS = SS & vbCrLf & " and ("
          SS = SS & vbCrLf & " P.idsedecompetenza= " & C_Sede
          SS = SS & vbCrLf & "   )"

        Else

          SS = SS & vbCrLf & " and ("
          SS = SS & vbCrLf & " P.idsedecompetenza= " & C_Sede
          SS = SS & vbCrLf & "   )"

        End If

      End If

		Else


      ' A coordination site keeps entries whose competence site, administrative site or the
      ' principal site of the administrative site's area equals C_Coord. For example, with C_Coord
      ' = 12, an entry with idsedecompetenza 5 whose area has IdSedePrincipale 12 is kept.
      If Not IsNothing.IsNt(C_Coord) Then
        SS = SS & vbCrLf & " and ("
        SS = SS & vbCrLf & " P.idsedecompetenza= " & C_Coord
        SS = SS & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
        SS = SS & vbCrLf & "  Or "
        SS = SS & vbCrLf & " P.idsedeamm= " & C_Coord
        SS = SS & vbCrLf & "   )"

      Else
        ' With only a state set, the condition text comes from SediBilAmm. SediBilSoloAmm is used
        ' instead when Check7 is checked or Escluso is true.
        If Not IsNothing.IsNt(C_Stato) Then
          If Not Check7.CheckState = System.Windows.Forms.CheckState.Checked And Not Escluso Then


            If Not IsNothing.IsNt(C_Stato) Then
              StringaUtile = SediBilAmm("P", C_Stato)
              SS = SS & vbCrLf & " and "
              SS = SS & vbCrLf & StringaUtile
            End If

          Else

            If Not IsNothing.IsNt(C_Stato) Then
              StringaUtile = SediBilSoloAmm("P", C_Stato)
              SS = SS & vbCrLf & " and "
              SS = SS & vbCrLf & StringaUtile
            End If

          End If

        End If


      End If


    End If
    ' The text returned by ESoloLocoRifatta is appended as is, with no connector added here. This
    ' view receives it only when Escluso is true.
    If Escluso = True Then
      SS = SS & ESoloLocoRifatta(C_Sede)
    End If

    ' An area keeps only entries whose idprogettorendiconto is listed in AreaBilProgetti for that
    ' IdAreaBil.
    If Not IsNothing.IsNt(Id_Area) Then
      SS = SS & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
      SS = SS & vbCrLf & " where IdAreaBil =" & Id_Area
      SS = SS & vbCrLf & " and  "
      SS = SS & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
      SS = SS & vbCrLf & "  ) "
    End If
    ' Transactions are matched across lines by NumeroTransazione and idsede. When Check3 is
    ' checked, only transactions with a line on the opening account are kept. Otherwise any
    ' transaction with a line on either closing account is excluded.
    If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
      SS = SS & vbCrLf & " and ( EXISTS"

      SS = SS & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
      SS = SS & vbCrLf & "  WHERE"
      SS = SS & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
      SS = SS & vbCrLf & " and B.idsede = P.idsede"
      SS = SS & vbCrLf & " and ("
      SS = SS & vbCrLf & " b.idconto = " & Id_contoApertura()
      SS = SS & vbCrLf & " )))  "

    Else
      SS = SS & vbCrLf & " and (NOT EXISTS"

      SS = SS & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
      SS = SS & vbCrLf & "  WHERE"
      SS = SS & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
      SS = SS & vbCrLf & " and B.idsede = P.idsede"
      SS = SS & vbCrLf & " and ("
      SS = SS & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
      SS = SS & vbCrLf & " or"
      SS = SS & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
      SS = SS & vbCrLf & " )))  "

    End If


		' BExcl is grouped so that HAVING can test it. P.IdValuta is grouped here and in the
		' local-only view, so both give one row per currency for each account group.
		SS = SS & vbCrLf & " GROUP BY "
		SS = SS & vbCrLf & " OrdineBilancio.Ordine, "
		SS = SS & vbCrLf & " OrdineBilancio.IDMacro, "
		SS = SS & vbCrLf & " gruppicoge.IdGruppi, "
    SS = SS & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
    SS = SS & vbCrLf & " GruppiCogeRiclCee.Conto, "
    SS = SS & vbCrLf & " EGCR.Conto , "
    SS = SS & vbCrLf & " OrdineBilancio.Natura, "
    SS = SS & vbCrLf & " gruppicoge.Gruppi, "
		SS = SS & vbCrLf & " gruppicoge.Sottogruppi, "
		SS = SS & vbCrLf & " gruppicoge.category,  "
		SS = SS & vbCrLf & " gruppicoge.Number, "
		SS = SS & vbCrLf & " gruppicoge.budgetitem, "
		SS = SS & vbCrLf & " gruppicoge.Dettagli"
		SS = SS & vbCrLf & ", gruppicoge.BExcl"
    SS = SS & vbCrLf & ", P.IdValuta"
    ' A group is kept when its euro sum is non-zero. A zero or NULL sum is kept only when BExcl is
    ' not 1. For example, a zero-sum group with BExcl = 1 is dropped. A NULL BExcl makes "NOT
    ' BExcl = 1" unknown, so such a zero-sum group is also dropped.
    SS = SS & vbCrLf & " HAVING  "
		SS = SS & vbCrLf & " ((Sum(Eurodepositi-EuroPrelievi) <>0) "
		SS = SS & vbCrLf & " OR (Sum(Eurodepositi-EuroPrelievi) IS NULL and NOT BExcl =1) "
		SS = SS & vbCrLf & " OR (Sum(Eurodepositi-EuroPrelievi) =0 and NOT BExcl =1))"
		SS = SS & vbCrLf & " )"

    On Error GoTo L0
    cn.Execute(SS)
    On Error Resume Next

    ' The local-only view is dropped next, with errors ignored for the same first-run reason.
    SS = "drop view EstrazioneBilancioProgettoSoloLoco "

    cn.Execute(SS)
    On Error GoTo L0
    ' This view mirrors the full view's columns under Loco-suffixed names, so the combined view
    ' can take ValutaLoco and SaldoLoco from it without name clashes.
    SS = "Create view EstrazioneBilancioProgettoSoloLoco as ("
    SS = SS & vbCrLf & " SELECT "
    SS = SS & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
    SS = SS & vbCrLf & "'" & DataIni & "' as Inizio , "
    SS = SS & vbCrLf & "'" & DataFin & "' as Fine , "
    SS = SS & vbCrLf & " OrdineBilancio.Ordine, "
    SS = SS & vbCrLf & " OrdineBilancio.IDMacro, "
    SS = SS & vbCrLf & " gruppicoge.IdGruppi, "
    SS = SS & vbCrLf & " OrdineBilancio.Natura, "
    SS = SS & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
    SS = SS & vbCrLf & " GruppiCogeRiclCee.Conto, "
    SS = SS & vbCrLf & " EGCR.Conto As Mastro, "
    SS = SS & vbCrLf & " gruppicoge.Gruppi, "
    SS = SS & vbCrLf & " gruppicoge.Sottogruppi, "
    SS = SS & vbCrLf & " gruppicoge.category,  "
    SS = SS & vbCrLf & " gruppicoge.Number, "
    SS = SS & vbCrLf & " gruppicoge.budgetitem as contoreport, "
    SS = SS & vbCrLf & " gruppicoge.Dettagli, "
    SS = SS & vbCrLf & " cast(Sum((importodepositi-ImportoPrelievi)) AS decimal(18, 2)) As ValutaLoco, "
    SS = SS & vbCrLf & " cast(Sum((eurodepositi-EuroPrelievi)) AS decimal(18, 2)) As SaldoLoco "
    SS = SS & vbCrLf & ", cast(Sum(DareBLoco - AvereBLoco) AS decimal(18, 2)) As SaldoCurrLoco "


    If Not IsNothing.IsNt(C_Sede) Then
      SS = SS & vbCrLf & ", " & C_Sede & " as id_sede"
    Else
      If Not IsNothing.IsNt(C_Coord) Then
        SS = SS & vbCrLf & ", " & C_Coord & " as id_sede"
      Else
        SS = SS & vbCrLf & ", 0 as id_sede"
      End If
    End If
    If Not IsNothing.IsNt(Id_Area) Then
      SS = SS & vbCrLf & ", " & Id_Area & " as idAreaBil"
    End If
    If Not IsNothing.IsNt(C_Donor) Then
      SS = SS & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
    End If
    If Not IsNothing.IsNt(C_Stato) Then
      SS = SS & vbCrLf & ", " & C_Stato & " as IdStato"
    End If
    SS = SS & vbCrLf & ", P.IdValuta"


    SS = SS & vbCrLf & "         FROM  gruppicoge INNER JOIN"
    SS = SS & vbCrLf & "         OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro INNER JOIN"
    ' Here PN_Loco is inner-joined, so only groups with local entries produce rows.
    SS = SS & vbCrLf & "         PN_Loco P ON gruppicoge.IDGruppo = P.idgruppo LEFT OUTER JOIN"
    SS = SS & vbCrLf & "         GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
    SS = SS & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
    SS = SS & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
    SS = SS & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
    If Not IsNothing.IsNt(C_Coord) Then
      SS = SS & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
    End If
    SS = SS & vbCrLf & " WHERE "
    SS = SS & vbCrLf & " (gruppicoge.idmacro between 1 and 4)   "
    SS = SS & vbCrLf & "  and  "
    SS = SS & vbCrLf & " P.DataTransazione Between "
    SS = SS & StringaData(DataIni)
    SS = SS & vbCrLf & " And "
    SS = SS & StringaData(DataFin)

    If Not IsNothing.IsNt(C_Sede) Then
      If Check7.CheckState = System.Windows.Forms.CheckState.Checked Then
        SS = SS & vbCrLf & " and  ("
        SS = SS & vbCrLf & " P.idsedeamm= " & C_Sede
        SS = SS & vbCrLf & "   )"
      Else
        If Escluso Then

          SS = SS & vbCrLf & " and ("
          SS = SS & vbCrLf & " P.idsedecompetenza= " & C_Sede
          SS = SS & vbCrLf & "   )"

        Else

          SS = SS & vbCrLf & " and ("
          SS = SS & vbCrLf & " P.idsedecompetenza= " & C_Sede
          SS = SS & vbCrLf & "   )"

        End If

      End If

    Else
      If Not IsNothing.IsNt(C_Coord) Then
        SS = SS & vbCrLf & " and ("
        SS = SS & vbCrLf & " P.idsedecompetenza= " & C_Coord
        SS = SS & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
        SS = SS & vbCrLf & "  Or "
        SS = SS & vbCrLf & " P.idsedeamm= " & C_Coord
        SS = SS & vbCrLf & "   )"

      Else
        ' With only a state set, this view always uses SediBilSoloAmm, whatever Check7 or Escluso
        ' hold.
        If Not IsNothing.IsNt(C_Stato) Then
          StringaUtile = SediBilSoloAmm("P", C_Stato)
          SS = SS & vbCrLf & " and "
          SS = SS & vbCrLf & StringaUtile

        End If


      End If


    End If
    ' Unlike the full view, the ESoloLocoRifatta condition is appended here on every run, with
    ' whatever C_Sede holds.
    SS = SS & ESoloLocoRifatta(C_Sede)

    If Not IsNothing.IsNt(Id_Area) Then
      SS = SS & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
      SS = SS & vbCrLf & " where IdAreaBil =" & Id_Area
      SS = SS & vbCrLf & " and  "
      SS = SS & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
      SS = SS & vbCrLf & "  ) "
    End If
    If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
      SS = SS & vbCrLf & " and ( EXISTS"

      SS = SS & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
      SS = SS & vbCrLf & "  WHERE"
      SS = SS & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
      SS = SS & vbCrLf & " and B.idsede = P.idsede"
      SS = SS & vbCrLf & " and ("
      SS = SS & vbCrLf & " b.idconto = " & Id_contoApertura()
      SS = SS & vbCrLf & " )))  "

    Else
      SS = SS & vbCrLf & " and (NOT EXISTS"

      SS = SS & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
      SS = SS & vbCrLf & "  WHERE"
      SS = SS & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
      SS = SS & vbCrLf & " and B.idsede = P.idsede"
      SS = SS & vbCrLf & " and ("
      SS = SS & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
      SS = SS & vbCrLf & " or"
      SS = SS & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
      SS = SS & vbCrLf & " )))  "

    End If

    SS = SS & vbCrLf & " GROUP BY "
    SS = SS & vbCrLf & " OrdineBilancio.Ordine, "
    SS = SS & vbCrLf & " OrdineBilancio.IDMacro, "
    SS = SS & vbCrLf & " gruppicoge.IdGruppi, "
    SS = SS & vbCrLf & " OrdineBilancio.Natura, "
    SS = SS & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
    SS = SS & vbCrLf & " GruppiCogeRiclCee.Conto, "
    SS = SS & vbCrLf & " EGCR.Conto, "
    SS = SS & vbCrLf & " gruppicoge.Gruppi, "
    SS = SS & vbCrLf & " gruppicoge.Sottogruppi, "
    SS = SS & vbCrLf & " gruppicoge.category,  "
    SS = SS & vbCrLf & " gruppicoge.Number, "
    SS = SS & vbCrLf & " gruppicoge.budgetitem, "
    SS = SS & vbCrLf & " gruppicoge.Dettagli"

    SS = SS & vbCrLf & ", gruppicoge.BExcl"
    SS = SS & vbCrLf & ", P.IdValuta"

    ' There is no IS NULL branch here, so groups whose euro sum is NULL are left out of the
    ' local-only view.
    SS = SS & vbCrLf & " HAVING  ((Sum(Eurodepositi-EuroPrelievi) <>0) OR (Sum(Eurodepositi-EuroPrelievi) =0 and NOT BExcl =1))"
    SS = SS & vbCrLf & " )"

    On Error GoTo L0
    cn.Execute(SS)
    On Error Resume Next
    ' The combined view is rebuilt last because it selects from both views created above.
    SS = "drop view EstrazioneBilancioProgetto "

    cn.Execute(SS)
    On Error GoTo L0
    ' The left join keeps every row of the full view. A group with no local entries shows 0 for
    ' ValutaLoco and SaldoLoco, not NULL. Rows are matched on Ordine, IDMacro, IdGruppi,
    ' contoreport and IdValuta, so those five columns must stay in both views.
    SS = "Create view EstrazioneBilancioProgetto as ("
    SS = SS & vbCrLf & " SELECT "
    SS = SS & vbCrLf & " EstrazioneBilancioProgettoCompl.IsoValuta"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Inizio"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Fine"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Ordine"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.IDMacro"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdGruppi"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Natura"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdGruppoC"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Conto "
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Mastro "
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Gruppi"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Sottogruppi"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.category"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Number"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.contoreport"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Dettagli"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Valuta"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Saldo"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.SaldoCurr"
    SS = SS & vbCrLf & " , case when EstrazioneBilancioProgettoSoloLoco.ValutaLoco IS NULL THEN 0 ELSE EstrazioneBilancioProgettoSoloLoco.ValutaLoco END AS ValutaLoco"
    SS = SS & vbCrLf & " , case when EstrazioneBilancioProgettoSoloLoco.SaldoLoco IS NULL THEN 0 ELSE EstrazioneBilancioProgettoSoloLoco.SaldoLoco END as SaldoLoco"
    ' Id_sede and IdValuta come from the full view. SaldoCurrLoco and the optional area, donor and
    ' state columns are not exposed by this view.
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.Id_sede"
    SS = SS & vbCrLf & " , EstrazioneBilancioProgettoCompl.IdValuta"
    SS = SS & vbCrLf & " FROM  EstrazioneBilancioProgettoCompl LEFT  JOIN"
    SS = SS & vbCrLf & " EstrazioneBilancioProgettoSoloLoco ON EstrazioneBilancioProgettoCompl.Ordine = EstrazioneBilancioProgettoSoloLoco.Ordine AND"
    SS = SS & vbCrLf & " EstrazioneBilancioProgettoCompl.IDMacro = EstrazioneBilancioProgettoSoloLoco.IDMacro AND"
    SS = SS & vbCrLf & " EstrazioneBilancioProgettoCompl.IdGruppi = EstrazioneBilancioProgettoSoloLoco.IdGruppi AND"
    ' A NULL contoreport never satisfies the equality, so such a row keeps the local totals of 0.
    SS = SS & vbCrLf & " EstrazioneBilancioProgettoCompl.contoreport = EstrazioneBilancioProgettoSoloLoco.contoreport AND"
    SS = SS & vbCrLf & " EstrazioneBilancioProgettoCompl.IdValuta = EstrazioneBilancioProgettoSoloLoco.IdValuta "
    SS = SS & vbCrLf & " )"


    On Error GoTo L0
    cn.Execute(SS)

    ' RefreshLinks is called only when Report is True, after all three views exist.
    If Report = True Then
      RefreshLinks()
    End If
    Exit Sub
' The handler shows the error text, then Resume Next continues after the failed statement. For
' example, if the full view fails to build, the local-only and combined views are still attempted
' and the method still reaches Exit Sub.
L0:
    MsgBox(Err.Description)
    Resume Next


  End Sub
End Class
