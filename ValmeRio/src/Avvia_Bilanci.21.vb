' Both methods rebuild a per-workstation SQL Server view, MovimentiBilancio followed by NomePc,
' holding ledger movements in a date range. Each row is joined to balance-sheet ordering, account
' groups, currency, project and office data. Each method first drops the view through
' EseguiSqlComm, then builds the CREATE VIEW text by concatenation and runs it on cn, so the view
' is what the call leaves behind. Filters come from shared form state (C_Sede, C_Coord, C_Stato,
' C_Progetto, C_Donor, Id_Area) and from Check3, plus Check7 in the second method. Both write the
' same view name, so the last method run decides its content.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Object

Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the local-currency version: amounts come from DareBLoco/AvereBLoco, and the office
    ''' named Field is the administering office (P.idsedeamm).
    ''' </summary>
    Sub StampaMovimentiLoco(ByRef DataIni As Date, ByRef DataFin As Date, ByRef IsoValuta As String)

        ' Returning here happens before the drop, so a call with any missing argument leaves the
        ' previous view in place.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' The drop fails whenever the view does not exist yet; Resume Next carries on with the
        ' following statement, so the create still runs. An error from the create is raised to
        ' the caller.
        On Error GoTo L0
        ' Suffixing NomePc gives each workstation its own view, so concurrent users do not
        ' overwrite each other's data.
        Dim sql As String = "drop view MovimentiBilancio" & NomePc
        EseguiSqlComm(sql)

        sql = "Create view MovimentiBilancio" & NomePc & " as ("
        sql = sql & vbCrLf & " SELECT TOP 100 percent "
        ' Quotes are doubled so an apostrophe in the code cannot close the literal early; the
        ' value becomes a constant column on every row.
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine are text built from the Date's default string conversion, so they follow
        ' the machine's date format, unlike the StringaData values used in the WHERE.
        sql = sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        sql = sql & vbCrLf & "'" & DataFin & "' as Fine , "
        ' With an area chosen, its id is emitted as a constant column, which is why the ORDER BY
        ' later skips AreeBilanci.IdAreaBil in that case.
        If Not IsNt(Id_Area) Then
            sql = sql & Id_Area & " as IdAreaBil, "
        Else
            sql = sql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If

        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & vbCrLf & " P.DataTransazione,"
        sql = sql & vbCrLf & " valute.descrizione as Valuta, "
        sql = sql & vbCrLf & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & vbCrLf & " P.ImportoDepositi,"
        sql = sql & vbCrLf & vbCrLf & " P.ImportoPrelievi, "
        sql = sql & vbCrLf & vbCrLf & " P.DareBLoco, "
        sql = sql & vbCrLf & vbCrLf & " P.AvereBLoco,"
        ' Per-account balance repeated on every row of that account: e.g. rows in range with
        ' DareBLoco 100 and AvereBLoco 30 give Saldo 70 on each of them.
        sql = sql & vbCrLf & " (Select cast(sum(DareBLoco-AvereBLoco) as decimal(18,2)) as Saldo "
        sql = sql & vbCrLf & "       from " & NomeContabilità & " b Where B.idconto = P.idconto"
        sql = sql & vbCrLf & "                                       and "
        sql = sql & vbCrLf & "                                       (B.DataTransazione Between "
        sql = sql & vbCrLf & StringaData(DataIni)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & StringaData(DataFin) & ")"

        ' Lines belonging to a transaction (same NumeroTransazione and idsede) that touches either
        ' closing account are left out of the balance.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS BB "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " BB.NumeroTransazione = B.NumeroTransazione"
        sql = sql & vbCrLf & " and BB.idsede = B.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " BB.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " BB.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        sql = sql & vbCrLf & " ) as Saldo,"
        sql = sql & vbCrLf & " progetti.titolobreve,"
        sql = sql & vbCrLf & " elencosedi.città as Competenza,"


        sql = sql & vbCrLf & vbCrLf & " P.numerotransazione ,"
        sql = sql & vbCrLf & " E.città as Field,"
        sql = sql & vbCrLf & vbCrLf & " P.ref_nr , "
        sql = sql & vbCrLf & vbCrLf & " P.Badge,"
        sql = sql & vbCrLf & vbCrLf & " P.IDConto, "
        sql = sql & vbCrLf & vbCrLf & " P.IDContatto, "
        sql = sql & vbCrLf & vbCrLf & " P.IdValuta, " & " P.idsede ,"
        sql = sql & vbCrLf & vbCrLf & " P.idprogettorendiconto,"
        sql = sql & vbCrLf & vbCrLf & " P.idsedecompetenza"
        ' The column list depends on which filters are set, so a consumer of the view cannot rely
        ' on idsedeamm, Donor or IdStato always being present.
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & ",P.idsedeamm"
        End If
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then
            sql = sql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        ' Joins are nested: OrdineBilancio with gruppicoge is joined to conti first. The
        ' AreaBilOng/AreeBilanci pair is left-joined on the account, so accounts with no area
        ' still appear, with a null IdAreaBil. elencosedi is joined twice, once for the competence
        ' office and once as E.
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "        conti INNER JOIN"
        sql = sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        sql = sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        sql = sql & vbCrLf & "        INNER JOIN valute ON valute.id = P.IDvaluta "
        sql = sql & vbCrLf & "        INNER JOIN progetti ON progetti.Id = P.IDprogettorendiconto "
        sql = sql & vbCrLf & "        INNER JOIN elencosedi ON elencosedi.idsede = P.IDsedecompetenza "
        sql = sql & vbCrLf & "        INNER JOIN elencosedi E ON E.idsede = P.IDsedeamm "
        sql = sql & vbCrLf & "        LEFT JOIN  AreaBilOng "
        sql = sql & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        sql = sql & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"
        sql = sql & vbCrLf & "        Inner Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql = sql & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ' AreeGeografiche is joined only when the coordination filter below needs it; being an
        ' inner join, it also drops rows whose administering office has no geographic record.
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE "

        ' StringaData formats the bounds for SQL; the range is inclusive at both ends.
        sql = sql & vbCrLf & "(P.DataTransazione Between "
        sql = sql & vbCrLf & StringaData(DataIni)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & StringaData(DataFin) & ")"

        If Not IsNt(C_Stato) Then
            ' The office-per-state condition is produced by SediBilSoloAmm against alias P and
            ' kept in the form field StringaUtile, which each call overwrites.
            Me.StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & StringaUtile
        End If
        ' A specific office takes precedence over a coordination office. The coordination filter
        ' matches the competence office, the main office of the administering office's area, or
        ' the administering office itself.
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            sql = sql & vbCrLf & "   )"
        Else
            If Not IsNt(C_Coord) Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If
        ' The returned fragment is appended without any connector, so it must carry its own
        ' leading AND or be empty.
        sql = sql & StampaRicevuta.ESoloLocoRifatta(C_Sede)

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If

        ' Restricts rows to projects linked to the chosen area in AreaBilProgetti.
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If


        ' LIKE lets wildcards typed in C_Donor act as a pattern; without wildcards it matches the
        ' whole name.
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' Checked keeps only transactions that contain an opening-account line. Unchecked excludes
        ' every transaction containing a line on either closing account. Lines are matched to
        ' their transaction by number plus office.
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If

        ' SQL Server accepts ORDER BY inside a view only together with TOP, hence the TOP 100
        ' percent in the select list.
        sql = sql & vbCrLf & " Order by "
        ' The empty branch is intentional: with a constant area column there is nothing to order
        ' by.
        If Not IsNt(Id_Area) Then
        Else
            sql = sql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & vbCrLf & " P.DataTransazione,"

        sql = sql & vbCrLf & " progetti.titolobreve,"
        sql = sql & vbCrLf & " elencosedi.città,"
        sql = sql & vbCrLf & vbCrLf & " P.idprogettorendiconto,"
        sql = sql & vbCrLf & vbCrLf & " P.idsedecompetenza"


        ' Closes the parenthesis opened after "as (".
        sql = sql & vbCrLf & " )"

        ' Clears the handler before the create runs, so a failure reaches the caller.
        On Error GoTo 0
        cn.Execute(sql)

        Exit Sub
