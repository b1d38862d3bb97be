' Rebuilds the database view EstrazioneBilancioProgetto, which sums account movements per account
' group and reporting project over a date range, then refreshes the linked tables through
' CollegaTabelleLinked so the new view can be read. StampaBilancio drops the view and builds the
' CREATE VIEW text as one string from three grouped SELECTs joined by UNION ALL, then runs it on
' cn. The first two branches cover mastro 1 and 4 rows, split by project number and by the area
' 4/5 accounts in AreaBilOng. The third branch covers every other mastro. All three read the same
' inputs: the method's filter arguments, the Check3 and Check7 boxes, Escluso, Id_Area and
' C_Coord. F_AreaBilProg, F_AreaBilONG and F_AreaBilPatr supply the FROM part of each branch.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds and runs the view for one report request. The numeric filters C_Progetto, C_Sede and
    ''' C_Stato are Doubles turned into text by concatenation, and C_Donor is embedded as a quoted
    ''' literal. The shown code never assigns any parameter, so passing them ByRef does not change
    ''' the caller's values here.
    ''' </summary>
    Sub StampaBilancio(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef C_Donor As String, ByRef C_Stato As Double)
        ' If IsNothing.IsNt is true for the start date, end date or currency code, the method
        ' returns before it drops or creates anything, so the existing view stays as it was.
        If IsNothing.IsNt(DataIni) Then Exit Sub
        If IsNothing.IsNt(DataFin) Then Exit Sub
        If IsNothing.IsNt(IsoValuta) Then Exit Sub

' The On Error Resume Next that follows replaces this handler. From here until handling is
' switched off, a failing statement, such as dropping a view that does not exist, is skipped and
' the next statement runs.
On Error GoTo L0
On Error Resume Next

        Dim Fl As String
