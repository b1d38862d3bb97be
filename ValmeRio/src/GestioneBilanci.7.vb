' Builds the SQL views that feed a balance-sheet style print of ledger movements, joining the
' accounts, group and ordering tables to the ledger table named by NomeContabilità.
' PreparaStampaMSCVal creates an inner view, EstrazioneStampaMsc1, as a UNION of two currency
' branches. It then creates EstrazioneStampaMsc over that view with a fixed sort order.
' PreparaStampaMSCEasy creates EstrazioneStampaMsc directly from the ledger. Both routines drop
' their views and rebuild them, so each call replaces what the previous call left. Optional
' filters and columns depend on the arguments and on the module-level Escluso and Id_Area.
Imports System.Data.OleDb

Partial Module GestioneBilanci

    ''' <summary>
    ''' Recreates both views for the period DataIni to DataFin. Rows with idValuta equal to 1001
    ''' keep their stored EuroDepositi and EuroPrelievi. Rows with idValuta above 1001 take
    ''' ImportoDepositi and ImportoPrelievi under those same column names. The outer view then
    ''' renames idsedeamm and sorts the result.
    ''' </summary>
    Public Sub PreparaStampaMSCVal(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' Without both dates and a currency code the routine leaves before dropping anything, so
        ' existing views stay as they were.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' From here on, a runtime error jumps to the handler at the end. The handler resumes at
        ' the next statement, so later steps still run after a failing one.
        On Error GoTo ErroreStampaMSCVal


        ' Both views are dropped so the CREATE statements below do not meet existing objects. The
        ' outer view is built on top of EstrazioneStampaMsc1.
        EseguiSqlComm("DROP view EstrazioneStampaMsc1  ")
        EseguiSqlComm("DROP view EstrazioneStampaMsc  ")

        Dim Filtro As String


        ' Everything appended from here up to the final closing parenthesis forms the body of the
        ' inner view, including the second UNION branch.
        Filtro = "Create view EstrazioneStampaMsc1 as ("

        Filtro = Filtro & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Constant columns copy the report parameters into every row. Doubling single quotes stops
        ' a value containing ' from ending the literal early.
        Filtro = Filtro & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        ' The dates are turned to text by the default Date-to-String conversion, so this text
        ' follows the current culture. The WHERE clause formats the same dates with StringaData
        ' instead.
        Filtro = Filtro & vbCrLf & "'" & DataIni & "' as Inizio , "
        Filtro = Filtro & vbCrLf & "'" & DataFin & "' as Fine , "


        Filtro = Filtro & vbCrLf & " OrdineBilancio.Ordine, "
        Filtro = Filtro & vbCrLf & " OrdineBilancio.IDMacro, "
        Filtro = Filtro & vbCrLf & " gruppicoge.IdGruppi, "
        Filtro = Filtro & vbCrLf & " OrdineBilancio.Natura, "
        Filtro = Filtro & vbCrLf & "  GruppiCogeRiclCee.Conto, "

        Filtro = Filtro & vbCrLf & " gruppicoge.Gruppi, "
        Filtro = Filtro & vbCrLf & " gruppicoge.Sottogruppi, "
        Filtro = Filtro & vbCrLf & " gruppicoge.BudgetItem , "
        Filtro = Filtro & vbCrLf & " Conti.Contoreport , "
        Filtro = Filtro & vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        Filtro = Filtro & vbCrLf & " P.idprogettorendiconto,"
        Filtro = Filtro & vbCrLf & " P.dataTransazione, "
        Filtro = Filtro & vbCrLf & " P.Description, "
        Filtro = Filtro & vbCrLf & " P.Ref_Nr, "

        ' In this branch the amounts are taken as stored, from EuroDepositi and EuroPrelievi.
        Filtro = Filtro & vbCrLf & " P.idValuta,"
        Filtro = Filtro & vbCrLf & " P.EuroDepositi, "
        Filtro = Filtro & vbCrLf & " P.EuroPrelievi, "

        Filtro = Filtro & vbCrLf & " P.NumeroTransazione, "
        Filtro = Filtro & vbCrLf & " P.IDSede, "
        Filtro = Filtro & vbCrLf & " P.IDConto, "
        Filtro = Filtro & vbCrLf & " P.IDContatto, "

        Filtro = Filtro & vbCrLf & " P.DareBLoco, "
        Filtro = Filtro & vbCrLf & " P.AvereBLoco, "

        Filtro = Filtro & vbCrLf & " P.NumeroFattura, "
        Filtro = Filtro & vbCrLf & " P.DataFattura, "

        Filtro = Filtro & vbCrLf & " P.idsedeamm"


        ' Each optional constant column is added only when its argument is set. The second branch
        ' and the outer view test the same conditions in the same order, because UNION needs equal
        ' column counts and the outer SELECT names these columns.
        If IsNt(C_Sede) = False Then

            Filtro = Filtro & vbCrLf & ", " & C_Sede & " as Id_Sede"

        End If

        If IsNt(C_Donor) = False Then

            Filtro = Filtro & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If IsNt(C_Stato) = False Then

            Filtro = Filtro & vbCrLf & ", " & C_Stato & " as IdStato"
        End If


        ' Id_Area is not a parameter. Its value in module state at call time decides whether the
        ' area column and the area filter appear.
        If IsNt(Id_Area) = False Then

            Filtro = Filtro & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If


        ' conti joins gruppicoge on the group id, gruppicoge joins OrdineBilancio on the macro id,
        ' and the ledger alias P joins conti by account. The LEFT JOIN keeps rows that have no
        ' GruppiCogeRiclCee match, and those rows carry a null Conto.
        Filtro = Filtro & vbCrLf & " FROM "
        Filtro = Filtro & vbCrLf & "        conti INNER JOIN"
        Filtro = Filtro & vbCrLf & "        OrdineBilancio INNER JOIN"
        Filtro = Filtro & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "

        Filtro = Filtro & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The ledger table name comes from NomeContabilità and is inserted as plain text.
        Filtro = Filtro & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Filtro = Filtro & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice and "
        Filtro = Filtro & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Filtro = Filtro & vbCrLf & " WHERE "

        ' This branch takes only rows whose idValuta is exactly 1001, while the second branch
        ' takes rows above 1001. Rows with a lower idValuta appear in neither branch.
        Filtro = Filtro & vbCrLf & " ( P.idValuta= 1001) AND "

        ' variazione rendiconti progetto
        ' secondo i seguenti criteri:
        '-inserire ai flussi del rendiconto progetto, per ogni conto, anche i movimenti realizzati nella
        'valuta locale (perché non si usa il programma dei fornitori)

        Filtro = Filtro & vbCrLf & " P.DataTransazione Between "
        ' StringaData formats both bounds. BETWEEN includes both the first and the last day.
        Filtro = Filtro & StringaData(DataIni)
        Filtro = Filtro & vbCrLf & " And "
        Filtro = Filtro & StringaData(DataFin)

        ' A state, when set, replaces the single-site filter. With Check7 = 0 and Escluso False
        ' the condition on alias P comes from SediBilAmm; in every other case it comes from
        ' SediBilSoloAmm.
        If IsNt(C_Stato) = False Then

            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    Dim Pns As String = "P"
                    ' StringaUtile is shared module state, and this overwrites its previous
                    ' content.
                    StringaUtile = SediBilAmm(Pns, C_Stato)
                    Filtro = Filtro & vbCrLf & " and "
                    Filtro = Filtro & vbCrLf & StringaUtile
                End If

            Else
                If IsNt(C_Stato) = False Then
                    Dim Pns As String = "P"
                    StringaUtile = SediBilSoloAmm(Pns, C_Stato)
                    Filtro = Filtro & vbCrLf & " and "
                    Filtro = Filtro & vbCrLf & StringaUtile

                End If

            End If

        Else

            ' With a site but no state, Escluso or Check7 = 1 requires only idsedeamm to match.
            ' Otherwise idsedecompetenza must match, or idsedeamm as well unless Check2 = 1.
            ' Example: C_Sede = 5 with Check2 = 0 adds and ( P.idsedecompetenza= 5 Or P.idsedeamm=
            ' 5 ).
            If IsNt(C_Sede) = False Then
                If (Escluso = True Or Check7 = 1) Then

                    Filtro = Filtro & vbCrLf & " and ("
                    Filtro = Filtro & vbCrLf & " P.idsedeamm= " & C_Sede
                    Filtro = Filtro & vbCrLf & "   )"

                Else


                    Filtro = Filtro & vbCrLf & " and ("
                    Filtro = Filtro & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then

                        Filtro = Filtro & vbCrLf & "  Or "
                        Filtro = Filtro & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Filtro = Filtro & vbCrLf & "   )"

                End If
            End If
        End If

        ' The text from ESoloLocoRifatta is appended as is, without a newline or an and, so any
        ' connector has to be part of that returned text.
        If Escluso = True Then
            Filtro = Filtro & ESoloLocoRifatta(C_Sede)  '06/02/2020
        End If

        '_______________________________comprendi chiusure_______________________________________________

        If Check3 = 1 Then
            ' With Check3 = 1, a row is kept only if its transaction also has a line on the
            ' Id_contoApertura account. The match needs the same NumeroTransazione and the same
            ' idsede.
            Filtro = Filtro & vbCrLf & " and ( EXISTS"
            Filtro = Filtro & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Filtro = Filtro & vbCrLf & "  WHERE"
            Filtro = Filtro & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Filtro = Filtro & vbCrLf & " and B.idsede =  P.idsede"
            Filtro = Filtro & vbCrLf & " and ("
            Filtro = Filtro & vbCrLf & " b.idconto = " & Id_contoApertura()

            Filtro = Filtro & vbCrLf & " )))  "
        Else

            ' Otherwise, any transaction with a line on either closing account, Id_contoChiusuraP
            ' or Id_contoChiusuraE, is excluded. The match uses the same number-and-site pairing.
            Filtro = Filtro & vbCrLf & " and (NOT EXISTS"
            Filtro = Filtro & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Filtro = Filtro & vbCrLf & "  WHERE"
            Filtro = Filtro & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Filtro = Filtro & vbCrLf & " and B.idsede =  P.idsede"
            Filtro = Filtro & vbCrLf & " and ("
            Filtro = Filtro & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Filtro = Filtro & vbCrLf & " or"
            Filtro = Filtro & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Filtro = Filtro & vbCrLf & " )))  "
        End If


        ' Restricts the rows to the single project id given in C_Progetto.
        If IsNt(C_Progetto) = False Then
            Filtro = Filtro & vbCrLf & " and ("
            Filtro = Filtro & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Filtro = Filtro & vbCrLf & "   )"
        End If


        If IsNt(Id_Area) = False Then

            ' Keeps a row only when its project is listed in AreaBilProgetti under the current
            ' area.
            Filtro = Filtro & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Filtro = Filtro & vbCrLf & " where IdAreaBil =" & Id_Area
            Filtro = Filtro & vbCrLf & " and  "
            Filtro = Filtro & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Filtro = Filtro & vbCrLf & "  ) "

        End If

        If IsNt(C_Donor) = False Then
            ' The donor is matched with LIKE. A % or _ inside C_Donor acts as a wildcard; without
            ' them the test is an exact name match.
            Filtro = Filtro & vbCrLf & " and ( EXISTS"
            Filtro = Filtro & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Filtro = Filtro & vbCrLf & "    WHERE"
            Filtro = Filtro & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Filtro = Filtro & vbCrLf & "       and ("
            Filtro = Filtro & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Filtro = Filtro & vbCrLf & "   )))  "
        End If

        '________________________________valuta diversa da locale_________________________________________

        Filtro = Filtro & vbCrLf & " UNION SELECT  TOP (100) PERCENT "
        ' This column list repeats the first branch position for position. UNION pairs columns by
        ' position, takes their names from the first SELECT, and also removes duplicate rows.
        Filtro = Filtro & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        Filtro = Filtro & vbCrLf & "'" & DataIni & "' as Inizio , "
        Filtro = Filtro & vbCrLf & "'" & DataFin & "' as Fine , "


        Filtro = Filtro & vbCrLf & " OrdineBilancio.Ordine, "
        Filtro = Filtro & vbCrLf & " OrdineBilancio.IDMacro, "
        Filtro = Filtro & vbCrLf & " gruppicoge.IdGruppi, "
        Filtro = Filtro & vbCrLf & " OrdineBilancio.Natura, "
        Filtro = Filtro & vbCrLf & "  GruppiCogeRiclCee.Conto, "

        Filtro = Filtro & vbCrLf & " gruppicoge.Gruppi, "
        Filtro = Filtro & vbCrLf & " gruppicoge.Sottogruppi, "
        Filtro = Filtro & vbCrLf & " gruppicoge.BudgetItem , "
        Filtro = Filtro & vbCrLf & " Conti.Contoreport , "
        Filtro = Filtro & vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        Filtro = Filtro & vbCrLf & " P.idprogettorendiconto,"
        Filtro = Filtro & vbCrLf & " P.dataTransazione, "
        Filtro = Filtro & vbCrLf & " P.Description, "
        Filtro = Filtro & vbCrLf & " P.Ref_Nr, "

        Filtro = Filtro & vbCrLf & " P.idValuta,"
        ' The amount columns are renamed to the first branch's names, so the outer view reads a
        ' single pair of amount columns for every currency.
        Filtro = Filtro & vbCrLf & " P.ImportoDepositi as EuroDepositi, "
        Filtro = Filtro & vbCrLf & " P.ImportoPrelievi EuroPrelievi, "

        Filtro = Filtro & vbCrLf & " P.NumeroTransazione, "
        Filtro = Filtro & vbCrLf & " P.IDSede, "
        Filtro = Filtro & vbCrLf & " P.IDConto, "
        Filtro = Filtro & vbCrLf & " P.IDContatto, "

        Filtro = Filtro & vbCrLf & " P.DareBLoco, "
        Filtro = Filtro & vbCrLf & " P.AvereBLoco, "

        Filtro = Filtro & vbCrLf & " P.NumeroFattura, "
        Filtro = Filtro & vbCrLf & " P.DataFattura, "

        Filtro = Filtro & vbCrLf & " P.idsedeamm"

        If IsNt(C_Sede) = False Then

            Filtro = Filtro & vbCrLf & ", " & C_Sede & " as Id_Sede"

        End If

        If IsNt(C_Donor) = False Then

            Filtro = Filtro & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If IsNt(C_Stato) = False Then

            Filtro = Filtro & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If IsNt(Id_Area) = False Then

            Filtro = Filtro & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If


        Filtro = Filtro & vbCrLf & " FROM "
        Filtro = Filtro & vbCrLf & "        conti INNER JOIN"
        Filtro = Filtro & vbCrLf & "        OrdineBilancio INNER JOIN"
        Filtro = Filtro & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "

        Filtro = Filtro & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Filtro = Filtro & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Filtro = Filtro & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice and "
        Filtro = Filtro & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"


        Filtro = Filtro & vbCrLf & " WHERE "

        ' This branch takes only rows whose idValuta is above 1001, the complement of the first
        ' branch's equality test.
        Filtro = Filtro & vbCrLf & " ( P.idValuta> 1001) AND "

        '______________________________________datatransazione_________________________________________________________________________

        'non devo considerare come parametro di estrazione DataChiusuraAuto_Prg ma sempre Data Transazione
        'devo vedere i flussi di cassa; quindi il parametro di selezione è obbligatoriamente DataTransazione

        Filtro = Filtro & vbCrLf & " P.DataTransazione Between "
        Filtro = Filtro & StringaData(DataIni)
        Filtro = Filtro & vbCrLf & " And "
        Filtro = Filtro & StringaData(DataFin)

        ' The site and state filters repeat the first branch exactly, so both halves cover the
        ' same sites.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    Dim Pns As String = "P"
                    StringaUtile = SediBilAmm(Pns, C_Stato)
                    Filtro = Filtro & vbCrLf & " and "
                    Filtro = Filtro & vbCrLf & StringaUtile
                End If

            Else
                If IsNt(C_Stato) = False Then
                    Dim Pns As String = "P"
                    StringaUtile = SediBilSoloAmm(Pns, C_Stato)
                    Filtro = Filtro & vbCrLf & " and "
                    Filtro = Filtro & vbCrLf & StringaUtile
                End If

            End If

        Else

            If IsNt(C_Sede) = False Then
                If (Escluso = True Or Check7 = 1) Then

                    Filtro = Filtro & vbCrLf & " and ("
                    Filtro = Filtro & vbCrLf & " P.idsedeamm= " & C_Sede
                    Filtro = Filtro & vbCrLf & "   )"

                Else


                    Filtro = Filtro & vbCrLf & " and ("
                    Filtro = Filtro & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then

                        Filtro = Filtro & vbCrLf & "  Or "
                        Filtro = Filtro & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Filtro = Filtro & vbCrLf & "   )"

                End If
            End If
        End If

        If Escluso = True Then
            Filtro = Filtro & ESoloLocoRifatta(C_Sede)  '06/02/2020
        End If

        '_______________________________comprendi chiusure_______________________________________________
        If Check3 = 1 Then
            ' The Check3 handling is the same as in the first branch, so both halves treat opening
            ' and closing transactions alike.
            Filtro = Filtro & vbCrLf & " and ( EXISTS"
            Filtro = Filtro & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Filtro = Filtro & vbCrLf & "  WHERE"
            Filtro = Filtro & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Filtro = Filtro & vbCrLf & " and B.idsede =  P.idsede"
            Filtro = Filtro & vbCrLf & " and ("
            Filtro = Filtro & vbCrLf & " b.idconto = " & Id_contoApertura()

            Filtro = Filtro & vbCrLf & " )))  "

        Else
            Filtro = Filtro & vbCrLf & " and (NOT EXISTS"
            Filtro = Filtro & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Filtro = Filtro & vbCrLf & "  WHERE"
            Filtro = Filtro & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Filtro = Filtro & vbCrLf & " and B.idsede =  P.idsede"
            Filtro = Filtro & vbCrLf & " and ("
            Filtro = Filtro & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Filtro = Filtro & vbCrLf & " or"
            Filtro = Filtro & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Filtro = Filtro & vbCrLf & " )))  "
        End If


        ' The project, area and donor filters below match the first branch one for one.
        If IsNt(C_Progetto) = False Then
            Filtro = Filtro & vbCrLf & " and ("
            Filtro = Filtro & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Filtro = Filtro & vbCrLf & "   )"
        End If


        If IsNt(Id_Area) = False Then

            Filtro = Filtro & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Filtro = Filtro & vbCrLf & " where IdAreaBil =" & Id_Area
            Filtro = Filtro & vbCrLf & " and  "
            Filtro = Filtro & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Filtro = Filtro & vbCrLf & "  ) "


        End If

        If IsNt(C_Donor) = False Then
            Filtro = Filtro & vbCrLf & " and ( EXISTS"
            Filtro = Filtro & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Filtro = Filtro & vbCrLf & "    WHERE"
            Filtro = Filtro & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Filtro = Filtro & vbCrLf & "       and ("
            Filtro = Filtro & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Filtro = Filtro & vbCrLf & "   )))  "
        End If


        ' Closes the parenthesis that was opened after AS in the CREATE VIEW of the inner view.
        Filtro = Filtro & vbCrLf & " ) "


        ' The inner view is created before the outer one because EstrazioneStampaMsc selects from
        ' it.
        EseguiSqlComm(Filtro)

        ' The outer view passes the inner columns through unchanged, except for one rename, and
        ' adds the sort order.
        Filtro = "Create view EstrazioneStampaMsc as ("


        Filtro = Filtro & vbCrLf & " SELECT TOP (100) PERCENT "

        Filtro = Filtro & vbCrLf & " IsoValuta , "

        Filtro = Filtro & vbCrLf & " Inizio , "
        Filtro = Filtro & vbCrLf & " Fine , "


        Filtro = Filtro & vbCrLf & " Ordine, "
        Filtro = Filtro & vbCrLf & " IDMacro, "
        Filtro = Filtro & vbCrLf & " IdGruppi, "
        Filtro = Filtro & vbCrLf & " Natura, "
        Filtro = Filtro & vbCrLf & " Conto, "

        Filtro = Filtro & vbCrLf & " Gruppi, "
        Filtro = Filtro & vbCrLf & " Sottogruppi, "
        Filtro = Filtro & vbCrLf & " BudgetItem , "
        Filtro = Filtro & vbCrLf & " Contoreport , "
        Filtro = Filtro & vbCrLf & " NomeConto, "

        Filtro = Filtro & vbCrLf & " idprogettorendiconto,"
        Filtro = Filtro & vbCrLf & " dataTransazione, "
        Filtro = Filtro & vbCrLf & " Description, "
        Filtro = Filtro & vbCrLf & " Ref_Nr, "

        Filtro = Filtro & vbCrLf & " idValuta,"
        Filtro = Filtro & vbCrLf & " EuroDepositi, "
        Filtro = Filtro & vbCrLf & " EuroPrelievi, "

        Filtro = Filtro & vbCrLf & " NumeroTransazione, "
        Filtro = Filtro & vbCrLf & " IDSede, "
        Filtro = Filtro & vbCrLf & " IDConto, "
        Filtro = Filtro & vbCrLf & " IDContatto, "

        Filtro = Filtro & vbCrLf & " DareBLoco, "
        Filtro = Filtro & vbCrLf & " AvereBLoco, "

        Filtro = Filtro & vbCrLf & " NumeroFattura, "
        Filtro = Filtro & vbCrLf & " DataFattura, "

        ' The outer view publishes the administrative site under the name idsedecompetenza, the
        ' same column name PreparaStampaMSCEasy produces.
        Filtro = Filtro & vbCrLf & " idsedeamm as idsedecompetenza"


        ' These conditions must match those used for the inner view. Otherwise this SELECT would
        ' name columns that EstrazioneStampaMsc1 does not have.
        If IsNt(C_Sede) = False Then

            Filtro = Filtro & vbCrLf & ", Id_Sede"

        End If

        If IsNt(C_Donor) = False Then

            Filtro = Filtro & vbCrLf & ", Donor"
        End If

        If IsNt(C_Stato) = False Then

            Filtro = Filtro & vbCrLf & ",  IdStato"
        End If

        If IsNt(Id_Area) = False Then

            Filtro = Filtro & vbCrLf & ", idAreaBil"
        End If


        Filtro = Filtro & vbCrLf & " FROM "

        Filtro = Filtro & vbCrLf & "        EstrazioneStampaMsc1"

        ' TOP (100) PERCENT is what allows ORDER BY inside the view definition. The keys run from
        ' balance order, macro, group and subgroup down to project, currency and report account.
        Filtro = Filtro & vbCrLf & " ORDER  BY Ordine, IDMacro, IdGruppi, Sottogruppi, idprogettorendiconto, idValuta, Contoreport "


        Filtro = Filtro & vbCrLf & " ) "


        EseguiSqlComm(Filtro)

        ' Exit Sub keeps normal flow from falling into the handler label.
        Exit Sub
ErroreStampaMSCVal:
        ' Resume Next continues after the failing statement, so errors from the drops or creates
        ' are not passed on to the caller.
        Resume Next

    End Sub


    ''' <summary>
    ''' Builds EstrazioneStampaMsc in a single step, with no inner view and no UNION. Every currency
    ''' reads its amounts from ImportoDepositi and ImportoPrelievi and its Dare and Avere values
    ''' from DValuta and AValuta. Only accounts with idmastro 1 or 4 are included.
    ''' </summary>
    Public Sub PreparaStampaMSCEasy(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        On Error GoTo ErroreStampaMSCEasy



        ' Only the outer view is dropped here. An EstrazioneStampaMsc1 left by an earlier call of
        ' PreparaStampaMSCVal stays in place.
        EseguiSqlComm("DROP view EstrazioneStampaMsc  ")

        Dim Filtro As String


        Filtro = "Create view EstrazioneStampaMsc as ("

        Filtro = Filtro & vbCrLf & " SELECT  TOP (100) PERCENT "
        Filtro = Filtro & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "

        Filtro = Filtro & vbCrLf & "'" & DataIni & "' as Inizio , "
        Filtro = Filtro & vbCrLf & "'" & DataFin & "' as Fine , "


        Filtro = Filtro & vbCrLf & " OrdineBilancio.Ordine, "
        Filtro = Filtro & vbCrLf & " OrdineBilancio.IDMacro, "
        Filtro = Filtro & vbCrLf & " gruppicoge.IdGruppi, "
        Filtro = Filtro & vbCrLf & " OrdineBilancio.Natura, "
        Filtro = Filtro & vbCrLf & "  GruppiCogeRiclCee.Conto, "

        Filtro = Filtro & vbCrLf & " gruppicoge.Gruppi, "
        Filtro = Filtro & vbCrLf & " gruppicoge.Sottogruppi, "
        Filtro = Filtro & vbCrLf & " gruppicoge.BudgetItem , "
        Filtro = Filtro & vbCrLf & " Conti.Contoreport , "
        Filtro = Filtro & vbCrLf & " gruppicoge.Dettagli as NomeConto, "

        Filtro = Filtro & vbCrLf & " P.idprogettorendiconto,"
        Filtro = Filtro & vbCrLf & " P.dataTransazione, "
        Filtro = Filtro & vbCrLf & " P.Description, "
        Filtro = Filtro & vbCrLf & " P.Ref_Nr, "

        Filtro = Filtro & vbCrLf & " P.idValuta,"
        ' The aliases give this view the same amount column names that PreparaStampaMSCVal
        ' produces, so code reading the view sees the same names from either routine.
        Filtro = Filtro & vbCrLf & " P.ImportoDepositi as EuroDepositi, "
        Filtro = Filtro & vbCrLf & " P.ImportoPrelievi as EuroPrelievi, "

        ' DValuta and AValuta fill the DareBLoco and AvereBLoco columns, which the other routine
        ' reads straight from the ledger.
        Filtro = Filtro & vbCrLf & " P.DValuta as DareBLoco, "
        Filtro = Filtro & vbCrLf & " P.AValuta as AvereBLoco, "

        Filtro = Filtro & vbCrLf & " P.NumeroTransazione, "
        Filtro = Filtro & vbCrLf & " P.IDSede, "
        Filtro = Filtro & vbCrLf & " P.IDConto, "
        Filtro = Filtro & vbCrLf & " P.IDContatto, "

        Filtro = Filtro & vbCrLf & " P.NumeroFattura, "
        Filtro = Filtro & vbCrLf & " P.DataFattura, "

        ' The column is renamed here, directly in the single view, rather than in an outer view as
        ' in PreparaStampaMSCVal.
        Filtro = Filtro & vbCrLf & " P.idsedeamm as idsedecompetenza"


        ' These optional constant columns follow the same conditions as in PreparaStampaMSCVal.
        If IsNt(C_Sede) = False Then

            Filtro = Filtro & vbCrLf & ", " & C_Sede & " as Id_Sede"

        End If

        If IsNt(C_Donor) = False Then

            Filtro = Filtro & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If

        If IsNt(C_Stato) = False Then

            Filtro = Filtro & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        If IsNt(Id_Area) = False Then

            Filtro = Filtro & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        Filtro = Filtro & vbCrLf & " FROM "
        Filtro = Filtro & vbCrLf & "        conti INNER JOIN"
        Filtro = Filtro & vbCrLf & "        OrdineBilancio INNER JOIN"
        Filtro = Filtro & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "

        Filtro = Filtro & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Filtro = Filtro & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Filtro = Filtro & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice and "
        Filtro = Filtro & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        Filtro = Filtro & vbCrLf & " WHERE "
        ' The filter on account idmastro values 1 and 4 takes the place of the currency split used
        ' by the other routine.
        Filtro = Filtro & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "

        Filtro = Filtro & vbCrLf & " P.DataTransazione Between "
        Filtro = Filtro & StringaData(DataIni)
        Filtro = Filtro & vbCrLf & " And "
        Filtro = Filtro & StringaData(DataFin)

        ' The state and site rules are the same as in PreparaStampaMSCVal: a state overrides the
        ' site, and Check7, Escluso and Check2 choose which site columns must match.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    Dim Pns As String = "P"
                    StringaUtile = SediBilAmm(Pns, C_Stato)
                    Filtro = Filtro & vbCrLf & " and "
                    Filtro = Filtro & vbCrLf & StringaUtile
                End If

            Else
                If IsNt(C_Stato) = False Then
                    Dim Pns As String = "P"
                    StringaUtile = SediBilSoloAmm(Pns, C_Stato)
                    Filtro = Filtro & vbCrLf & " and "
                    Filtro = Filtro & vbCrLf & StringaUtile
                End If

            End If

        Else

            If IsNt(C_Sede) = False Then
                If (Escluso = True Or Check7 = 1) Then

                    Filtro = Filtro & vbCrLf & " and ("
                    Filtro = Filtro & vbCrLf & " P.idsedeamm= " & C_Sede
                    Filtro = Filtro & vbCrLf & "   )"

                Else


                    Filtro = Filtro & vbCrLf & " and ("
                    Filtro = Filtro & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Not Check2 = 1 Then

                        Filtro = Filtro & vbCrLf & "  Or "
                        Filtro = Filtro & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Filtro = Filtro & vbCrLf & "   )"

                End If
            End If
        End If

        If Escluso = True Then
            Filtro = Filtro & ESoloLocoRifatta(C_Sede)  '06/02/2020
        End If

        '_______________________________comprendi chiusure_______________________________________________

        If Check3 = 1 Then
            ' Check3 = 1 requires a line on the opening account. There is no else branch here, so
            ' closing transactions are not filtered out when Check3 is 0.
            Filtro = Filtro & vbCrLf & " and ( EXISTS"
            Filtro = Filtro & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Filtro = Filtro & vbCrLf & "  WHERE"
            Filtro = Filtro & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Filtro = Filtro & vbCrLf & " and B.idsede =  P.idsede"
            Filtro = Filtro & vbCrLf & " and ("
            Filtro = Filtro & vbCrLf & " b.idconto = " & Id_contoApertura()
            Filtro = Filtro & vbCrLf & " )))  "
        End If

        ' The project, area and donor filters are the same as in the other routine.
        If IsNt(C_Progetto) = False Then
            Filtro = Filtro & vbCrLf & " and ("
            Filtro = Filtro & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            Filtro = Filtro & vbCrLf & "   )"
        End If

        If IsNt(Id_Area) = False Then

            Filtro = Filtro & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Filtro = Filtro & vbCrLf & " where IdAreaBil =" & Id_Area
            Filtro = Filtro & vbCrLf & " and  "
            Filtro = Filtro & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Filtro = Filtro & vbCrLf & "  ) "

        End If

        If IsNt(C_Donor) = False Then
            Filtro = Filtro & vbCrLf & " and ( EXISTS"
            Filtro = Filtro & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Filtro = Filtro & vbCrLf & "    WHERE"
            Filtro = Filtro & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Filtro = Filtro & vbCrLf & "       and ("
            Filtro = Filtro & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Filtro = Filtro & vbCrLf & "   )))  "
        End If

        ' ORDER BY is allowed in the view only because of TOP (100) PERCENT. Here contact sorts
        ' ahead of project, followed by currency, date, transaction number and site.
        Filtro = Filtro & vbCrLf & " ORDER  BY "

        Filtro = Filtro & vbCrLf & " OrdineBilancio.Ordine, "
        Filtro = Filtro & vbCrLf & " OrdineBilancio.IDMacro, "
        Filtro = Filtro & vbCrLf & " gruppicoge.IdGruppi, "
        Filtro = Filtro & vbCrLf & " gruppicoge.BudgetItem , "
        Filtro = Filtro & vbCrLf & " Conti.Contoreport , "
        Filtro = Filtro & vbCrLf & " P.IDContatto, "
        Filtro = Filtro & vbCrLf & " P.idprogettorendiconto,"
        Filtro = Filtro & vbCrLf & " P.idValuta,"
        Filtro = Filtro & vbCrLf & " P.dataTransazione, "
        Filtro = Filtro & vbCrLf & " P.NumeroTransazione, "
        Filtro = Filtro & vbCrLf & " P.IDSede "
        ' Closes the parenthesis opened after AS in the CREATE VIEW.
        Filtro = Filtro & vbCrLf & " ) "


        ' Runs the finished CREATE VIEW statement.
        EseguiSqlComm(Filtro)


        Exit Sub
ErroreStampaMSCEasy:
        ' Resumes after any failing statement, so a missing view on DROP or a failed CREATE does
        ' not reach the caller.
        Resume Next

    End Sub

End Module
