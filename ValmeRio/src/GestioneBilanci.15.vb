' Builds, and recreates in the database, the view EstrazioneBilancioDC, which lists per-contact
' balances over a date range: one grouped half labelled 'Debiti' for contacts whose registry-type
' account has IdMastro 3, joined by UNION to a half labelled 'Crediti' for IdMastro 2. Both halves
' are built from the same sequence of optional columns, joins and filters, driven by the
' parameters and by the module-level Escluso, NomeContabilità and Id_Area. The text is sent
' through EseguiSqlComm, and the links are refreshed afterwards so the new view can be read.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Check1 sets Escluso, Check2 drops the administrative-site alternative from the site filter,
    ''' Check3 switches between opening-entry transactions and non-closing transactions, Check7
    ''' forces administrative-site filtering, and ValSN adds original-currency columns. None of the
    ''' ByRef parameters is reassigned here.
    ''' </summary>
    Public Sub StampaDebitoriCreditori(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer, ByRef ValSN As Boolean)
        Dim stringasql As String

        ' Any missing date or currency leaves the method before the old view is dropped, so the
        ' view stays as it was.
        If IsNothing.IsNt(DataIni) Then Exit Sub
        If IsNothing.IsNt(DataFin) Then Exit Sub

        If IsNothing.IsNt(IsoValuta) Then Exit Sub
        ' The drop runs with errors ignored because the view does not exist on the first run, and
        ' the create below would fail if it did exist.
        On Error Resume Next
        stringasql = "drop view EstrazioneBilancioDC "
        EseguiSqlComm(stringasql)
        On Error GoTo errHandler
        ' Escluso is module-level state, reset on every call and set only from Check1. It then
        ' selects the site filters and the extra ESoloLocoRifatta clause in both halves.
        Escluso = False
        ' The ledger table name defaults here, and the module-level variable keeps the default for
        ' later callers.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        If Check1 = 1 Then Escluso = True
        stringasql = "Create view EstrazioneBilancioDC as ("
        stringasql = stringasql & vbCrLf & " SELECT   "
        ' Single quotes are doubled so the currency code can sit inside a SQL string literal. The
        ' Inizio and Fine columns below are plain text constants, not database dates.
        stringasql = stringasql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Here the Date is turned into text by the default VB conversion, which follows the
        ' current culture. The WHERE clause uses StringaData instead, so the two renderings may
        ' differ.
        stringasql = stringasql & vbCrLf & "'" & DataIni & "' as Inizio , "
        stringasql = stringasql & vbCrLf & "'" & DataFin & "' as Fine , "
        stringasql = stringasql & vbCrLf & "'Debiti' as Tipo , "
        stringasql = stringasql & vbCrLf & " conti.IdMastro, conti.idgruppi, GruppiCogeRiclCee.Conto ,"
        stringasql = stringasql & vbCrLf & " C.Nomesocietà, "
        stringasql = stringasql & vbCrLf & " C.Città, "
        stringasql = stringasql & vbCrLf & " stati.DescStato, "

        ' With ValSN, every row also carries the currency description and the balance in that
        ' currency. Because the currency is also grouped on, one contact can yield one row per
        ' currency.
        If ValSN Then
            stringasql = stringasql & vbCrLf & " valute.Descrizione as Curr, "
            stringasql = stringasql & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As SaldoV, "
        End If
        ' The euro balance is deposits minus withdrawals. For example, 1500 deposited and 400
        ' withdrawn gives 1100.00.
        stringasql = stringasql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "


        ' Each optional column is added in the same order in both halves. UNION needs matching
        ' column counts and positions, so a column added to one half must be added to the other at
        ' the same point.
        If Not IsNothing.IsNt(C_Progetto) Then stringasql = stringasql & vbCrLf & ", Progetti.titolobreve AS Progetto "

        If Not IsNothing.IsNt(C_Sede) Then stringasql = stringasql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNothing.IsNt(C_Donor) Then stringasql = stringasql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNothing.IsNt(C_Stato) Then stringasql = stringasql & vbCrLf & ", " & C_Stato & " as IdStato"
        If Not IsNothing.IsNt(Id_Area) Then stringasql = stringasql & vbCrLf & ", " & Id_Area & " as idAreaBil"
        stringasql = stringasql & vbCrLf & " FROM "
        stringasql = stringasql & vbCrLf & "        Stati "
        stringasql = stringasql & vbCrLf & "        INNER JOIN Contatti C on Stati.idstato = C.Idstato "

        ' The ledger name is spliced into the text as a table name, so it must name an existing
        ' table or view.
        stringasql = stringasql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  C.IdContatto =  P.IDContatto "
        stringasql = stringasql & vbCrLf & "        INNER JOIN  progetti ON progetti.id =  P.IDprogettorendiconto "
        stringasql = stringasql & vbCrLf & "        Inner Join tipoanagrafica ON C.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica "
        ' The account comes from the contact's registry type, not from the posting line. Every
        ' ledger line of the contact within the dates counts, whatever account it was posted to.
        stringasql = stringasql & vbCrLf & "        INNER JOIN conti ON tipoanagrafica.IDConto = conti.IdConto"
        stringasql = stringasql & vbCrLf & "        INNER JOIN GruppiCogeRiclCee ON conti.IdMastro = GruppiCogeRiclCee.IDMacroContiCoge AND conti.idgruppi = GruppiCogeRiclCee.IdCodice"

        If ValSN Then
            stringasql = stringasql & vbCrLf & "        INNER JOIN  valute ON   P.IdValuta = valute.Id"
        End If

        stringasql = stringasql & vbCrLf & " WHERE "

        ' IdMastro 3 picks the contacts reported under 'Debiti'. The Crediti half uses 2.
        stringasql = stringasql & vbCrLf & "    (  Conti.IdMastro=3 ) and "
        stringasql = stringasql & vbCrLf & " P.DataTransazione Between "
        stringasql = stringasql & StringaData(DataIni)
        stringasql = stringasql & vbCrLf & " And "
        stringasql = stringasql & StringaData(DataFin)
        ' A state filter takes precedence over a site filter. When C_Stato is set, C_Sede is not
        ' used for filtering, although it is still output as a column.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                If Not IsNothing.IsNt(C_Stato) Then
                    ' The fragment returned for alias P is appended after a fresh " and ".
                    ' SediBilSoloAmm is used instead when Check7 is not 0 or Escluso is set.
                    StringaUtile = SediBilAmm("P", C_Stato)
                    stringasql = stringasql & vbCrLf & " and "
                    stringasql = stringasql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    stringasql = stringasql & vbCrLf & " and "
                    stringasql = stringasql & vbCrLf & StringaUtile
                End If
            End If
        Else
            ' For example, with site 5, Check7 0, Escluso False and Check2 0, this produces "and (
            ' P.idsedecompetenza= 5 Or P.idsedeamm= 5 )". With Check2 set to 1, only the
            ' competence site remains.
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    stringasql = stringasql & vbCrLf & " and ("
                    stringasql = stringasql & vbCrLf & " P.idsedeamm= " & C_Sede
                    stringasql = stringasql & vbCrLf & "   )"
                Else
                    stringasql = stringasql & vbCrLf & " and ("
                    stringasql = stringasql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        stringasql = stringasql & vbCrLf & "  Or "
                        stringasql = stringasql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    stringasql = stringasql & vbCrLf & "   )"
                End If

            End If
        End If

        If Escluso = True Then
            ' The returned text is appended with no connector added here, so it must begin with
            ' its own "and".
            stringasql = stringasql & (StampaRicevuta.ESoloLocoRifatta(C_Sede))
        End If

        ' With Check3, only transactions that also have a line on the opening account, with the
        ' same number and site, are kept. Otherwise, transactions touching either closing account
        ' are left out.
        If Check3 = 1 Then
            'elenco delle transazioni che hanno conto= al conto ApertureEsercizio

            'apro l'and
            stringasql = stringasql & vbCrLf & " and ( EXISTS"
            stringasql = stringasql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            stringasql = stringasql & vbCrLf & "  WHERE"
            stringasql = stringasql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            stringasql = stringasql & vbCrLf & " and B.idsede =  P.idsede"
            stringasql = stringasql & vbCrLf & " and ("
            stringasql = stringasql & vbCrLf & " b.idconto = " & Id_contoApertura()
            stringasql = stringasql & vbCrLf & " )))  "
        Else
            ' Closing entries are excluded so that a period that ends in closed books still shows
            ' the balances built before the closing entries.
            stringasql = stringasql & vbCrLf & " and (NOT EXISTS"
            stringasql = stringasql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            stringasql = stringasql & vbCrLf & "  WHERE"
            stringasql = stringasql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            stringasql = stringasql & vbCrLf & " and B.idsede =  P.idsede"
            stringasql = stringasql & vbCrLf & " and ("
            stringasql = stringasql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            stringasql = stringasql & vbCrLf & " or"
            stringasql = stringasql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            stringasql = stringasql & vbCrLf & " )))  "
        End If


        ' The project filter goes with the Progetto output column and the Progetti.titolobreve
        ' grouping. The join to progetti is always present, so ledger lines without a matching
        ' project are never counted.
        If Not IsNothing.IsNt(C_Progetto) Then
            stringasql = stringasql & vbCrLf & " and ("
            stringasql = stringasql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            stringasql = stringasql & vbCrLf & "   )"
        End If


        ' Only projects linked to the module-level Id_Area in AreaBilProgetti are kept, matched
        ' through the project on the ledger line.
        If Not IsNothing.IsNt(Id_Area) Then
            stringasql = stringasql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "

            stringasql = stringasql & vbCrLf & " where IdAreaBil =" & Id_Area
            stringasql = stringasql & vbCrLf & " and  "
            stringasql = stringasql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            stringasql = stringasql & vbCrLf & "  ) "
        End If

        ' LIKE is used with the escaped donor text, so % and _ typed into C_Donor act as
        ' wildcards.
        If Not IsNothing.IsNt(C_Donor) Then
            'apro l'and
            stringasql = stringasql & vbCrLf & " and ( EXISTS"
            stringasql = stringasql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            stringasql = stringasql & vbCrLf & "    WHERE"
            stringasql = stringasql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            stringasql = stringasql & vbCrLf & "       and ("
            stringasql = stringasql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            stringasql = stringasql & vbCrLf & "   )))  "
        End If


        ' Every non-aggregated output column must be grouped on, so the currency and project
        ' groupings below follow the same flags as their columns.
        stringasql = stringasql & vbCrLf & " GROUP BY "
        stringasql = stringasql & vbCrLf & " C.Nomesocietà, "
        stringasql = stringasql & vbCrLf & " conti.IdMastro, conti.idgruppi, GruppiCogeRiclCee.Conto ,"
        stringasql = stringasql & vbCrLf & " C.Città, "
        stringasql = stringasql & vbCrLf & " stati.DescStato"

        If ValSN Then stringasql = stringasql & vbCrLf & ", valute.Descrizione "

        If Not IsNothing.IsNt(C_Progetto) Then stringasql = stringasql & vbCrLf & ", Progetti.titolobreve "


        ' Contacts whose euro movements cancel to zero are dropped. With ValSN, a currency row
        ' with a zero euro sum is dropped even if its currency balance is not zero.
        stringasql = stringasql & vbCrLf & " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        ' UNION also removes identical rows. The two halves never collide because their Tipo
        ' values differ.
        stringasql = stringasql & vbCrLf & " UNION SELECT   "
        stringasql = stringasql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        stringasql = stringasql & vbCrLf & "'" & DataIni & "' as Inizio , "
        stringasql = stringasql & vbCrLf & "'" & DataFin & "' as Fine , "
        stringasql = stringasql & vbCrLf & "'Crediti' as Tipo , "
        stringasql = stringasql & vbCrLf & " conti.IdMastro, conti.idgruppi, GruppiCogeRiclCee.Conto ,"
        stringasql = stringasql & vbCrLf & " C.Nomesocietà, "
        stringasql = stringasql & vbCrLf & " C.Città, "
        stringasql = stringasql & vbCrLf & " stati.DescStato, "
        If ValSN Then
            stringasql = stringasql & vbCrLf & " valute.Descrizione as Curr, "
            stringasql = stringasql & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As SaldoV, "

        End If

        stringasql = stringasql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        If Not IsNothing.IsNt(C_Progetto) Then stringasql = stringasql & vbCrLf & ", Progetti.titolobreve AS Progetto "

        If Not IsNothing.IsNt(C_Sede) Then stringasql = stringasql & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNothing.IsNt(C_Donor) Then stringasql = stringasql & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNothing.IsNt(C_Stato) Then stringasql = stringasql & vbCrLf & ", " & C_Stato & " as IdStato"


        If Not IsNothing.IsNt(Id_Area) Then stringasql = stringasql & vbCrLf & ", " & Id_Area & " as idAreaBil"


        stringasql = stringasql & vbCrLf & " FROM "
        stringasql = stringasql & vbCrLf & "        Stati "
        stringasql = stringasql & vbCrLf & "        INNER JOIN Contatti C on Stati.idstato = C.Idstato "
        stringasql = stringasql & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  C.IdContatto =  P.IDContatto "
        stringasql = stringasql & vbCrLf & "        INNER JOIN  progetti ON progetti.id =  P.IDprogettorendiconto "
        stringasql = stringasql & vbCrLf & "        Inner Join tipoanagrafica ON C.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica "
        stringasql = stringasql & vbCrLf & "        INNER JOIN conti ON tipoanagrafica.IDConto = conti.IdConto"
        stringasql = stringasql & vbCrLf & "        INNER JOIN GruppiCogeRiclCee ON conti.IdMastro = GruppiCogeRiclCee.IDMacroContiCoge AND conti.idgruppi = GruppiCogeRiclCee.IdCodice"
        If ValSN Then
            stringasql = stringasql & vbCrLf & "        INNER JOIN  valute ON   P.IdValuta = valute.Id"

        End If

        stringasql = stringasql & vbCrLf & " WHERE "

        ' This is the Crediti half, built the same way as the Debiti half but for IdMastro 2. Any
        ' change to one half has to be mirrored in the other.
        stringasql = stringasql & vbCrLf & "    (  Conti.IdMastro=2 ) and "
        stringasql = stringasql & vbCrLf & " P.DataTransazione Between "
        stringasql = stringasql & StringaData(DataIni)
        stringasql = stringasql & vbCrLf & " And "
        stringasql = stringasql & StringaData(DataFin)
        ' The state and site rules are the same as in the Debiti half, so both halves cover the
        ' same sites.
        If Not IsNothing.IsNt(C_Stato) Then
            If Check7 = 0 And Escluso = False Then
                'usa sedeammin. competenza come filtro ma  enon  facendo distinzione  fra locali o no e altri solo amm.
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    stringasql = stringasql & vbCrLf & " and "
                    stringasql = stringasql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    stringasql = stringasql & vbCrLf & " and "
                    stringasql = stringasql & vbCrLf & StringaUtile
                End If
            End If
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                If Escluso = True Or Check7 = 1 Then
                    stringasql = stringasql & vbCrLf & " and ("
                    stringasql = stringasql & vbCrLf & " P.idsedeamm= " & C_Sede
                    stringasql = stringasql & vbCrLf & "   )"
                Else
                    stringasql = stringasql & vbCrLf & " and ("
                    stringasql = stringasql & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        stringasql = stringasql & vbCrLf & "  Or "
                        stringasql = stringasql & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    stringasql = stringasql & vbCrLf & "   )"
                End If
            End If
        End If

        ' This is the same direct append as in the Debiti half, and it must also supply its own
        ' connector.
        If Escluso = True Then
            stringasql = stringasql & (StampaRicevuta.ESoloLocoRifatta(C_Sede))
        End If

        ' The opening and closing transaction selection is repeated here so that debits and
        ' credits cover the same set of transactions.
        If Check3 = 1 Then
            'elenco delle transazioni che hanno conto= al conto ApertureEsercizio

            'apro l'and
            stringasql = stringasql & vbCrLf & " and ( EXISTS"
            stringasql = stringasql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            stringasql = stringasql & vbCrLf & "  WHERE"
            stringasql = stringasql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            stringasql = stringasql & vbCrLf & " and B.idsede =  P.idsede"
            stringasql = stringasql & vbCrLf & " and ("
            stringasql = stringasql & vbCrLf & " b.idconto = " & Id_contoApertura()
            stringasql = stringasql & vbCrLf & " )))  "
        Else
            stringasql = stringasql & vbCrLf & " and (NOT EXISTS"
            stringasql = stringasql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            stringasql = stringasql & vbCrLf & "  WHERE"
            stringasql = stringasql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            stringasql = stringasql & vbCrLf & " and B.idsede =  P.idsede"
            stringasql = stringasql & vbCrLf & " and ("
            stringasql = stringasql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            stringasql = stringasql & vbCrLf & " or"
            stringasql = stringasql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            stringasql = stringasql & vbCrLf & " )))  "
        End If


        ' The project, area and donor filters below repeat the Debiti half in the same order.
        If Not IsNothing.IsNt(C_Progetto) Then
            stringasql = stringasql & vbCrLf & " and ("
            stringasql = stringasql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            stringasql = stringasql & vbCrLf & "   )"
        End If


        If Not IsNothing.IsNt(Id_Area) Then
            stringasql = stringasql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "

            stringasql = stringasql & vbCrLf & " where IdAreaBil =" & Id_Area
            stringasql = stringasql & vbCrLf & " and  "
            stringasql = stringasql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            stringasql = stringasql & vbCrLf & "  ) "
        End If

        If Not IsNothing.IsNt(C_Donor) Then
            'apro l'and
            stringasql = stringasql & vbCrLf & " and ( EXISTS"
            stringasql = stringasql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            stringasql = stringasql & vbCrLf & "    WHERE"
            stringasql = stringasql & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            stringasql = stringasql & vbCrLf & "       and ("
            stringasql = stringasql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            stringasql = stringasql & vbCrLf & "   )))  "
        End If


        ' The grouping is listed in a different order from the Debiti half, but that does not
        ' change the result. Only the set of grouped columns has to match the selected columns.
        stringasql = stringasql & vbCrLf & " GROUP BY "
        stringasql = stringasql & vbCrLf & " conti.IdMastro, conti.idgruppi, GruppiCogeRiclCee.Conto ,"
        stringasql = stringasql & vbCrLf & " C.Nomesocietà, "
        stringasql = stringasql & vbCrLf & " C.Città, "
        stringasql = stringasql & vbCrLf & " stati.DescStato"

        If ValSN Then stringasql = stringasql & vbCrLf & ", valute.Descrizione "


        If Not IsNothing.IsNt(C_Progetto) Then stringasql = stringasql & vbCrLf & ", Progetti.titolobreve  "

        ' As in the other half, zero euro balances are filtered out after grouping.
        stringasql = stringasql & vbCrLf & " having Sum(eurodepositi-EuroPrelievi) <> 0 "

        ' This closes the parenthesis opened after "Create view EstrazioneBilancioDC as", wrapping
        ' the whole UNION.
        stringasql = stringasql & vbCrLf & " ) "


        On Error GoTo errHandler
        ' The whole CREATE VIEW text is sent as one command.
        EseguiSqlComm(stringasql)
        ' The links are refreshed after the view is recreated, so the newly defined view becomes
        ' readable through them.
        CollegaTabelleLinked.RefreshLinks()
        Exit Sub

' The error message is shown, then execution resumes at the statement after the one that failed.
' If the create fails, the links are still refreshed and the method returns normally.
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
