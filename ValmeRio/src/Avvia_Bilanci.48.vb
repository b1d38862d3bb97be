' Builds the SQL text for two balance reports from the current row of rrcd1 and the form's filter
' fields; the text is returned for the caller to run. StringaCPCEuro starts from a group and
' currency in that row, and StringaCPTBalance starts from a project in that row. Each returns an
' empty string when its key field is null, and otherwise also leaves the same text in the shared
' field sql. Both read the date range from DataInizio and DataFine and the filters C_Stato,
' C_Sede, C_Coord, C_Progetto, Id_Area, C_Donor and Escluso, and both overwrite StringaUtile when
' C_Stato is set.
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form
#Enable Warning BC42301 ' Commento XML non valido. L'elemento XML <event> è duplicato. Verificare che gli attributi 'name' e 'region' siano univoci.
    ''' <summary>
    ''' Returns one row per budget group (and per site or project when DetField or DetProj is set)
    ''' for transactions that touch the group and currency in rrcd1, with euro totals and an
    ''' ImportoLoco figure that is filled only on the chosen group's rows.
    ''' </summary>
    Private Function StringaCPCEuro() As String
#Enable Warning BC42303 ' Commento XML non valido. Il prefisso spazio dei nomi 'member' non è definito. Verificare che l'elemento spazio dei nomi sia dichiarato.
#Enable Warning BC42301 ' Commento XML non valido. L'elemento XML <member> è duplicato. Verificare che gli attributi 'name' e 'region' siano univoci.
        ' Gruppo is always True, so each "= Gruppo" test below is the same as testing the flag for
        ' True.
        Dim Gruppo As Boolean = True
        ' Stays empty when idgruppo is null, so callers must handle an empty return.
        Dim Salva As String = ""
        Dim GruppoScelto As Double
        If IsNt(rrcd1.Fields("idgruppo").Value) = True Then
        Else
#Disable Warning BC42016 ' Conversione implicita da 'Object' a 'Double'.
            ' The implicit Object-to-Double conversion throws if the field holds a value that
            ' cannot be read as a number.
            GruppoScelto = rrcd1.Fields("idgruppo").Value
#Enable Warning BC42016 ' Conversione implicita da 'Object' a 'Double'.
            sql = " SELECT     "
            ' The first column is a scalar subquery that repeats the chosen group's BudgetItem on
            ' every row, followed by four constant placeholder columns.
            sql = sql & vbCrLf & " (Select BudgetItem from gruppicoge where idgruppo = " & GruppoScelto & ") as BL,'','','','',"

            ' These city columns come from the two Elencosedi joins added under the same condition
            ' in the FROM clause, so both places must change together.
            If DetField = Gruppo Then
                sql = sql & vbCrLf & " Com.Città as IdCompetenza, "
                sql = sql & vbCrLf & " F.Città as IdField, "
            End If
            If DetProj = Gruppo Then
                sql = sql & vbCrLf & " Pr.TitoloBreve,"
            End If
            sql = sql & vbCrLf & " G.BudgetItem "
            sql = sql & vbCrLf & ", G.Dettagli "
            sql = sql & vbCrLf & ", SUM(P.Eurodepositi) AS Incassi "
            sql = sql & vbCrLf & ", SUM(P.Europrelievi) AS Pagamenti "
            sql = sql & vbCrLf & ", SUM(P.Eurodepositi-P.Europrelievi) AS Saldo "
            If DetField = Gruppo Then
                ' ImportoLoco: on the chosen group's rows only, a correlated subquery sums
                ' deposits minus withdrawals for that group in rrcd1's currency, matched to the
                ' outer row's competence and admin site; every other group gets 0.
                sql = sql & vbCrLf & ", Case when G.idgruppo = " & GruppoScelto & " then (Select sum (Eurodepositi-Europrelievi) as Valuta from " & NomeContabilità & " as BB"
                sql = sql & vbCrLf & "   where idgruppo = G.idgruppo and idvaluta= " & rrcd1.Fields("idvaluta").Value
                sql = sql & vbCrLf & "   and IdSedeCompetenza =P.IdSedeCompetenza  "
                sql = sql & vbCrLf & "   and IdSedeAmm =P.IdSedeAmm  "
                ' Rows whose admin site id is 1 or less are left out of ImportoLoco but not out of
                ' the euro totals.
                sql = sql & vbCrLf & "   and IdSedeAmm > 1 "
                ' The project is correlated only when DetProj puts P.idprogettorendiconto in the
                ' GROUP BY, because a grouped query can reference only grouped columns.
                If DetProj = True Then sql = sql & vbCrLf & "   and idprogettorendiconto =P.idprogettorendiconto  "
                sql = sql & vbCrLf & " AND     "
                sql = sql & vbCrLf & "      (DataTransazione BETWEEN "
                sql = sql & vbCrLf & "      " & StringaData(CDate(DataInizio.Text))
                sql = sql & vbCrLf & "      AND "
                sql = sql & vbCrLf & "      " & StringaData(CDate(DataFine.Text))
                sql = sql & vbCrLf & "      )"
                ' Transactions that have any line on the accounts from Id_contoChiusuraP or
                ' Id_contoChiusuraE are dropped. A transaction is identified by NumeroTransazione
                ' together with idsede.
                sql = sql & vbCrLf & " and (NOT EXISTS"
                sql = sql & vbCrLf & " (SELECT  numerotransazione From " & NomeContabilità & "  AS B "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione = BB.NumeroTransazione"

                sql = sql & vbCrLf & " and B.idsede = BB.idsede"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & " )))  "
                sql = sql & vbCrLf & "   ) Else 0 End As ImportoLoco"

            Else
                ' Unlike the branch above, this one does not correlate on IdSedeAmm, because
                ' without DetField that column is not in the GROUP BY and cannot be referenced
                ' here.
                sql = sql & vbCrLf & ", Case when G.idgruppo = " & GruppoScelto & " then (Select sum (Eurodepositi-Europrelievi) as Valuta from " & NomeContabilità & " as BB"
                sql = sql & vbCrLf & "   where idgruppo = G.idgruppo and idvaluta= " & rrcd1.Fields("idvaluta").Value
                sql = sql & vbCrLf & "   and IdSedeCompetenza =P.IdSedeCompetenza  "
                sql = sql & vbCrLf & "   and IdSedeAmm > 1 "
                If DetProj = True Then sql = sql & vbCrLf & "   and idprogettorendiconto =P.idprogettorendiconto  "
                sql = sql & vbCrLf & " AND     "
                sql = sql & vbCrLf & "      (DataTransazione BETWEEN "
                sql = sql & vbCrLf & "      " & StringaData(CDate(DataInizio.Text))
                sql = sql & vbCrLf & "      AND "
                sql = sql & vbCrLf & "      " & StringaData(CDate(DataFine.Text))
                sql = sql & vbCrLf & "      )"
                sql = sql & vbCrLf & " and (NOT EXISTS"
                sql = sql & vbCrLf & " (SELECT  numerotransazione From " & NomeContabilità & "  AS B "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione = BB.NumeroTransazione"

                sql = sql & vbCrLf & " and B.idsede = BB.idsede"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & " )))  "
                sql = sql & vbCrLf & "   ) Else 0 End As ImportoLoco"
            End If
            ' The group id from rrcd1 is written into the text as an unnamed constant column, next
            ' to each row's own group id.
            sql = sql & vbCrLf & ", " & rrcd1.Fields("IdGruppo").Value
            sql = sql & vbCrLf & ", G.idgruppo"
            If DetField = Gruppo Then
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
            End If
            If DetProj = Gruppo Then
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
            End If

            sql = sql & vbCrLf & " FROM         "
            sql = sql & vbCrLf & " gruppicoge AS G "
            ' The inner join drops any group that has no matching GruppiCogeRiclCee row on both
            ' keys, even though none of its columns are selected.
            sql = sql & vbCrLf & " INNER JOIN  GruppiCogeRiclCee AS GC ON G.IDMacro = GC.IDMacroContiCoge AND G.IdGruppi = GC.IdCodice "
            sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " P ON G.IDGruppo = P.idgruppo"
            ' The join is needed only for the C_Coord filter, which references
            ' AreeGeografiche.IdSedePrincipale. As an inner join, it also drops rows whose admin
            ' site has no AreeGeografiche row.
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
            End If
            If DetField = Gruppo Then
                sql = sql & vbCrLf & " inner join Elencosedi Com on Com.idsede = P.IdSedeCompetenza "
                sql = sql & vbCrLf & " inner join Elencosedi F on F.idsede = P.IdSedeAmm "
            End If
            If DetProj = Gruppo Then
                sql = sql & vbCrLf & " inner join Progetti Pr on Pr.id = P.idprogettorendiconto"
            End If
            sql = sql & vbCrLf & " WHERE     "
            ' BETWEEN includes both end dates. CDate throws if either text box does not hold a
            ' valid date.
            sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
            sql = sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
            sql = sql & vbCrLf & " )"
            ' This keeps every line of any transaction that has a line on the chosen group in the
            ' chosen currency, so counterpart groups appear too. For example, a transaction with
            ' lines on groups 12 and 40, with 12 chosen, yields rows for both 12 and 40, with
            ' ImportoLoco nonzero only on 12.
            sql = sql & vbCrLf & " and (   EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione From " & NomeContabilità & "  AS B "
            sql = sql & vbCrLf & "     WHERE"
            sql = sql & vbCrLf & "     B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & "     and B.idsede = P.idsede"
            sql = sql & vbCrLf & "  and B.idgruppo= " & GruppoScelto
            sql = sql & vbCrLf & "  and B.idvaluta= " & rrcd1.Fields("idvaluta").Value
            sql = sql & vbCrLf & "  ))  "

            ' Check7 chooses which fragment builder filters by C_Stato. Both receive the alias
            ' "P", and their result is added after an explicit " and ".
            If IsNt(C_Stato) = False Then
                If Check7.CheckState = CheckState.Unchecked Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                Else
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If

            ' C_Sede takes precedence over C_Coord. ConField widens the site match from the
            ' competence site to the admin site as well.
            If IsNt(C_Sede) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                If ConField = True Then
                    sql = sql & vbCrLf & " OR P.idsedeamm= " & C_Sede
                End If
                sql = sql & vbCrLf & "   )"
            ElseIf IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord

                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If

            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
                sql = sql & vbCrLf & "   )"
            End If

            ' Keeps only projects that are listed in AreaBilProgetti for Id_Area.
            If IsNt(Id_Area) = False Then
                sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
                sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
                sql = sql & vbCrLf & " and  "
                sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
                sql = sql & vbCrLf & "  ) "
            End If

            ' Single quotes in C_Donor are doubled so the literal stays well formed. Any % or _ it
            ' contains still act as LIKE wildcards.
            If IsNt(C_Donor) = False Then
                sql = sql & vbCrLf & " and ( EXISTS"
                sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
                sql = sql & vbCrLf & "    WHERE"
                sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
                sql = sql & vbCrLf & "       and ("
                sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
                sql = sql & vbCrLf & "   )))  "
            End If
            ' The fragment from ESoloLocoRifatta is appended as is, with no connector or line
            ' break added here.
            If Escluso = True Then sql += ESoloLocoRifatta(C_Sede)
            ' This applies the same exclusion of transactions touching the two accounts as in
            ' ImportoLoco, but to the main rows.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione From " & NomeContabilità & "  AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"

            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
            ' Without DetField, P.IdSedeCompetenza is still grouped because the ImportoLoco
            ' subquery references it. Rows are therefore split by competence site even though no
            ' site column is shown.
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " G.idgruppo"
            sql = sql & vbCrLf & ", G.BudgetItem "
            sql = sql & vbCrLf & ", G.Dettagli "
            If DetField = Gruppo Then
                sql = sql & vbCrLf & ", Com.Città"
                sql = sql & vbCrLf & ", F.Città "
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "

            Else
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
            End If
            If DetProj = Gruppo Then
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
                sql = sql & vbCrLf & ", Pr.titolobreve"
            End If

            ' Ordering puts project title first when DetProj is set, then group, then cities when
            ' DetField is set.
            sql = sql & vbCrLf & " Order BY "
            If DetProj = Gruppo Then
                sql = sql & vbCrLf & " Pr.titolobreve, "
            End If
            sql = sql & vbCrLf & " G.BudgetItem "
            sql = sql & vbCrLf & ", G.Dettagli "
            If DetField = Gruppo Then
                sql = sql & vbCrLf & ", Com.Città"
                sql = sql & vbCrLf & ", F.Città "
            End If
            Salva = sql

        End If
        Return Salva

    End Function
    ''' <summary>
    ''' Returns one row per budget group (split by site or project when DetField or DetProj is set)
    ''' for the project in rrcd1's idprogettorendiconto, ordered by OrdineBilancio. It returns an
    ''' empty string when that field is null.
    ''' </summary>
    Private Function StringaCPTBalance() As String


        Dim Gruppo As Boolean = True
        Dim Salva As String = ""
        Dim ProgettoScelto As Double
        If IsNt(rrcd1.Fields("idprogettorendiconto").Value) = True Then
        Else
