' Rebuilds the database view EstrazioneBilancioRpt, which feeds a summary balance report over the
' chart of accounts. StampaBilancioRiepPdC drops the view, builds a CREATE VIEW text and runs both
' through EseguiSqlComm. The view is the UNION of two grouped SELECTs over the same joins of
' conti, OrdineBilancio, gruppicoge, the ledger table named by NomeContabilità and
' GruppiCogeRiclCee. Each SELECT sums deposits minus withdrawals per ordering entry, group and
' project. The two halves differ only in the idmastro values they take and the start of their
' period, and every optional filter is appended to both in the same way. Besides its arguments,
' the sub reads Id_Area, NomeContabilità and F_DataEsercizio and assigns Escluso and StringaUtile.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Check1, Check2, Check3 and Check7 are compared with 1 or 0 to switch filters. C_Sede,
    ''' C_Stato, C_Progetto and C_Donor each add a column or filter only when IsNt reports them as
    ''' set.
    ''' </summary>
    Public Sub StampaBilancioRiepPdC(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)
        ' When IsNt is true for either date or for the currency, the sub returns before any SQL
        ' runs, so the existing view is left untouched.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub
        ' From here on, any failing statement jumps to F0, whose Resume Next continues with the
        ' following statement.
        On Error GoTo F0
        Dim StringaSQL As String
        ' The view is dropped first because a CREATE VIEW with an existing name fails. If
        ' EseguiSqlComm raises an error here, for example because the view does not exist yet, the
        ' handler resumes and the create still runs.
        StringaSQL = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(StringaSQL)
        ' Escluso is reset on every call and becomes True only when Check1 = 1. It later selects
        ' the narrower sede/stato filter and adds the ESoloLocoRifatta clause.
        Escluso = False
        If Check1 = 1 Then
            Escluso = True
        End If
        StringaSQL = "Create view EstrazioneBilancioRpt as ("

        StringaSQL = StringaSQL & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' Doubling single quotes keeps the currency code inside its SQL literal. It becomes a
        ' constant column repeated on every row.
        StringaSQL = StringaSQL & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine use VB's default Date-to-string conversion, while the WHERE clause uses
        ' StringaData. The two text forms can therefore differ.
        StringaSQL = StringaSQL & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSQL = StringaSQL & vbCrLf & "'" & DataFin & "' as Fine , "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSQL = StringaSQL & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.Natura, "
        StringaSQL = StringaSQL & vbCrLf & " gruppicogericlcee.conto as Gruppi,"
        ' The balance is deposits minus withdrawals, cast to two decimals. For example, 150.00 −
        ' 40.255 = 109.745 is stored as 109.75.
        StringaSQL = StringaSQL & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        StringaSQL = StringaSQL & vbCrLf & ", P.idprogettorendiconto"
        ' Adding idsedecompetenza here requires the same column in the GROUP BY under the same
        ' C_Sede test; otherwise the view creation fails.
        If IsNt(C_Sede) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNt(C_Sede) = False Then
            ' The constant columns Id_Sede, Donor, IdStato and idAreaBil only echo the chosen
            ' filters. Being literals, they need no GROUP BY entry.
            StringaSQL = StringaSQL & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If IsNt(C_Donor) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        ' Id_Area is not a parameter. Its current value outside this sub decides the area column
        ' and filter.
        If IsNt(Id_Area) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If

        StringaSQL = StringaSQL & vbCrLf & " FROM "


        ' Nested inner joins keep only ledger rows whose account reaches a gruppicoge row and an
        ' OrdineBilancio row. The LEFT JOIN keeps groups with no GruppiCogeRiclCee match, leaving
        ' Gruppi null.
        StringaSQL = StringaSQL & vbCrLf & "        conti INNER JOIN"
        StringaSQL = StringaSQL & vbCrLf & "        OrdineBilancio INNER JOIN"
        StringaSQL = StringaSQL & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        StringaSQL = StringaSQL & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        StringaSQL = StringaSQL & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " _
        & " ON  conti.IdConto =  P.IDConto "

        StringaSQL = StringaSQL & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSQL = StringaSQL & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        StringaSQL = StringaSQL & vbCrLf & " WHERE "
        ' This half takes accounts with idmastro 1 or 4 and only movements dated inside
        ' DataIni..DataFin.
        StringaSQL = StringaSQL & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        StringaSQL = StringaSQL & vbCrLf & " P.DataTransazione Between "
        StringaSQL = StringaSQL & StringaData(DataIni)
        StringaSQL = StringaSQL & vbCrLf & " And " & StringaData(DataFin)
        ' A set C_Stato takes precedence: the C_Sede-based idsedeamm/idsedecompetenza conditions
        ' are then not added.
        If IsNt(C_Stato) = False Then
            ' SediBilAmm is used only when both Check7 = 0 and Check1 ≠ 1. Any other combination
            ' uses SediBilSoloAmm. Both receive the ledger alias "P".
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    StringaSQL = StringaSQL & vbCrLf & " and "
                    StringaSQL = StringaSQL & vbCrLf & StringaUtile
                End If
            Else
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    StringaSQL = StringaSQL & vbCrLf & " and "
                    StringaSQL = StringaSQL & vbCrLf & StringaUtile
                End If
            End If
        Else
            If IsNt(C_Sede) = False Then
                ' With Check1 = 1 or Check7 = 1, only rows whose idsedeamm equals C_Sede pass. For
                ' C_Sede = 5 this gives "and ( P.idsedeamm= 5 )".
                If Escluso = True Or Check7 = 1 Then
                    'solo la contabilità della sede
                    StringaSQL = StringaSQL & vbCrLf & " and (" _
                                    & vbCrLf & " P.idsedeamm= " & C_Sede _
                                    & vbCrLf & "   )"
                Else
                    'se c'è anche la contabilità locale sulla sua competenza anche se fisicamente è effettuata su altra sede
                    StringaSQL = StringaSQL & vbCrLf & " and (" _
                                    & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    ' For C_Sede = 5 and Check2 = 0, the condition is "(P.idsedecompetenza= 5 Or
                    ' P.idsedeamm= 5)". With Check2 = 1 it is only the competenza test.
                    If Check2 <> 1 Then
                        StringaSQL = StringaSQL & vbCrLf & "  Or "
                        StringaSQL = StringaSQL & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    StringaSQL = StringaSQL & vbCrLf & "   )"
                End If
            End If
        End If
        ' ESoloLocoRifatta receives C_Sede even when C_Stato chose the filter above. Its returned
        ' text is appended directly, with no " and " added here.
        If Escluso = True Then
            StringaSQL = StringaSQL & ESoloLocoRifatta(C_Sede)
        End If
        ' With Check3 = 1, a row is kept only if its transaction has a line on the account
        ' returned by Id_contoApertura(). A transaction is identified by the same
        ' NumeroTransazione and idsede.
        If Check3 = 1 Then
            StringaSQL = StringaSQL & vbCrLf & " and ( EXISTS"
            StringaSQL = StringaSQL & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSQL = StringaSQL & vbCrLf & "  WHERE"
            StringaSQL = StringaSQL & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSQL = StringaSQL & vbCrLf & " and B.idsede =  P.idsede"
            StringaSQL = StringaSQL & vbCrLf & " and ("
            StringaSQL = StringaSQL & vbCrLf & " b.idconto = " & Id_contoApertura()  'id conto di apertura
            StringaSQL = StringaSQL & vbCrLf & " )))  "
        Else
            ' Otherwise, whole transactions are dropped when any of their lines uses the account
            ' from Id_contoChiusuraP() or Id_contoChiusuraE().
            StringaSQL = StringaSQL & vbCrLf & " and (NOT EXISTS"
            StringaSQL = StringaSQL & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSQL = StringaSQL & vbCrLf & "  WHERE"
            StringaSQL = StringaSQL & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSQL = StringaSQL & vbCrLf & " and B.idsede =  P.idsede"
            StringaSQL = StringaSQL & vbCrLf & " and ("
            StringaSQL = StringaSQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSQL = StringaSQL & vbCrLf & " or"
            StringaSQL = StringaSQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSQL = StringaSQL & vbCrLf & " )))  "
        End If

        If IsNt(C_Progetto) = False Then
            StringaSQL = StringaSQL & vbCrLf & " and (" _
                            & vbCrLf & " P.idprogettorendiconto= " & C_Progetto _
                            & vbCrLf & "   )"
        End If
        ' A row passes when its idprogettorendiconto is listed in AreaBilProgetti for Id_Area.
        If IsNt(Id_Area) = False Then
            StringaSQL = StringaSQL & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSQL = StringaSQL & vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSQL = StringaSQL & vbCrLf & " and  "
            StringaSQL = StringaSQL & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSQL = StringaSQL & vbCrLf & "  ) "

        End If
        ' LIKE is used, so % or _ inside C_Donor act as wildcards. Quotes are doubled as for the
        ' currency.
        If IsNt(C_Donor) = False Then
            StringaSQL = StringaSQL & vbCrLf & " and ( EXISTS"
            StringaSQL = StringaSQL & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSQL = StringaSQL & vbCrLf & "    WHERE"
            StringaSQL = StringaSQL & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            StringaSQL = StringaSQL & vbCrLf & "       and ("
            StringaSQL = StringaSQL & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSQL = StringaSQL & vbCrLf & "   )))  "
        End If
        ' The GROUP BY must list every non-literal selected column, so any column added to the
        ' SELECT above needs a matching entry here.
        StringaSQL = StringaSQL & vbCrLf & " GROUP BY "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSQL = StringaSQL & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.Natura, "
        StringaSQL = StringaSQL & vbCrLf & " gruppicogericlcee.conto"
        StringaSQL = StringaSQL & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", P.idsedecompetenza"
        End If

        ' The second SELECT must return the same columns in the same order. UNION also removes
        ' rows that are identical across both halves.
        StringaSQL = StringaSQL & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        StringaSQL = StringaSQL & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        StringaSQL = StringaSQL & vbCrLf & "'" & DataIni & "' as Inizio , "
        StringaSQL = StringaSQL & vbCrLf & "'" & DataFin & "' as Fine , "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSQL = StringaSQL & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.Natura, "
        StringaSQL = StringaSQL & vbCrLf & " gruppicogericlcee.conto as Gruppi,"
        StringaSQL = StringaSQL & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        StringaSQL = StringaSQL & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", P.idsedecompetenza"
        End If
        If IsNt(C_Sede) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", " & C_Sede & " as Id_Sede"
        End If
        If IsNt(C_Donor) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        If IsNt(Id_Area) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", " & Id_Area & " as idAreaBil"
        End If
        StringaSQL = StringaSQL & vbCrLf & " FROM "


        StringaSQL = StringaSQL & vbCrLf & "        conti INNER JOIN"
        StringaSQL = StringaSQL & vbCrLf & "        OrdineBilancio INNER JOIN"
        StringaSQL = StringaSQL & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        StringaSQL = StringaSQL & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        StringaSQL = StringaSQL & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P " _
        & " ON  conti.IdConto =  P.IDConto "
        StringaSQL = StringaSQL & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        StringaSQL = StringaSQL & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        StringaSQL = StringaSQL & vbCrLf & " WHERE "
        ' This half covers the remaining idmastro values, 2, 3 and above 4, with a period start
        ' chosen below.
        StringaSQL = StringaSQL & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro > 4) and  "
        StringaSQL = StringaSQL & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' DataIni is kept only when its year is earlier than that of F_DataEsercizio. Otherwise
        ' the period starts at F_DataEsercizio. For example, DataIni 1 Mar 2023 with
        ' F_DataEsercizio in 2024 keeps 1 Mar 2023, while DataIni 1 Mar 2024 starts at
        ' F_DataEsercizio.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            StringaSQL = StringaSQL & StringaData(DataIni)
        Else
            StringaSQL = StringaSQL & StringaData(F_DataEsercizio)
        End If
        StringaSQL = StringaSQL & vbCrLf & " AND " & StringaData(DataFin)

        StringaSQL = StringaSQL & vbCrLf & " )"
        ' The filters from here to the GROUP BY repeat those of the first half. A change to one
        ' half has to be mirrored in the other, or the two halves select differently.
        If IsNt(C_Stato) = False Then
            If Check7 = 0 And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    StringaSQL = StringaSQL & vbCrLf & " and "
                    StringaSQL = StringaSQL & vbCrLf & StringaUtile

                End If
            Else

                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    StringaSQL = StringaSQL & vbCrLf & " and "
                    StringaSQL = StringaSQL & vbCrLf & StringaUtile
                End If
            End If
        Else
            If IsNt(C_Sede) = False Then
                If Escluso = True Or Check7 = 1 Then
                    'solo la contabilità della sede
                    StringaSQL = StringaSQL & vbCrLf & " and (" _
                                    & vbCrLf & " P.idsedeamm= " & C_Sede _
                                    & vbCrLf & "   )"
                Else
                    'se c'è anche la contabilità locale sulla sua competenza anche se fisicamente è effettuata su altra sede
                    StringaSQL = StringaSQL & vbCrLf & " and (" _
                                    & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        StringaSQL = StringaSQL & vbCrLf & "  Or "
                        StringaSQL = StringaSQL & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    StringaSQL = StringaSQL & vbCrLf & "   )"
                End If
            End If
        End If
        If Escluso = True Then
            StringaSQL = StringaSQL & ESoloLocoRifatta(C_Sede)
        End If
        ' The same opening-account versus closing-accounts choice as in the first half, controlled
        ' by Check3.
        If Check3 = 1 Then
            StringaSQL = StringaSQL & vbCrLf & " and ( EXISTS"
            StringaSQL = StringaSQL & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSQL = StringaSQL & vbCrLf & "  WHERE"
            StringaSQL = StringaSQL & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSQL = StringaSQL & vbCrLf & " and B.idsede =  P.idsede"
            StringaSQL = StringaSQL & vbCrLf & " and ("
            StringaSQL = StringaSQL & vbCrLf & " b.idconto = " & Id_contoApertura()  'id conto di apertura
            StringaSQL = StringaSQL & vbCrLf & " )))  "
        Else
            StringaSQL = StringaSQL & vbCrLf & " and (NOT EXISTS"
            StringaSQL = StringaSQL & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            StringaSQL = StringaSQL & vbCrLf & "  WHERE"
            StringaSQL = StringaSQL & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            StringaSQL = StringaSQL & vbCrLf & " and B.idsede =  P.idsede"
            StringaSQL = StringaSQL & vbCrLf & " and ("
            StringaSQL = StringaSQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaSQL = StringaSQL & vbCrLf & " or"
            StringaSQL = StringaSQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaSQL = StringaSQL & vbCrLf & " )))  "
        End If
        ' Like the other numeric filters, C_Progetto is concatenated using its default text form.
        If IsNt(C_Progetto) = False Then
            StringaSQL = StringaSQL & vbCrLf & " and (" _
                            & vbCrLf & " P.idprogettorendiconto= " & C_Progetto _
                            & vbCrLf & "   )"
        End If
        If IsNt(Id_Area) = False Then
            StringaSQL = StringaSQL & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            StringaSQL = StringaSQL & vbCrLf & " where IdAreaBil =" & Id_Area
            StringaSQL = StringaSQL & vbCrLf & " and  "
            StringaSQL = StringaSQL & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            StringaSQL = StringaSQL & vbCrLf & "  ) "

        End If
        If IsNt(C_Donor) = False Then
            StringaSQL = StringaSQL & vbCrLf & " and ( EXISTS"
            StringaSQL = StringaSQL & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            StringaSQL = StringaSQL & vbCrLf & "    WHERE"
            StringaSQL = StringaSQL & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            StringaSQL = StringaSQL & vbCrLf & "       and ("
            StringaSQL = StringaSQL & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            StringaSQL = StringaSQL & vbCrLf & "   )))  "
        End If

        ' Grouping mirrors the first half, including the conditional idsedecompetenza.
        StringaSQL = StringaSQL & vbCrLf & " GROUP BY "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.Ordine, "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.IDMacro, "
        StringaSQL = StringaSQL & vbCrLf & " gruppicoge.IdGruppi, "
        StringaSQL = StringaSQL & vbCrLf & " OrdineBilancio.Natura, "
        StringaSQL = StringaSQL & vbCrLf & " gruppicogericlcee.conto"
        StringaSQL = StringaSQL & vbCrLf & ", P.idprogettorendiconto"
        If IsNt(C_Sede) = False Then
            StringaSQL = StringaSQL & vbCrLf & ", P.idsedecompetenza"
        End If
        ' This closes the parenthesis opened after "Create view EstrazioneBilancioRpt as".
        StringaSQL = StringaSQL & vbCrLf & " ) "
        On Error GoTo F0
        ' If the create fails, Resume Next lands on Exit Sub. Since the view was already dropped,
        ' the sub then ends with no view in place.
        EseguiSqlComm(StringaSQL)
        Exit Sub
' Errors never reach the caller. Each failure, including one inside a helper called while the text
' is built, continues at the next statement of this sub.
F0:
        Resume Next
    End Sub
End Module