' Only reachable while the handler is active, i.e. during the drop, where it skips the failing
' statement.
L0:
        Resume Next

    End Sub

    ''' <summary>
    ''' Builds the euro version: amounts come from EuroDepositi/EuroPrelievi, accounts are limited
    ''' to idmastro 1 or 4, and E is the recording office (P.idsede) exposed as SedeReg.
    ''' </summary>
    Sub StampaMovimentiSede(ByRef DataIni As Date, ByRef DataFin As Date, ByRef IsoValuta As String)

        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' As above, a failed drop (view absent) is skipped so the create still runs.
        On Error GoTo L0
        Dim sql As String = "drop view MovimentiBilancio" & NomePc
        EseguiSqlComm(sql)

        sql = "Create view MovimentiBilancio" & NomePc & " as ("
        sql = sql & vbCrLf & " SELECT TOP 100 percent "
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        sql = sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        sql = sql & vbCrLf & "'" & DataFin & "' as Fine , "
        If Not IsNt(Id_Area) Then
            sql = sql & Id_Area & " as IdAreaBil, "
        Else
            sql = sql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If

        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & " P.DataTransazione,"
        sql = sql & vbCrLf & " valute.descrizione as Valuta, "
        sql = sql & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & " P.ImportoDepositi,"
        sql = sql & vbCrLf & " P.ImportoPrelievi, "
        sql = sql & vbCrLf & " P.EuroDepositi, "
        sql = sql & vbCrLf & " P.EuroPrelievi,"
        ' This balance has no date or closing-account limit, so it covers the account's whole
        ' history. For example, euro deposits of 500 and withdrawals of 200 show 300 on every row
        ' of that account.
        sql = sql & vbCrLf & " (Select cast(sum(eurodepositi-europrelievi) as decimal(18,2)) as Saldo from " & NomeContabilità & " b Where B.idconto = P.idconto) as Saldo,"
        sql = sql & vbCrLf & " progetti.titolobreve,"
        sql = sql & vbCrLf & " elencosedi.città,"
        sql = sql & vbCrLf & " P.numerotransazione ,"
        sql = sql & vbCrLf & " E.città as SedeReg,"
        sql = sql & vbCrLf & " P.ref_nr , "
        sql = sql & vbCrLf & " P.Badge,"
        sql = sql & vbCrLf & " P.IDConto, "
        sql = sql & vbCrLf & " P.IDContatto, "
        sql = sql & vbCrLf & " P.IdValuta, " & " P.idsede ,"
        sql = sql & vbCrLf & " P.idprogettorendiconto as idProgettorendiconto,"
        sql = sql & vbCrLf & " P.idsedecompetenza"
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & ",P.idsedeamm"
        End If
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNt(C_Stato) Then
            sql = sql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "        conti INNER JOIN"
        sql = sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        sql = sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        sql = sql & vbCrLf & "        INNER JOIN valute ON valute.id = P.IDvaluta "
        sql = sql & vbCrLf & "        INNER JOIN progetti ON progetti.Id = P.IDprogettorendiconto "
        sql = sql & vbCrLf & "        INNER JOIN elencosedi ON elencosedi.idsede = P.IDsedecompetenza "
        ' Unlike the local version, E is matched on the recording office, not the administering
        ' one.
        sql = sql & vbCrLf & "        INNER JOIN elencosedi E ON E.idsede = P.IDsede "
        sql = sql & vbCrLf & "        LEFT JOIN  AreaBilOng "
        sql = sql & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        sql = sql & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"
        sql = sql & vbCrLf & "        Inner Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql = sql & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ' Joined only for the coordination filter below; the inner join drops rows whose
        ' administering office lacks a geographic record.
        If Not IsNt(C_Coord) Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE "
        ' Only accounts under ledger groups 1 and 4 are included; the trailing "and" joins to the
        ' date range that follows.
        sql = sql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        sql = sql & vbCrLf & "(P.DataTransazione Between "
        ' No line break precedes the date, so the text reads "Between" directly followed by
        ' StringaData's output.
        sql = sql & StringaData(DataIni)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFin) & ")"

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If Not IsNt(C_Sede) Then
            ' Check7 switches the office filter to the administering office; otherwise the
            ' competence office is used, and both Escluso branches emit that same condition.
            If Check7.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Sede
                sql = sql & vbCrLf & "   )"
            Else
                If Escluso Then
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    sql = sql & vbCrLf & "   )"
                Else
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    sql = sql & vbCrLf & "   )"
                End If
            End If
        Else
            ' Without a specific office, the coordination filter matches competence office, area
            ' main office, or administering office.
            If Not IsNt(C_Coord) Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If


        ' Limits rows to projects registered for the chosen area.
        If Not IsNt(Id_Area) Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If

        ' A row passes if either its competence office or its administering office belongs to the
        ' chosen state.
        If Not IsNt(C_Stato) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            sql = sql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        ES.idstato = " & C_Stato
            sql = sql & vbCrLf & "   )))  "
        End If

        ' The donor name is matched with LIKE against the project's funder, after doubling quotes.
        If Not IsNt(C_Donor) Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If

        ' Same opening/closing rule as the local version: checked keeps opening transactions,
        ' unchecked drops transactions touching a closing account.
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If

        sql = sql & vbCrLf & " Order by "
        ' The empty branch skips the area column when it is a constant.
        If Not IsNt(Id_Area) Then
        Else
            sql = sql & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If

        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & " P.DataTransazione,"

        sql = sql & vbCrLf & " progetti.titolobreve,"
        sql = sql & vbCrLf & " elencosedi.città,"
        sql = sql & vbCrLf & " P.idprogettorendiconto,"
        sql = sql & vbCrLf & " P.idsedecompetenza"


        ' Closes the "as (" that opened the view body.
        sql = sql & vbCrLf & " )"

        On Error GoTo 0
        ' Runs the CREATE VIEW on the shared connection; with the handler cleared, a failure here
        ' reaches the caller.
        cn.Execute(sql)

        Exit Sub
' Only the drop can land here; Resume Next continues with the view creation.
L0:
        Resume Next

    End Sub


End Class
