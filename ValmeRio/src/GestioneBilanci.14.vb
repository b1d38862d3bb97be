' Rebuilds the database view EstrazioneBilancioRpt that a report reads. The view holds balances
' for one period, summed from the ledger table named by NomeContabilità. It is built as one SQL
' string from three SELECTs joined by UNION. The first gives one row per project title for
' accounts in mastro 4, the second gives rows per account group for mastri 1 and 4 on project
' 10000001, and the third gives rows per account group for the other mastri. Each SELECT gets the
' same optional filters and extra columns from the parameters and from outside state such as
' Escluso, Id_Area and Id_LinguaClient. The old view is dropped before the new one is created, and
' only a failure of the create reaches the caller.
Imports System.Data.OleDb
Partial Module GestioneBilanci

    ''' <summary>
    ''' This sub assigns none of its parameters, so the ByRef values come back unchanged. Check1 = 1
    ''' sets Escluso, Check2 = 1 narrows the sede filter, Check3 = 1 switches the transaction
    ''' subquery, and Check7 = 1 makes the place filters use the administrative sede. C_Progetto,
    ''' C_Sede, C_Stato and C_Donor each add a filter and a column only when IsNothing.IsNt rejects
    ''' them.
    ''' </summary>
    Public Sub StampaBilancioPdCVerificaPro(ByRef DataIni As DateTime, ByRef DataFin As DateTime, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)
        ' crea la vista che sarà usata dal report

        If IsNothing.IsNt(DataIni) Then
            Exit Sub
        End If
        If IsNothing.IsNt(DataFin) Then
            Exit Sub
        End If
        If IsNothing.IsNt(IsoValuta) Then
            Exit Sub
        End If

        ' Until the create, any runtime error jumps to Errore, which resumes at the next statement. A
        ' failed drop therefore still lets the create run.
        On Error GoTo Errore

        Dim Sql As String

        ' The view name is fixed, so each call replaces the single view the report reads, and a
        ' later call overwrites an earlier one.
        Sql = "drop view EstrazioneBilancioRpt "

        EseguiSqlComm(Sql)

        ' Escluso is not declared in this sub. The value written here stays after the call and is
        ' read by each of the three SELECT blocks below.
        Escluso = False
        If Check1 = 1 Then
            Escluso = True
        End If


        ' The three SELECTs below are combined with UNION. They must keep the same number and
        ' order of columns, and the column names come from this first one. The optional columns
        ' are therefore appended under the same conditions in every block.
        Sql = "Create view EstrazioneBilancioRpt as ("

        Sql = Sql & vbCrLf & " SELECT  TOP (100) PERCENT "

        ' Doubling single quotes keeps a quote in IsoValuta from ending the SQL literal early.
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Concatenating a DateTime uses VB's conversion for the current culture. Inizio and Fine
        ' are therefore text whose format depends on the culture of the running process, unlike
        ' the WHERE clause, which uses StringaData.
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "

        ' Constant grouping values place every row of this block under one heading, next to the
        ' account-group rows of the other two blocks.
        Sql = Sql & vbCrLf & " 2 as Ordine, "
        Sql = Sql & vbCrLf & " 4 as IDMacro, "
        Sql = Sql & vbCrLf & " 'B' as IdGruppi, "
        ' Only the exact value "EN" selects the English labels. Any other value, including an
        ' empty one, gets the Italian labels.
        If Id_LinguaClient = "EN" Then
            Sql = Sql & vbCrLf & " 'Expenditures for cofin-projects' as Natura, "

            Sql = Sql & vbCrLf & " 'B.' AS IdGruppoC, "
            Sql = Sql & vbCrLf & "  'Expenditures for cofin-projects' as  Conto, "
            Sql = Sql & vbCrLf & "  'Expenditures for cofin-projects' as  Mastro, "
            Sql = Sql & vbCrLf & " 'Expenditures for cofin-projects' as Gruppi, "
            Sql = Sql & vbCrLf & " 'Expenditures for cofin-projects' as Sottogruppi, "
        Else
            Sql = Sql & vbCrLf & " 'Oneri Progetto' as Natura, "

            Sql = Sql & vbCrLf & " 'B.' AS IdGruppoC, "
            Sql = Sql & vbCrLf & "  'Oneri Progetto' As Conto,"
            Sql = Sql & vbCrLf & "  'Oneri Progetti'As Mastro, "
            Sql = Sql & vbCrLf & " 'Oneri Progetto' as Gruppi, "
            Sql = Sql & vbCrLf & " 'Oneri Progetto' as Sottogruppi, "
        End If
        Sql = Sql & vbCrLf & " 'B' as Contoreport, "
        ' Progetti is LEFT JOINed. Ledger rows whose idprogettorendiconto has no matching project
        ' get a NULL titolobreve and are summed together into one group.
        Sql = Sql & vbCrLf & " Progetti.titolobreve AS NomeConto, "
        ' Saldo is deposits minus withdrawals. For example, a group with 200 in deposits and 50 in
        ' withdrawals gives 150.00.
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        ' Each non-aggregated column added here has to appear again in this block's GROUP BY under
        ' the same condition, or the create fails.
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            ' C_Sede is a Double turned into text, so a whole value such as 12 is written as 12.
            ' It is a constant column and needs no GROUP BY entry.
            Sql = Sql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If Not IsNothing.IsNt(C_Stato) Then
            Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        ' Id_Area comes from outside this sub. When it is set, every block gets both this column
        ' and the AreaBilProgetti filter.
        If Not IsNothing.IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "

        ' The ledger table name is inserted as is. The alias P is what every filter, subquery and
        ' SediBilAmm call below relies on.
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Sql = Sql & vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto "
        Sql = Sql & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ' per ogni conto dei progetti
        Sql = Sql & vbCrLf & " WHERE "

        ' Only projects with an id above 10000001 reach this block. Project 10000001 is handled by
        ' the second block, and mastro 4 rows with a lower project id appear in neither block.
        Sql = Sql & vbCrLf & " ( conti.idmastro = 4) and  "
        Sql = Sql & vbCrLf & "( P.idprogetto > 10000001) and "

        Sql = Sql & vbCrLf & " P.DataTransazione Between "

        ' BETWEEN includes both ends, so transactions dated exactly DataIni or DataFin are
        ' counted.
        Sql = Sql & StringaData(DataIni)
        Sql = Sql & vbCrLf & " And "
        Sql = Sql & StringaData(DataFin)
        Dim StatoLoc As String

        ' C_Stato takes precedence: when it is set, C_Sede is not used as a filter, although its
        ' columns are still added. The SediBilAmm fragment is used only when both Check7 = 0 and
        ' Escluso is False. Otherwise SediBilSoloAmm is used.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StatoLoc = "P"
                    ' "P" is the alias given to the ledger table in this query. The returned
                    ' fragment is appended after " and " exactly as returned.
                    StringaUtile = SediBilAmm(StatoLoc, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & "" & StringaUtile & ""
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StatoLoc = "P"
                    StringaUtile = SediBilSoloAmm(StatoLoc, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & "" & StringaUtile & ""
                End If
            End If
        Else
            ' This branch runs only when C_Stato is not set. With Escluso or Check7 = 1, rows
            ' match only on the administrative sede. Otherwise they match on the sede of
            ' competence.
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then

                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    ' Unless Check2 = 1, rows whose administrative sede is C_Sede also match. With
                    ' Check2 = 1, only the sede of competence counts.
                    If Not Check2 = 1 Then
                        Sql = Sql & vbCrLf & "  Or "
                        Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql & vbCrLf & "   )"
                End If
            End If
        End If
        ' Nothing is inserted before this fragment, so any connector or spacing has to come from
        ' the text ESoloLocoRifatta returns.
        If Escluso = True Then
            Sql = Sql & ESoloLocoRifatta(C_Sede)
        End If
        ' With Check3 = 1, only transactions that also post to the account from Id_contoApertura()
        ' are kept. Otherwise, transactions that post to either account from Id_contoChiusuraP()
        ' or Id_contoChiusuraE() are dropped.
        If Check3 = 1 Then

            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            ' A transaction is matched on both its number and idsede, so equal numbers at
            ' different sedi stay separate.
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else

            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If

        ' The project filter uses idprogettorendiconto, the same column that is selected and
        ' grouped when C_Progetto is set.
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            ' The area filter keeps a row only if its project is listed in AreaBilProgetti for
            ' Id_Area.
            Sql = Sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql & vbCrLf & " where IdAreaBil =" & Id_Area
            Sql = Sql & vbCrLf & " and  "
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql = Sql & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            ' C_Donor goes into LIKE, so % and _ typed by the user act as wildcards. With no
            ' wildcard the match is an exact comparison.
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        ' The grouping list has to match the non-aggregated columns of this SELECT, including the
        ' two conditional ones added above.
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " Progetti.titolobreve "
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        End If
        ' Groups that net to zero are dropped. Groups whose sum is NULL fail the test too and are
        ' omitted.
        Sql = Sql & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "

        ' UNION, unlike UNION ALL, merges rows that are identical in every column across the three
        ' blocks. This block lists account groups for the common project 10000001.
        Sql = Sql & vbCrLf & " UNION SELECT  TOP (100) PERCENT "
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        ' EGCR is GruppiCogeRiclCee joined to itself through IdGruppoC. Mastro is the Conto of the
        ' parent entry and is NULL when that entry is missing.
        Sql = Sql & vbCrLf & " EGCR.Conto As Mastro, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' These joins are LEFT, so a group with no reclassification row still shows up with NULL
        ' IdGruppoC, Conto and Mastro.
        Sql = Sql & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        Sql = Sql & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql & vbCrLf & " WHERE "
        ' Mastri 1 and 4 are taken here only for project 10000001, which keeps this block apart
        ' from the first one.
        Sql = Sql & vbCrLf & " ((conti.idmastro = 1  and  "
        Sql = Sql & vbCrLf & " P.idprogetto=10000001)  or "
        Sql = Sql & vbCrLf & " ( conti.idmastro = 4 and  "
        Sql = Sql & vbCrLf & " P.idprogetto=10000001))  and "

        Sql = Sql & vbCrLf & " P.DataTransazione Between "

        Sql = Sql & StringaData(DataIni)
        Sql = Sql & vbCrLf & " And "
        Sql = Sql & StringaData(DataFin)

        ' The place, transaction, project, area and donor filters repeat those of the first block.
        ' A change to one block has to be copied to the other two, or the three parts of the
        ' report will disagree.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StatoLoc = "P"
                    StringaUtile = SediBilAmm(StatoLoc, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & "" & StringaUtile & ""
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StatoLoc = "P"
                    StringaUtile = SediBilSoloAmm(StatoLoc, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & "" & StringaUtile & ""
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then

                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Sql = Sql & vbCrLf & "  Or "
                        Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql & vbCrLf & "   )"
                End If
            End If
        End If
        If Escluso = True Then
            Sql = Sql & ESoloLocoRifatta(C_Sede)
        End If
        If Check3 = 1 Then

            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else

            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql & vbCrLf & " where IdAreaBil =" & Id_Area
            Sql = Sql & vbCrLf & " and  "
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql = Sql & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        ' GruppiCogeRiclCee.Conto is listed twice. The grouping is the same as listing it once.
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " EGCR.Conto, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "

        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli "
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        End If
        Sql = Sql & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "
        ' This third block covers every mastro except 1 and 4, with no project-id restriction. Its
        ' period start can differ from the other two blocks.
        Sql = Sql & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        Sql = Sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Sql = Sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        Sql = Sql & vbCrLf & "'" & DataFin & "' as Fine , "
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " EGCR.Conto As Mastro, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        Sql = Sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Sql = Sql & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If Not IsNothing.IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        Sql = Sql & vbCrLf & " FROM "
        Sql = Sql & vbCrLf & "        conti INNER JOIN"
        Sql = Sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        Sql = Sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Sql = Sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Sql = Sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "

        Sql = Sql & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Sql = Sql & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
        Sql = Sql & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
        Sql = Sql & vbCrLf & " WHERE "
        ' Mastri 2, 3 and any value above 4 are included. 1 and 4 are excluded, as are 0 and
        ' negative values.
        Sql = Sql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        Sql = Sql & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' Only the years are compared. If DataIni is in an earlier year than F_DataEsercizio, the
        ' range starts at DataIni. Otherwise it starts at F_DataEsercizio, even when DataIni falls
        ' later in that same year, so the sums run from F_DataEsercizio up to DataFin.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            Sql = Sql & StringaData(DataIni)
        Else
            Sql = Sql & StringaData(F_DataEsercizio)
        End If

        Sql = Sql & vbCrLf & " AND " & StringaData(DataFin)
        Sql = Sql & vbCrLf & " )"
        ' Same filters as the other two blocks, applied to this block's wider date range.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    StatoLoc = "P"
                    StringaUtile = SediBilAmm(StatoLoc, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & "" & StringaUtile & ""
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StatoLoc = "P"
                    StringaUtile = SediBilSoloAmm(StatoLoc, C_Stato)
                    Sql = Sql & vbCrLf & " and "
                    Sql = Sql & vbCrLf & "" & StringaUtile & ""
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    Sql = Sql & vbCrLf & "   )"
                Else
                    Sql = Sql & vbCrLf & " and ("
                    Sql = Sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then
                        Sql = Sql & vbCrLf & "  Or "
                        Sql = Sql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Sql = Sql & vbCrLf & "   )"
                End If
            End If
        End If

        If Escluso = True Then
            Sql = Sql & ESoloLocoRifatta(C_Sede)
        End If
        If Check3 = 1 Then

            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            Sql = Sql & vbCrLf & " )))  "
        Else

            Sql = Sql & vbCrLf & " and (NOT EXISTS"
            Sql = Sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Sql = Sql & vbCrLf & "  WHERE"
            Sql = Sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Sql = Sql & vbCrLf & " and B.idsede =  P.idsede"
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Sql = Sql & vbCrLf & " or"
            Sql = Sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Sql = Sql & vbCrLf & " )))  "
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & " and ("
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Sql = Sql & vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            Sql = Sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Sql = Sql & vbCrLf & " where IdAreaBil =" & Id_Area
            Sql = Sql & vbCrLf & " and  "
            Sql = Sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Sql = Sql & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Sql = Sql & vbCrLf & " and ( EXISTS"
            Sql = Sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Sql = Sql & vbCrLf & "    WHERE"
            Sql = Sql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Sql = Sql & vbCrLf & "       and ("
            Sql = Sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Sql = Sql & vbCrLf & "   )))  "
        End If

        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " OrdineBilancio.Ordine, "
        Sql = Sql & vbCrLf & " OrdineBilancio.IDMacro, "
        Sql = Sql & vbCrLf & " gruppicoge.IdGruppi, "
        Sql = Sql & vbCrLf & " OrdineBilancio.Natura, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " EGCR.Conto, "
        Sql = Sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Sql = Sql & vbCrLf & " gruppicoge.Gruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.Sottogruppi, "
        Sql = Sql & vbCrLf & " gruppicoge.BudgetItem, "
        Sql = Sql & vbCrLf & " gruppicoge.Dettagli"
        If Not IsNothing.IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & ", P.idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & ", P.idsedecompetenza"
        End If
        Sql = Sql & vbCrLf & " having not Sum(eurodepositi-EuroPrelievi)=0 "

        ' This parenthesis closes the one opened after "as" in the CREATE VIEW statement.
        Sql = Sql & vbCrLf & " ) "

        On Error GoTo 0

        ' The create runs with no active handler, so a bad statement raises an error to the caller
        ' and leaves no view, because the drop has already run.
        cn.Execute(Sql)

        ' Without this exit, execution would fall into Errore, and Resume Next with no active
        ' error raises a runtime error.
        Exit Sub
Errore:
        ' Every error before the create continues at the next statement. A failed create is not
        ' handled here and reaches the caller.
        Resume Next

    End Sub
End Module