' The view is dropped first so that CREATE VIEW does not clash with an existing view of the same
' name. On the very first run the drop fails and the error is ignored.
Fl = "drop view EstrazioneBilancioProgetto "
EseguiSqlComm (Fl)
' Fl is reassigned here, so the drop text is discarded and everything after this builds the single
' CREATE VIEW statement.
Fl = "Create view EstrazioneBilancioProgetto as ("

        Fl = Fl & vbCrLf & " SELECT "
        ' Each single quote in the currency code is doubled so that the value stays inside its SQL
        ' string literal.
        Fl = Fl & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine are the dates converted to String by Visual Basic, stored as text
        ' columns. They are not the StringaData form that the WHERE clauses use for filtering.
        Fl = Fl & vbCrLf & "'" & DataIni & "' as Inizio , "
        Fl = Fl & vbCrLf & "'" & DataFin & "' as Fine , "
        ' When Id_Area is set, the area is written as a constant column and left out of GROUP BY.
        ' Otherwise each row carries the area from the joined table, and that column is grouped.
        If Not IsNothing.IsNt(Id_Area) Then
            Fl = Fl & Id_Area & " as IdAreaBil, "
        Else
            Fl = Fl & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Fl = Fl & vbCrLf & " OrdineBilancio.Ordine, "
        Fl = Fl & vbCrLf & " OrdineBilancio.IDMacro, "
        Fl = Fl & vbCrLf & " gruppicoge.IdGruppi, "
        Fl = Fl & vbCrLf & " OrdineBilancio.Natura, "
        Fl = Fl & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Fl = Fl & vbCrLf & " gruppicoge.Gruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.Sottogruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Fl = Fl & vbCrLf & " gruppicoge.Dettagli AS Dettagli, "
        ' Saldo is deposits minus withdrawals, summed per group and rounded to two decimals. For
        ' example, rows with deposits 150.00 and 0 and withdrawals 0 and 40.25 give 109.75.
        Fl = Fl & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        ' Each optional column below starts with its own comma, so the select list stays valid
        ' whether none, some or all of them are added.
        Fl = Fl & vbCrLf & " P.idprogettorendiconto"

        ' The competence sede column comes from C_Sede if it is set, otherwise from C_Coord,
        ' otherwise it is omitted. The same rule repeats in every branch, so the UNION columns
        ' still line up.
        If Not IsNothing.IsNt(C_Sede) Then
            Fl = Fl & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Fl = Fl & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If

        ' The donor name is a constant column, so it needs no GROUP BY entry. Its quotes are
        ' doubled as for the currency.
        If Not IsNothing.IsNt(C_Donor) Then
            Fl = Fl & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Fl = Fl & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' The helper's text sits straight after the select list. It must therefore provide the
        ' FROM clause and the joins for the aliases used below, such as P, conti, gruppicoge,
        ' OrdineBilancio and AreaBilProgetti.
        Fl = Fl & vbCrLf & F_AreaBilProg()
        
        ' A LEFT join keeps groups that have no reclassification row. For those groups Conto comes
        ' out NULL instead of the movements being dropped.
        Fl = Fl & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Fl = Fl & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Fl = Fl & vbCrLf & " WHERE "
        ' This branch takes only mastro 1 and 4 rows whose reporting project id is strictly
        ' greater than 10000001. Project 10000001 itself is summed by the second branch.
        Fl = Fl & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        Fl = Fl & vbCrLf & "(P.idprogettorendiconto > 10000001) and "
        ' BETWEEN includes both ends, so movements dated on the start day or the end day are
        ' counted.
        Fl = Fl & vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DataIni) & vbCrLf & " AND " & StringaData(DataFin)
        Fl = Fl & vbCrLf & " )"

        Fl = Fl & vbCrLf & " and not ( EXISTS"
        Fl = Fl & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        Fl = Fl & vbCrLf & "  WHERE"
        Fl = Fl & vbCrLf & " ABO.idconto = P.IdConto"
        Fl = Fl & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Fl = Fl & vbCrLf & " ))  "

        ' When Check3 is checked, a movement is kept only if its transaction, matched by number
        ' and sede in the NomeContabilità table, has a line on the opening account.
        If Check3.CheckState = CheckState.Checked Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Fl = Fl & vbCrLf & "  WHERE"
            Fl = Fl & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Fl = Fl & vbCrLf & " and B.idsede = P.idsede"
            Fl = Fl & vbCrLf & " and ("
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoApertura()
            Fl = Fl & vbCrLf & " )))  "

        Else
            ' When Check3 is unchecked, a movement is dropped if any line of the same transaction
            ' and sede is posted to either closing account. This keeps closing entries out of the
            ' sums.
            Fl = Fl & vbCrLf & " and (NOT EXISTS"
            Fl = Fl & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Fl = Fl & vbCrLf & "  WHERE"
            Fl = Fl & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Fl = Fl & vbCrLf & " and B.idsede = P.idsede"
            Fl = Fl & vbCrLf & " and ("
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Fl = Fl & vbCrLf & " or"
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Fl = Fl & vbCrLf & " )))  "
        End If

        ' A chosen project narrows this branch to that one id. A project at or below 10000001
        ' gives no rows here because of the earlier threshold.
        If Not IsNothing.IsNt(C_Progetto) Then
            Fl = Fl & vbCrLf & " and ("
            Fl = Fl & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Fl = Fl & vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            ' When Check7 is checked, the sede filter uses the administrative sede. Otherwise it
            ' uses the competence sede.
            If Check7.CheckState = CheckState.Checked Then
                Fl = Fl & vbCrLf & " and  ("
                Fl = Fl & vbCrLf & " P.idsedeamm= " & C_Sede
                Fl = Fl & vbCrLf & "   )"
            Else
                ' Both arms append the same competence-sede condition, so the SQL text does not
                ' depend on Escluso.
                If Escluso Then
                    Fl = Fl & vbCrLf & " and ("
                    Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    Fl = Fl & vbCrLf & "   )"
                Else
                    Fl = Fl & vbCrLf & " and ("
                    Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    Fl = Fl & vbCrLf & "   )"
                End If
            End If

        Else
            ' Without a sede, a C_Coord value matches the competence sede, the administrative sede
            ' or the main sede of the geographic area. AreeGeografiche must therefore be part of
            ' the FROM text from the helper.
            If Not IsNothing.IsNt(C_Coord) Then
                Fl = Fl & vbCrLf & " and ("
                Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Coord
                Fl = Fl & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                Fl = Fl & vbCrLf & "  Or "
                Fl = Fl & vbCrLf & " P.idsedeamm= " & C_Coord
                Fl = Fl & vbCrLf & "   )"
            End If
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            Fl = Fl & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Fl = Fl & vbCrLf & " where IdAreaBil =" & Id_Area
            Fl = Fl & vbCrLf & " and  "
            Fl = Fl & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Fl = Fl & vbCrLf & "  ) "
            ' Besides the EXISTS test, this branch also restricts the joined AreaBilProgetti rows
            ' to the chosen area, so only row pairs for that area are summed. The other two
            ' branches add only the EXISTS test.
            Fl = Fl & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If
        ' The state filter keeps a movement when either its competence sede or its administrative
        ' sede belongs to the given state in elencosedi.
        If Not IsNothing.IsNt(C_Stato) Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            Fl = Fl & vbCrLf & "    WHERE"
            Fl = Fl & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            Fl = Fl & vbCrLf & "          or es.idsede = P.idsedeamm)"
            Fl = Fl & vbCrLf & "       and ("
            Fl = Fl & vbCrLf & "        ES.idstato = " & C_Stato
            Fl = Fl & vbCrLf & "   )))  "
        End If
        ' The donor is matched with LIKE, so % and _ in C_Donor act as wildcards. For example,
        ' Fondo% matches any funder whose name starts with Fondo.
        If Not IsNothing.IsNt(C_Donor) Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Fl = Fl & vbCrLf & "    WHERE"
            Fl = Fl & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            Fl = Fl & vbCrLf & "       and ("
            Fl = Fl & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Fl = Fl & vbCrLf & "   )))  "
        End If

        ' GROUP BY lists every non-aggregated column except the constants, meaning the currency,
        ' the dates, the optional filter columns and a fixed area.
        Fl = Fl & vbCrLf & " GROUP BY "
        ' The empty arm is deliberate: a fixed Id_Area is already a constant in the select list
        ' and must not be grouped.
        If Not IsNothing.IsNt(Id_Area) Then
        Else
            Fl = Fl & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If
        Fl = Fl & vbCrLf & " OrdineBilancio.Ordine, "
        Fl = Fl & vbCrLf & " OrdineBilancio.IDMacro, "
        Fl = Fl & vbCrLf & " gruppicoge.IdGruppi, "
        Fl = Fl & vbCrLf & " OrdineBilancio.Natura, "
        Fl = Fl & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Fl = Fl & vbCrLf & " gruppicoge.Gruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.Sottogruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.BudgetItem, "
        Fl = Fl & vbCrLf & " gruppicoge.Dettagli, "
        Fl = Fl & vbCrLf & " P.idprogettorendiconto"
        ' The three SELECTs must list the same columns in the same order and with the same
        ' optional extras. Each optional column is therefore added under identical conditions in
        ' every branch. UNION ALL keeps rows that are equal in every column across branches.
        Fl = Fl & vbCrLf & " UNION ALL SELECT "
        ' The second branch repeats the same constant columns in the same order as the first.
        Fl = Fl & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Fl = Fl & vbCrLf & "'" & DataIni & "' as Inizio , "
        Fl = Fl & vbCrLf & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            Fl = Fl & Id_Area & " as IdAreaBil, "
        Else
            ' Here the area comes from AreaBilOng, the table that lists accounts by area, instead
            ' of from the project-to-area table.
            Fl = Fl & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Fl = Fl & vbCrLf & " OrdineBilancio.Ordine, "
        Fl = Fl & vbCrLf & " OrdineBilancio.IDMacro, "
        Fl = Fl & vbCrLf & " gruppicoge.IdGruppi, "
        Fl = Fl & vbCrLf & " OrdineBilancio.Natura, "
        Fl = Fl & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Fl = Fl & vbCrLf & " gruppicoge.Gruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.Sottogruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Fl = Fl & vbCrLf & " gruppicoge.Dettagli AS Dettagli, "
        Fl = Fl & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        Fl = Fl & vbCrLf & " P.idprogettorendiconto"

        If Not IsNothing.IsNt(C_Sede) Then
            Fl = Fl & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Fl = Fl & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            Fl = Fl & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Fl = Fl & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' As in the first branch, this helper's text must supply the FROM clause and the joins,
        ' here including AreaBilOng.
        Fl = Fl & vbCrLf & F_AreaBilONG()

        Fl = Fl & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Fl = Fl & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        Fl = Fl & vbCrLf & " WHERE "
        Fl = Fl & vbCrLf & " ( "
        ' The second branch takes two kinds of row: mastro 1 or 4 rows booked to project 10000001,
        ' and mastro 1 or 4 rows on accounts listed in AreaBilOng under areas 4 or 5. This OR pairs
        ' with the NOT EXISTS in the first branch, so an area 4/5 account with a higher project id
        ' is summed here and not there.
        Fl = Fl & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        Fl = Fl & vbCrLf & " (P.idprogettorendiconto = 10000001) ) "
        Fl = Fl & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        Fl = Fl & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        Fl = Fl & vbCrLf & "      WHERE"
        Fl = Fl & vbCrLf & "      ABO.idconto = P.IdConto"
        Fl = Fl & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        Fl = Fl & vbCrLf & "  ))  "
        Fl = Fl & vbCrLf & " ) and  "
        ' The date range is the same inclusive range as in the first branch.
        Fl = Fl & vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DataIni) & vbCrLf & " AND " & StringaData(DataFin)
        Fl = Fl & vbCrLf & " )"
        ' The opening and closing transaction rules are applied identically in every branch, so
        ' Check3 changes all three sums the same way.
        If Check3.CheckState = CheckState.Checked Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Fl = Fl & vbCrLf & "  WHERE"
            Fl = Fl & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Fl = Fl & vbCrLf & " and B.idsede = P.idsede"
            Fl = Fl & vbCrLf & " and ("
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoApertura()
            Fl = Fl & vbCrLf & " )))  "
        Else
            Fl = Fl & vbCrLf & " and (NOT EXISTS"
            Fl = Fl & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Fl = Fl & vbCrLf & "  WHERE"
            Fl = Fl & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Fl = Fl & vbCrLf & " and B.idsede = P.idsede"
            Fl = Fl & vbCrLf & " and ("
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Fl = Fl & vbCrLf & " or"
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Fl = Fl & vbCrLf & " )))  "

        End If
        ' Combined with the OR above, a chosen project above 10000001 keeps only its area 4/5
        ' account rows in this branch. Its other rows are summed in the first branch.
        If Not IsNothing.IsNt(C_Progetto) Then
            Fl = Fl & vbCrLf & " and ("
            Fl = Fl & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Fl = Fl & vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                Fl = Fl & vbCrLf & " and  ("
                Fl = Fl & vbCrLf & " P.idsedeamm= " & C_Sede
                Fl = Fl & vbCrLf & "   )"
            Else
                If Escluso Then
                    Fl = Fl & vbCrLf & " and ("
                    Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    Fl = Fl & vbCrLf & "   )"
                Else
                    Fl = Fl & vbCrLf & " and ("
                    Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    Fl = Fl & vbCrLf & "   )"
                End If
            End If

        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Fl = Fl & vbCrLf & " and ("
                Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Coord
                Fl = Fl & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                Fl = Fl & vbCrLf & "  Or "
                Fl = Fl & vbCrLf & " P.idsedeamm= " & C_Coord
                Fl = Fl & vbCrLf & "   )"
            End If
        End If
        ' Only the EXISTS test is added here, so the AreaBilOng area on each row is not forced to
        ' match Id_Area.
        If Not IsNothing.IsNt(Id_Area) Then
            Fl = Fl & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Fl = Fl & vbCrLf & " where IdAreaBil =" & Id_Area
            Fl = Fl & vbCrLf & " and  "
            Fl = Fl & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Fl = Fl & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            Fl = Fl & vbCrLf & "    WHERE"
            Fl = Fl & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            Fl = Fl & vbCrLf & "          or es.idsede = P.idsedeamm)"
            Fl = Fl & vbCrLf & "       and ("
            Fl = Fl & vbCrLf & "        ES.idstato = " & C_Stato
            Fl = Fl & vbCrLf & "   )))  "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Fl = Fl & vbCrLf & "    WHERE"
            Fl = Fl & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            Fl = Fl & vbCrLf & "       and ("
            Fl = Fl & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Fl = Fl & vbCrLf & "   )))  "
        End If

        Fl = Fl & vbCrLf & " GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then
        Else
            ' Without a fixed area, the grouping uses AreaBilOng's area, matching the column
            ' selected in this branch.
            Fl = Fl & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If
        Fl = Fl & vbCrLf & " OrdineBilancio.Ordine, "
        Fl = Fl & vbCrLf & " OrdineBilancio.IDMacro, "
        Fl = Fl & vbCrLf & " gruppicoge.IdGruppi, "
        Fl = Fl & vbCrLf & " OrdineBilancio.Natura, "
        Fl = Fl & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Fl = Fl & vbCrLf & " gruppicoge.Gruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.Sottogruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.BudgetItem, "
        Fl = Fl & vbCrLf & " gruppicoge.Dettagli, "
        Fl = Fl & vbCrLf & " P.idprogettorendiconto"

        Fl = Fl & vbCrLf & " UNION ALL SELECT "

        ' The third branch covers the remaining mastri for every project. It has no project-number
        ' threshold, and its FROM part is supplied by F_AreaBilPatr.
        Fl = Fl & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Fl = Fl & vbCrLf & "'" & DataIni & "' as Inizio , "
        Fl = Fl & vbCrLf & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            Fl = Fl & Id_Area & " as IdAreaBil, "
        Else
            ' Here the area column is taken from AreeBilanci, which this branch's FROM text must
            ' join.
            Fl = Fl & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Fl = Fl & vbCrLf & " OrdineBilancio.Ordine, "
        Fl = Fl & vbCrLf & " OrdineBilancio.IDMacro, "
        Fl = Fl & vbCrLf & " gruppicoge.IdGruppi, "
        Fl = Fl & vbCrLf & " OrdineBilancio.Natura, "
        Fl = Fl & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Fl = Fl & vbCrLf & " gruppicoge.Gruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.Sottogruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        Fl = Fl & vbCrLf & " gruppicoge.Dettagli AS Dettagli, "
        Fl = Fl & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        Fl = Fl & vbCrLf & " P.idprogettorendiconto"
        If Not IsNothing.IsNt(C_Sede) Then
            Fl = Fl & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Fl = Fl & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            Fl = Fl & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Fl = Fl & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        ' The FROM text is placed between the select list and the reclassification join, as in the
        ' other branches.
        Fl = Fl & vbCrLf & F_AreaBilPatr()

        Fl = Fl & vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        Fl = Fl & vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Fl = Fl & vbCrLf & " WHERE "
        ' This selects mastro 2, 3 and any mastro above 4, which is every mastro the first two
        ' branches leave out.
        Fl = Fl & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
        Fl = Fl & vbCrLf & " (P.DataTransazione BETWEEN "
        ' The start of the range depends only on years. If F_DataEsercizio falls in year Y and
        ' DataIni is in year Y or later, the range starts at F_DataEsercizio. If DataIni is in
        ' year Y-1 or earlier, the range keeps DataIni. The end is DataFin in both cases.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            Fl = Fl & StringaData(DataIni)
        Else
            Fl = Fl & StringaData(F_DataEsercizio())
        End If
        Fl = Fl & vbCrLf & " AND " & StringaData(DataFin)
        Fl = Fl & vbCrLf & " )"

        If Check3.CheckState = CheckState.Checked Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Fl = Fl & vbCrLf & "  WHERE"
            Fl = Fl & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Fl = Fl & vbCrLf & " and B.idsede = P.idsede"
            Fl = Fl & vbCrLf & " and ("
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoApertura()
            Fl = Fl & vbCrLf & " )))  "
        Else
            ' The extra parentheses around the transaction match leave the logic the same as in
            ' the other branches, because all the terms are joined by AND.
            Fl = Fl & vbCrLf & " and (NOT EXISTS"
            Fl = Fl & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Fl = Fl & vbCrLf & "  WHERE"
            Fl = Fl & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            Fl = Fl & vbCrLf & " and B.idsede = P.idsede"
            Fl = Fl & vbCrLf & " ) and ("
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Fl = Fl & vbCrLf & " or"
            Fl = Fl & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Fl = Fl & vbCrLf & " )))  "
        End If
        ' With no project threshold in this branch, any project id given in C_Progetto is applied
        ' as is.
        If Not IsNothing.IsNt(C_Progetto) Then
            Fl = Fl & vbCrLf & " and ("
            Fl = Fl & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Fl = Fl & vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then
                Fl = Fl & vbCrLf & " and  ("
                Fl = Fl & vbCrLf & " P.idsedeamm= " & C_Sede
                Fl = Fl & vbCrLf & "   )"
            Else
                If Escluso Then
                    Fl = Fl & vbCrLf & " and ("
                    Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    Fl = Fl & vbCrLf & "   )"
                Else
                    Fl = Fl & vbCrLf & " and ("
                    Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    Fl = Fl & vbCrLf & "   )"
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                Fl = Fl & vbCrLf & " and ("
                Fl = Fl & vbCrLf & " P.idsedecompetenza= " & C_Coord
                Fl = Fl & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                Fl = Fl & vbCrLf & "  Or "
                Fl = Fl & vbCrLf & " P.idsedeamm= " & C_Coord
                Fl = Fl & vbCrLf & "   )"
            End If
        End If
        If Not IsNothing.IsNt(Id_Area) Then
            Fl = Fl & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Fl = Fl & vbCrLf & " where IdAreaBil =" & Id_Area
            Fl = Fl & vbCrLf & " and  "
            Fl = Fl & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Fl = Fl & vbCrLf & "  ) "
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            Fl = Fl & vbCrLf & "    WHERE"
            Fl = Fl & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            Fl = Fl & vbCrLf & "          or es.idsede = P.idsedeamm)"
            Fl = Fl & vbCrLf & "       and ("
            Fl = Fl & vbCrLf & "        ES.idstato = " & C_Stato
            Fl = Fl & vbCrLf & "   )))  "
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            Fl = Fl & vbCrLf & " and ( EXISTS"
            Fl = Fl & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Fl = Fl & vbCrLf & "    WHERE"
            Fl = Fl & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            Fl = Fl & vbCrLf & "       and ("
            Fl = Fl & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Fl = Fl & vbCrLf & "   )))  "
        End If

        Fl = Fl & vbCrLf & " GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then
        Else
            ' Without a fixed area, the grouping uses AreeBilanci's area, matching this branch's
            ' select list.
            Fl = Fl & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If
        Fl = Fl & vbCrLf & " OrdineBilancio.Ordine, "
        Fl = Fl & vbCrLf & " OrdineBilancio.IDMacro, "
        Fl = Fl & vbCrLf & " gruppicoge.IdGruppi, "
        Fl = Fl & vbCrLf & " OrdineBilancio.Natura, "
        Fl = Fl & vbCrLf & " GruppiCogeRiclCee.Conto, "
        Fl = Fl & vbCrLf & " gruppicoge.Gruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.Sottogruppi, "
        Fl = Fl & vbCrLf & " gruppicoge.BudgetItem, "
        Fl = Fl & vbCrLf & " gruppicoge.Dettagli, "
        Fl = Fl & vbCrLf & " P.idprogettorendiconto"
        ' This closes the parenthesis opened after AS in the CREATE VIEW text.
        Fl = Fl & vbCrLf & " ) "

' Errors from the create command are not trapped here, so they reach the caller and
' RefreshLinks does not run when the create command fails.
On Error GoTo 0
             ' The finished statement is run on cn. The view then reflects the filters chosen for
             ' this call until the method runs again.
             cn.Execute (Fl)
             ' The links are refreshed only after the view exists, so readers of the linked table
             ' see the new definition.
             CollegaTabelleLinked.RefreshLinks()
             ' Exit Sub stops execution before it reaches the L0 label that follows.
             Exit Sub

L0:
Resume Next
End Sub
End Class