#Disable Warning BC42016 ' Conversione implicita da 'Object' a 'Double'.
            ' Like the group id above, a value that cannot be read as a number throws here.
            ProgettoScelto = rrcd1.Fields("idprogettorendiconto").Value
#Enable Warning BC42016 ' Conversione implicita da 'Object' a 'Double'.
            sql = " SELECT     "

            If DetField = Gruppo Then
                sql = sql & vbCrLf & " Com.Città as IdCompetenza, "
                sql = sql & vbCrLf & " F.Città as IdField, "
            End If
            sql = sql & vbCrLf & " OrdineBilancio.Ordine "
            sql = sql & vbCrLf & ", OrdineBilancio.Natura "
            sql = sql & vbCrLf & ", G.IdGruppi "
            sql = sql & vbCrLf & ", G.BudgetItem "
            sql = sql & vbCrLf & ", G.Dettagli "
            sql = sql & vbCrLf & ", SUM(P.Eurodepositi) AS Incassi "
            sql = sql & vbCrLf & ", SUM(P.Europrelievi) AS Pagamenti "
            sql = sql & vbCrLf & ", SUM(P.Eurodepositi-P.Europrelievi) AS Saldo "
            ' Loco is always 0. No local-currency figure is computed in this query, unlike
            ' ImportoLoco in StringaCPCEuro.
            sql = sql & vbCrLf & ", 0 as Loco"
            sql = sql & vbCrLf & ", G.idGruppo "

            If DetField = Gruppo Then
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
            End If
            ' Only the project id is added here. There is no join to Progetti and no title column,
            ' unlike StringaCPCEuro.
            If DetProj = Gruppo Then
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
            End If

            sql = sql & vbCrLf & " FROM         "
            sql = sql & vbCrLf & " gruppicoge AS G "
            sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " P ON G.IDGruppo = P.idgruppo"
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
            End If
            If DetField = Gruppo Then
                sql = sql & vbCrLf & " inner join Elencosedi Com on Com.idsede = P.IdSedeCompetenza "
                sql = sql & vbCrLf & " inner join Elencosedi F on F.idsede = P.IdSedeAmm "
            End If
            ' OrdineBilancio is an inner join, so groups whose macro has no OrdineBilancio row are
            ' dropped. GruppiCogeRiclCee is a left join here, so groups without a match are kept,
            ' unlike the inner join in StringaCPCEuro.
            sql = sql & vbCrLf & "        INNER JOIN OrdineBilancio  ON OrdineBilancio.IDMacroContiCoge = G.IDMacro "
            sql = sql & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON G.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
            sql = sql & vbCrLf & "        G.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
            sql = sql & vbCrLf & " WHERE     "
            sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
            sql = sql & vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " " & StringaData(CDate(DataFine.Text))
            sql = sql & vbCrLf & " )"

            sql = sql & vbCrLf & " and "
            ' Only transactions of the chosen project are kept. There is no currency filter, so
            ' all currencies add into the euro totals.
            sql = sql & vbCrLf & "  P.idprogettorendiconto= " & ProgettoScelto

            If IsNt(C_Stato) = False Then
                If Check7.CheckState = CheckState.Unchecked Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                Else
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If

            If IsNt(C_Sede) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                If ConField = True Then
                    sql = sql & vbCrLf & " OR P.idsedeamm= " & C_Sede
                End If
                sql = sql & vbCrLf & "   )"
            ElseIf IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If

            ' When C_Progetto is set to a project other than the one in rrcd1, the two conditions
            ' cannot both hold and the result is empty.
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
                sql = sql & vbCrLf & "   )"
            End If

            If IsNt(Id_Area) = False Then
                sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
                sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
                sql = sql & vbCrLf & " and  "
                sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
                sql = sql & vbCrLf & "  ) "
            End If

            If IsNt(C_Donor) = False Then
                sql = sql & vbCrLf & " and ( EXISTS"
                sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
                sql = sql & vbCrLf & "    WHERE"
                sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
                sql = sql & vbCrLf & "       and ("
                sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
                sql = sql & vbCrLf & "   )))  "
            End If

            ' The closing-account exclusion below works as in StringaCPCEuro and must stay after
            ' the ESoloLocoRifatta fragment, which is appended without a connector.
            If Escluso = True Then sql += ESoloLocoRifatta(C_Sede)
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione From " & NomeContabilità & "  AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"

            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "

            ' Every non-aggregated selected column is grouped here. The order of GROUP BY columns
            ' does not change the result, only the ORDER BY below does.
            sql = sql & vbCrLf & " GROUP BY "

            If DetField = Gruppo Then
                sql = sql & vbCrLf & " Com.Città, "
                sql = sql & vbCrLf & " F.Città, "
            End If
            sql = sql & vbCrLf & " OrdineBilancio.Ordine "
            sql = sql & vbCrLf & ", OrdineBilancio.Natura "
            sql = sql & vbCrLf & ", G.IdGruppi "
            sql = sql & vbCrLf & ", G.BudgetItem "
            sql = sql & vbCrLf & ", G.Dettagli "
            sql = sql & vbCrLf & ", G.idGruppo "
            If DetField = Gruppo Then
                sql = sql & vbCrLf & ", P.IdSedeCompetenza "
                sql = sql & vbCrLf & ", P.IdSedeAmm "
            End If
            If DetProj = Gruppo Then
                sql = sql & vbCrLf & ", P.idprogettorendiconto"
            End If
            ' Rows follow OrdineBilancio.Ordine and Natura first, so the report layout follows
            ' that table rather than the group names.
            sql = sql & vbCrLf & " Order BY "
            sql = sql & vbCrLf & " OrdineBilancio.Ordine "
            sql = sql & vbCrLf & ", OrdineBilancio.Natura "
            sql = sql & vbCrLf & ", G.IdGruppi "
            sql = sql & vbCrLf & ", G.BudgetItem "
            sql = sql & vbCrLf & ", G.Dettagli "

            If DetField = Gruppo Then
                sql = sql & vbCrLf & ", Com.Città"
                sql = sql & vbCrLf & ", F.Città "
            End If

            ' The shared sql field holds the same text after the call, so later code that reads
            ' sql sees this query.
            Salva = sql

        End If
        Return Salva

    End Function

End Class
