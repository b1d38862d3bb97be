' Rebuilds the database view EstrazioneBilancioProgetto as a currency-aware project balance for a
' date range, by dropping it and creating it again from one long SQL string. The view is the UNION
' ALL of three grouped SELECTs over transactions aliased P. The first two take mastro 1 and 4
' accounts, split by project and by the AreaBilOng area 4 or 5 test. The third takes all other
' mastri over a range that may reach back to the start of the exercise. Filters come from the
' arguments and from form state (Id_Area, C_Coord, C_Donor, C_Stato, Escluso, Check3, Check7,
' NomeContabilità) read while the string is built, and the SQL runs on the shared connection cn.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Vero adds the foreign-currency total Valuta and the grouping column idValuta; Report makes
    ''' the linked tables refresh once the view exists. Zero or empty C_Progetto and C_Sede, as
    ''' judged by IsNothing.IsNt, mean "no filter" rather than "id zero".
    ''' </summary>
    Private Sub StampaBilancioBisValutaProgetto(DataIni As Date, DataFin As Date, C_Progetto As Double, C_Sede As Double, IsoValuta As String, Vero As Boolean, Report As Boolean)

        ' These guards come before the error handler is installed, so a missing date or currency
        ' code quietly skips the whole rebuild and leaves any earlier view untouched.
        If IsNothing.IsNt(DataIni) Then Exit Sub
        If IsNothing.IsNt(DataFin) Then Exit Sub
        If IsNothing.IsNt(IsoValuta) Then Exit Sub


        ' From here any failing statement shows its message and then resumes at the next line. A
        ' failed drop, for example when the view does not exist yet, therefore does not stop the
        ' create that follows.
        On Error GoTo CreateViewErr


        Dim StringaSql As String
        ' The view is dropped first because CREATE VIEW fails when a view with that name already
        ' exists.
        StringaSql = "drop view " & "EstrazioneBilancioProgetto "
        cn.Execute(StringaSql)

        ' This parenthesis wraps all three UNION parts and is closed only just before execution.
        StringaSql = "Create view " & "EstrazioneBilancioProgetto as ("

        StringaSql = StringaSql & vbCrLf & " " & "SELECT "

        ' Single quotes are doubled so the currency code sits inside a SQL string literal. Every
        ' row of the view carries the same IsoValuta value.
        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        ' Inizio and Fine are written using the Date type's default text conversion and become
        ' constant text columns. The WHERE clauses use StringaData for the same dates instead.
        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & DataFin & "' as Fine , "

        ' With an area chosen, IdAreaBil becomes a literal, so the matching GROUP BY entry is left
        ' out below. Without one, the area comes from AreaBilProgetti and is grouped, giving one
        ' row per area.
        If Not IsNothing.IsNt(Id_Area) Then
            StringaSql = StringaSql & vbCrLf & "" & Id_Area & " as IdAreaBil, "

        Else
            StringaSql = StringaSql & vbCrLf & " " & "AreaBilProgetti.IdAreaBil, "
        End If
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.category,  "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Number, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.BudgetItem as ContoReport, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.Dettagli AS Dettagli, "
        ' Valuta is emitted only when Vero is set. The other two SELECTs check Vero at the same
        ' position so that the UNION column counts match.
        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & " " & "cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If
        ' Saldo nets euro deposits against euro withdrawals and is cast to two decimals. For
        ' example, deposits of 150 and 40 with a withdrawal of 60 in one group give Saldo 130.
        StringaSql = StringaSql & vbCrLf & " " & "cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        StringaSql = StringaSql & vbCrLf & "" & ", GruppiCogeRiclCee.conto"

        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & "" & ", P.idValuta "
        End If
        ' The project column is selected only when a project is given, and it is also added to
        ' GROUP BY so that each project keeps its own totals.
        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & "" & ", P.Idprogettorendiconto"
        End If
        ' The office, donor and country columns are literals built from the filters. Because they
        ' are constants they need no GROUP BY entry, and they only label the rows with the filter
        ' that produced them.
        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql = StringaSql & vbCrLf & "" & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & "" & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        ' Quotes inside the donor name are doubled before it is embedded as a literal column.
        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & "" & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & "" & ", " & C_Stato & " as IdStato"
        End If

        ' The FROM and JOIN text for this part comes from F_AreaBilProg. The conditions below name
        ' conti, P, AreaBilProgetti and AreeGeografiche, so that text must supply those tables
        ' under those names.
        StringaSql = StringaSql & vbCrLf & "" & F_AreaBilProg()
        StringaSql = StringaSql & vbCrLf & "" & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "" & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & " " & "WHERE "
        ' This part only sums accounts whose mastro is 1 or 4.
        StringaSql = StringaSql & vbCrLf & " " & "(conti.idmastro = 1 or conti.idmastro = 4) and  "

        ' The project must be numerically above 10000001 here. The second SELECT takes exactly
        ' 10000001, so the two parts never share a project id.
        StringaSql = StringaSql & vbCrLf & "" & "(P.idprogettorendiconto > 10000001) and "
        StringaSql = StringaSql & vbCrLf & " " & "P.DataTransazione Between " & StringaData(DataIni)
        StringaSql = StringaSql & vbCrLf & "" & "And " & StringaData(DataFin)

        ' In PROGRAMMAZIONE
        StringaSql = StringaSql & vbCrLf & "" & " and not ( EXISTS"
        ' Accounts listed under area 4 or 5 in AreaBilOng are excluded from this part. The second
        ' part picks up those same accounts instead, so no transaction line is counted twice.
        StringaSql = StringaSql & vbCrLf & "" & " (SELECT  idconto FROM  AreaBilOng ABO "
        StringaSql = StringaSql & vbCrLf & "" & "  WHERE"
        StringaSql = StringaSql & vbCrLf & "" & " ABO.idconto = P.IdConto"
        StringaSql = StringaSql & vbCrLf & "" & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        StringaSql = StringaSql & vbCrLf & "" & " ))  "

        On Error GoTo CreateViewErr

        ' When checked, only transactions that include a line on the opening account are kept.
        ' Matching is by NumeroTransazione and idsede in the ledger table named by
        ' NomeContabilità.
        If Check3.CheckState = CheckState.Checked Then ' Nuovo modo di analizzare le transazioni 


            StringaSql = StringaSql & vbCrLf & "" & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "" & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "" & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " " & "and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " " & ")))  "

        Else
            ' When unchecked, any transaction that includes a line on either closing account is
            ' dropped whole. Closing entries therefore do not distort the period totals.
            StringaSql = StringaSql & vbCrLf & "" & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & "" & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "" & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " " & "and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " " & "or"
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " " & ")))  "

        End If

        ' C_Progetto is a Double concatenated into the SQL, so it relies on its default text form
        ' being a valid numeric literal.
        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "" & "   )"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            ' Check7 switches the office match from the competence office to the administrative
            ' office of the transaction.
            If Check7.CheckState = CheckState.Checked Then ' Sede Amministrativa 
                StringaSql = StringaSql & vbCrLf & " " & "and  ("
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedeamm= " & C_Sede
                StringaSql = StringaSql & vbCrLf & "" & "   )"
            Else
                If Escluso = True Then ' Cerchiamo la sede competente  ma anche Altrisedi 
                    StringaSql = StringaSql & vbCrLf & " " & "and ("
                    StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "" & "   )"
                Else ' Cerchiamo tutto
                    StringaSql = StringaSql & vbCrLf & " " & "and ("
                    StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "" & "   )"
                End If
            End If
        Else
            ' With no single office but a coordination id, a row matches if that id is its
            ' competence office, its administrative office, or the IdSedePrincipale of its
            ' AreeGeografiche row.
            If Not IsNothing.IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & " " & "and ("
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "" & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                StringaSql = StringaSql & vbCrLf & " " & " Or "
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedeamm= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "" & "   )"
            End If
        End If

        ' INTESTAZIONE 
        If Not IsNothing.IsNt(Id_Area) Then  ' Allora estraggo solo l'intestazione richiesta 
            ' The EXISTS keeps only projects assigned to the chosen area. The extra condition
            ' below also limits the joined AreaBilProgetti rows to that area, so a project listed
            ' under several areas is summed once.
            StringaSql = StringaSql & vbCrLf & " " & "and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " " & "where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " " & "and  "
            StringaSql = StringaSql & vbCrLf & " " & "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & " " & " ) "
            StringaSql = StringaSql & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If

        ' A row passes the country filter when either its competence office or its administrative
        ' office belongs to C_Stato in elencosedi.
        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " " & "  (SELECT  idstato FROM  elencosedi ES  "


            StringaSql = StringaSql & vbCrLf & " " & "   WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "      (Es.idsede = P.idsedecompetenza"
            StringaSql = StringaSql & vbCrLf & " " & "         or es.idsede = P.idsedeamm)"

            StringaSql = StringaSql & vbCrLf & " " & "      and ("
            StringaSql = StringaSql & vbCrLf & " " & "       ES.idstato = " & C_Stato
            StringaSql = StringaSql & vbCrLf & " " & "  )))  "

        End If

        ' The donor filter walks from the project to its funder by id and compares the funder
        ' name.
        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " " & "  (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "


            StringaSql = StringaSql & vbCrLf & " " & "   WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "      (PR.id= P.idprogettorendiconto)"

            StringaSql = StringaSql & vbCrLf & " " & "      and ("
            ' LIKE is used with only quotes doubled, so any % or _ in C_Donor acts as a wildcard.
            ' A name with no wildcards needs an exact match, subject to the database collation.
            StringaSql = StringaSql & vbCrLf & " " & "       FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & " " & "  )))  "

        End If


        ' The grouped columns mirror the non-aggregate SELECT columns of this part, apart from the
        ' literal ones. Adding a selected column here or removing one makes the CREATE VIEW fail.
        StringaSql = StringaSql & vbCrLf & " " & "GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then

        Else
            StringaSql = StringaSql & vbCrLf & " " & "AreaBilProgetti.IdAreaBil, "
        End If
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.category,  "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Number, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.Dettagli "

        StringaSql = StringaSql & vbCrLf & "" & ", GruppiCogeRiclCee.conto"
        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & "" & ",P.idValuta "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & "" & ", P.Idprogettorendiconto"
        End If

        ' The three SELECTs joined by UNION must keep the same columns in the same order,
        ' including the optional Valuta, idValuta, project, office, donor and country columns. A
        ' column added to one part must be added to the other two at the same position. UNION ALL
        ' keeps rows that are identical in every column.
        StringaSql = StringaSql & vbCrLf & " " & "UNION ALL " & " SELECT "
        ' Column names in the view come from the first SELECT only. Here the same values must line
        ' up by position.
        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            ' The literal is appended straight after the Fine line, without a line break. The SQL
            ' is still valid because that line ends in a comma and a space.
            StringaSql = StringaSql & Id_Area & " as IdAreaBil, "

        Else
            StringaSql = StringaSql & vbCrLf & " " & "AreaBilOng.IdAreaBil, "
        End If

        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.category,  "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Number, "
        StringaSql = StringaSql & vbCrLf & " " & "  gruppicoge.BudgetItem as ContoReport, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.Dettagli AS Dettagli, "
        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & "" & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If

        StringaSql = StringaSql & vbCrLf & " " & "cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        StringaSql = StringaSql & vbCrLf & "" & ", GruppiCogeRiclCee.conto"
        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & "" & ",P.idValuta "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & "" & ", P.Idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql = StringaSql & vbCrLf & "" & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & "" & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & "" & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & "" & ", " & C_Stato & " as IdStato"
        End If

        On Error GoTo CreateViewErr
        ' F_AreaBilONG supplies the FROM text for this part. The area column here is
        ' AreaBilOng.IdAreaBil rather than the project-based area of the first part.
        StringaSql = StringaSql & vbCrLf & "" & F_AreaBilONG()
        StringaSql = StringaSql & vbCrLf & "" & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "" & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        StringaSql = StringaSql & vbCrLf & " " & "WHERE "
        StringaSql = StringaSql & vbCrLf & " " & "( "
        ' The outer parenthesis groups the two ways a row can qualify. The date range and every
        ' later filter then apply to both of them.
        StringaSql = StringaSql & vbCrLf & " " & "((conti.idmastro = 1 or conti.idmastro = 4) and  "

        ' This second part takes mastro 1 and 4 rows of project 10000001. It also takes mastro 1
        ' and 4 rows on an account listed under area 4 or 5 in AreaBilOng, whatever their project.
        StringaSql = StringaSql & vbCrLf & " " & "(P.idprogettorendiconto = 10000001) ) "

        ' In PROGRAMMAZIONE1
        StringaSql = StringaSql & vbCrLf & " " & "Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        StringaSql = StringaSql & vbCrLf & " " & "(    SELECT  idconto FROM  AreaBilOng ABO "
        StringaSql = StringaSql & vbCrLf & "" & "      WHERE"
        StringaSql = StringaSql & vbCrLf & "" & "      ABO.idconto = P.IdConto"
        StringaSql = StringaSql & vbCrLf & "" & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        StringaSql = StringaSql & vbCrLf & "" & "  ))  "


        StringaSql = StringaSql & vbCrLf & " " & ") and  "
        ' The plain transaction date range applies to both project-flow parts. Only the third part
        ' can begin earlier.
        StringaSql = StringaSql & vbCrLf & " " & "P.DataTransazione Between " & StringaData(DataIni)
        StringaSql = StringaSql & vbCrLf & "" & "And " & StringaData(DataFin)
        On Error GoTo CreateViewErr

        ' The same opening and closing account rule as in the first part is repeated, so all three
        ' parts treat opening and closing transactions alike.
        If Check3.CheckState = CheckState.Checked Then
            ' Nuovo modo analisi delle transazioni 
            StringaSql = StringaSql & vbCrLf & "" & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "" & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "" & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " " & "and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " " & ")))  "

        Else
            StringaSql = StringaSql & vbCrLf & "" & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & "" & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "" & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " " & "and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " " & "or"
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " " & ")))  "

        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "" & "   )"
        End If

        ' The office and coordination filters repeat those of the first part exactly, so every
        ' UNION part covers the same offices.
        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then ' Sede Amministrativa 
                StringaSql = StringaSql & vbCrLf & " " & "and  ("
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedeamm= " & C_Sede
                StringaSql = StringaSql & vbCrLf & "" & "   )"
            Else
                If Escluso = True Then ' Cerchiamo la sede competente  ma anche Altrisedi 
                    StringaSql = StringaSql & vbCrLf & " " & "and ("
                    StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "" & "   )"
                Else ' Cerchiamo tutto
                    StringaSql = StringaSql & vbCrLf & " " & "and ("
                    StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "" & "   )"
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & " " & "and ("
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "" & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                StringaSql = StringaSql & vbCrLf & " " & " Or "
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedeamm= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "" & "   )"
            End If
        End If

        ' INTESTAZIONE 
        If Not IsNothing.IsNt(Id_Area) Then  ' Allora estraggo solo l'intestazione richiesta 
            ' Unlike the first part, only the EXISTS test is applied here, since this part joins
            ' its areas through AreaBilOng and not AreaBilProgetti.
            StringaSql = StringaSql & vbCrLf & " " & "and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " " & "where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " " & "and  "
            StringaSql = StringaSql & vbCrLf & " " & "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & " " & " ) "
        End If


        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " " & "  (SELECT  idstato FROM  elencosedi ES  "


            StringaSql = StringaSql & vbCrLf & " " & "   WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "      (Es.idsede = P.idsedecompetenza"
            StringaSql = StringaSql & vbCrLf & " " & "         or es.idsede = P.idsedeamm)"

            StringaSql = StringaSql & vbCrLf & " " & "      and ("
            StringaSql = StringaSql & vbCrLf & " " & "       ES.idstato = " & C_Stato
            StringaSql = StringaSql & vbCrLf & " " & "  )))  "

        End If

        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " " & "  (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "


            StringaSql = StringaSql & vbCrLf & " " & "   WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "      (PR.id= P.idprogettorendiconto)"

            StringaSql = StringaSql & vbCrLf & " " & "      and ("
            StringaSql = StringaSql & vbCrLf & " " & "       FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & " " & "  )))  "

        End If

        On Error GoTo CreateViewErr

        StringaSql = StringaSql & vbCrLf & " " & "GROUP BY "
        If Not IsNothing.IsNt(Id_Area) Then

        Else
            ' Without a chosen area, rows are grouped by the AreaBilOng area, matching the column
            ' selected for this part.
            StringaSql = StringaSql & vbCrLf & " " & "AreaBilOng.IdAreaBil, "
        End If

        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.category,  "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Number, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.Dettagli"
        StringaSql = StringaSql & vbCrLf & "" & ", GruppiCogeRiclCee.conto"
        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & "" & ",P.idValuta "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & "" & ", P.Idprogettorendiconto"
        End If
        On Error GoTo CreateViewErr

        ' The third part sums every other mastro, read from the AreeBilanci area tables supplied
        ' by F_AreaBilPatr.
        StringaSql = StringaSql & vbCrLf & " " & "UNION ALL " & " SELECT "
        StringaSql = StringaSql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        StringaSql = StringaSql & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSql = StringaSql & vbCrLf & "'" & DataFin & "' as Fine , "
        If Not IsNothing.IsNt(Id_Area) Then
            StringaSql = StringaSql & Id_Area & " as IdAreaBil, "

        Else
            ' The area comes from AreeBilanci here, matching the table that F_AreaBilPatr is
            ' expected to expose.
            StringaSql = StringaSql & vbCrLf & " " & "AreeBilanci.IdAreaBil, "
        End If

        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.IdGruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.category,  "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Number, "
        StringaSql = StringaSql & vbCrLf & " " & "  gruppicoge.BudgetItem as ContoReport, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.Dettagli AS Dettagli, "
        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & " " & "cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If
        StringaSql = StringaSql & vbCrLf & " " & "cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo"
        StringaSql = StringaSql & vbCrLf & "" & ", GruppiCogeRiclCee.conto"

        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & "" & ",P.idValuta "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & "" & ", P.Idprogettorendiconto"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            StringaSql = StringaSql & vbCrLf & "" & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & "" & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & "" & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & "" & ", " & C_Stato & " as IdStato"
        End If
        ' The GruppiCogeRiclCee left join is repeated in every part so that the conto column is
        ' present even for groups with no reclassification row, where it is NULL.
        StringaSql = StringaSql & vbCrLf & "" & F_AreaBilPatr()
        StringaSql = StringaSql & vbCrLf & "" & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSql = StringaSql & vbCrLf & "" & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        StringaSql = StringaSql & vbCrLf & " " & "WHERE "
        ' This is the complement of the first two parts: mastro 2, 3 or anything above 4. Together
        ' with their mastro 1 and 4 conditions, every mastro value falls into exactly one side of
        ' this split.
        StringaSql = StringaSql & vbCrLf & " " & "(conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "

        StringaSql = StringaSql & vbCrLf & " " & "(P.DataTransazione BETWEEN "

        ' These accounts accumulate from the exercise start. If DataIni is in a year before the
        ' year of F_DataEsercizio, DataIni is the lower bound. Otherwise F_DataEsercizio is, even
        ' when DataIni is later in that same year, so the totals include everything from the
        ' exercise start up to DataFin.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            StringaSql = StringaSql & StringaData(DataIni)
        Else
            StringaSql = StringaSql & StringaData(F_DataEsercizio)
        End If

        ' The upper bound is always DataFin, so all three parts end on the same day.
        StringaSql = StringaSql & vbCrLf & "" & " AND " & StringaData(DataFin)

        StringaSql = StringaSql & vbCrLf & "" & " )"


        ' The opening and closing account rule is applied to this part as well, inside the wider
        ' date range.
        If Check3.CheckState = CheckState.Checked Then
            ' Nuovo modo analisi delle transazioni 
            StringaSql = StringaSql & vbCrLf & "" & " and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & "" & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "" & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " " & "and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoApertura()
            StringaSql = StringaSql & vbCrLf & " " & ")))  "

        Else

            StringaSql = StringaSql & vbCrLf & "" & " and (NOT EXISTS"
            StringaSql = StringaSql & vbCrLf & "" & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSql = StringaSql & vbCrLf & "" & "  WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "B.NumeroTransazione = P.NumeroTransazione"
            StringaSql = StringaSql & vbCrLf & " " & "and B.idsede = P.idsede"
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraP()
            StringaSql = StringaSql & vbCrLf & " " & "or"
            StringaSql = StringaSql & vbCrLf & " " & "b.idconto = " & Id_contoChiusuraE()
            StringaSql = StringaSql & vbCrLf & " " & ")))  "

        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ("
            StringaSql = StringaSql & vbCrLf & " " & "P.idprogettorendiconto= " & C_Progetto
            StringaSql = StringaSql & vbCrLf & "" & "   )"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            If Check7.CheckState = CheckState.Checked Then ' Sede Amministrativa 
                StringaSql = StringaSql & vbCrLf & " " & "and  ("
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedeamm= " & C_Sede
                StringaSql = StringaSql & vbCrLf & "" & "   )"
            Else
                If Escluso = True Then ' Cerchiamo la sede competente  ma anche Altrisedi 
                    StringaSql = StringaSql & vbCrLf & " " & "and ("
                    StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "" & "   )"
                Else ' Cerchiamo tutto
                    StringaSql = StringaSql & vbCrLf & " " & "and ("
                    StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Sede
                    StringaSql = StringaSql & vbCrLf & "" & "   )"
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Coord) Then
                StringaSql = StringaSql & vbCrLf & " " & "and ("
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedecompetenza= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "" & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                StringaSql = StringaSql & vbCrLf & " " & " Or "
                StringaSql = StringaSql & vbCrLf & " " & "P.idsedeamm= " & C_Coord
                StringaSql = StringaSql & vbCrLf & "" & "   )"
            End If
        End If

        ' INTESTAZIONE 
        If Not IsNothing.IsNt(Id_Area) Then  ' Allora estraggo solo l'intestazione richiesta 
            StringaSql = StringaSql & vbCrLf & " " & "and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " " & "where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " " & "and  "
            StringaSql = StringaSql & vbCrLf & " " & "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & " " & " ) "
        End If

        If Not IsNothing.IsNt(C_Stato) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " " & "  (SELECT  idstato FROM  elencosedi ES  "


            StringaSql = StringaSql & vbCrLf & " " & "   WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "      (Es.idsede = P.idsedecompetenza"
            StringaSql = StringaSql & vbCrLf & " " & "         or es.idsede = P.idsedeamm)"

            StringaSql = StringaSql & vbCrLf & " " & "      and ("
            StringaSql = StringaSql & vbCrLf & " " & "       ES.idstato = " & C_Stato
            StringaSql = StringaSql & vbCrLf & " " & "  )))  "

        End If

        If Not IsNothing.IsNt(C_Donor) Then
            StringaSql = StringaSql & vbCrLf & " " & "and ( EXISTS"
            StringaSql = StringaSql & vbCrLf & " " & "  (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "


            StringaSql = StringaSql & vbCrLf & " " & "   WHERE"
            StringaSql = StringaSql & vbCrLf & " " & "      (PR.id= P.idprogettorendiconto)"

            StringaSql = StringaSql & vbCrLf & " " & "      and ("
            StringaSql = StringaSql & vbCrLf & " " & "       FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSql = StringaSql & vbCrLf & " " & "  )))  "

        End If

        ' This area test repeats the one added just above with the same Id_Area. Both append the
        ' same condition.
        If Not IsNothing.IsNt(Id_Area) Then  ' Allora estraggo solo l'intestazione richiesta 
            StringaSql = StringaSql & vbCrLf & " " & "and exists ( Select idprogetto from AreaBilProgetti "
            StringaSql = StringaSql & vbCrLf & " " & "where IdAreaBil =" & Id_Area
            StringaSql = StringaSql & vbCrLf & " " & "and  "
            StringaSql = StringaSql & vbCrLf & " " & "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSql = StringaSql & vbCrLf & " " & " ) "
        End If

        ' Here the area column appears after IdGruppi, unlike the SELECT. The order of GROUP BY
        ' entries does not change the result, only which columns are listed.
        StringaSql = StringaSql & vbCrLf & " " & "GROUP BY "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Ordine, "
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.IDMacro, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.IdGruppi, "
        ' When an area is chosen, the literal IdAreaBil column needs no grouping, so nothing is
        ' added.
        If Not IsNothing.IsNt(Id_Area) Then

        Else
            StringaSql = StringaSql & vbCrLf & " " & "AreeBilanci.IdAreaBil, "
        End If
        StringaSql = StringaSql & vbCrLf & " " & "OrdineBilancio.Natura, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Gruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Sottogruppi, "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.category,  "
        StringaSql = StringaSql & vbCrLf & " " & "gruppicoge.Number, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.BudgetItem, "
        StringaSql = StringaSql & vbCrLf & " " & " gruppicoge.Dettagli"
        StringaSql = StringaSql & vbCrLf & "" & ", GruppiCogeRiclCee.conto"

        If Vero = True Then
            StringaSql = StringaSql & vbCrLf & "" & ",P.idValuta "
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            StringaSql = StringaSql & vbCrLf & "" & ", P.Idprogettorendiconto"
        End If

        ' This closes the parenthesis opened after "as" in the CREATE VIEW text.
        StringaSql = StringaSql & vbCrLf & " " & ") "
        On Error GoTo CreateViewErr
        ' The whole view is created in one statement. If it fails, the handler shows the database
        ' message and execution continues with the refresh below.
        cn.Execute(StringaSql)

        ' The linked tables are refreshed only after the create has run, so a report that reads
        ' through them sees the new view definition.
        If Report = True Then CollegaTabelleLinked.RefreshLinks()

        Exit Sub
' Every failure after the handler was set up lands here, whether from the drop, the string
' building or the create.
CreateViewErr:

        MsgBox(Err.Description)
        ' Resume Next returns to the statement after the one that failed. A failed drop continues
        ' into building the view, and a failed create continues into the optional refresh and the
        ' exit.
        Resume Next

    End Sub


End Class
