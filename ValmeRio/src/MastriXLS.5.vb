' Builds SQL for ledger balance reports from the shared filter and grouping settings held in
' VariabiliComuni. Elabora_Saldi_Mastri assembles an aggregated query over the ledger table,
' recreates the SaldiMastri view from it and opens that view into the shared recordset rrcd1.
' F_StrAperturaCurr returns a UNION fragment that adds opening-balance rows to another query. Both
' read the same settings and both may rewrite them. The account range is normalised in place, and
' F_StrAperturaCurr sets NomeContabilità, which Elabora_Saldi_Mastri then uses as the ledger table
' unless it is empty.
Imports ADODB

Partial Module MastriXLS
    ''' <summary>
    ''' Totals deposits and withdrawals, as amounts and in euro, per balance-sheet macro, nature,
    ''' group and contact company name between DateStart and DateEnd. The totals can be split
    ''' further by currency, project, competence site and administrative site. Each Raggruppa
    ''' setting adds a select column, its join and the matching GROUP BY entry. When a setting is
    ''' unset, a constant placeholder keeps the column name present, so the view always has the same
    ''' columns. The dates are only read.
    ''' </summary>
    Public Sub Elabora_Saldi_Mastri(ByRef DateStart As Date, ByRef DateEnd As Date, ByRef Excl As Boolean)

        ' in base alle date carica i saldi relativi al bilancio nei contiMastri
        If IsNothing.IsNt(VariabiliComuni.NomeContabilità) Then VariabiliComuni.NomeContabilità = "Partitadoppia"
        ' TOP 100 PERCENT is what lets SQL Server accept the ORDER BY clause added below once this
        ' text becomes the body of a view.
        Ssql = "SELECT   TOP 100 PERCENT "
        Ssql = Ssql & vbCrLf & " OrdineBilancio.Macro, "
        Ssql = Ssql & vbCrLf & " OrdineBilancio.Natura, "
        Ssql = Ssql & vbCrLf & " GruppiCoGe.idgruppi,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Category,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Number, "
        Ssql = Ssql & vbCrLf & " gruppicoge.Number1, "

        Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Gruppi, "
        Ssql = Ssql & vbCrLf & " gruppicoge.Sottogruppi,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Dettagli"
        Ssql = Ssql & vbCrLf & ",Contatti.nomesocietà, "
        ' Currency is selected as a real column only when grouping by currency; otherwise an empty
        ' literal stands in so the column set stays fixed.
        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & " Valute.Descrizione, "
        Else
            Ssql = Ssql & vbCrLf & "'' as Descrizione, "
        End If
        Ssql = Ssql & vbCrLf & " Sum(P.ImportoDepositi) AS [Sum Of ImportoDepositi],"
        Ssql = Ssql & vbCrLf & " Sum(P.ImportoPrelievi) AS [Sum Of ImportoPrelievi],"
        Ssql = Ssql & vbCrLf & " Sum(P.EuroDepositi) AS [Sum Of EuroDepositi],"
        Ssql = Ssql & vbCrLf & " Sum(P.EuroPrelievi) AS [Sum Of EuroPrelievi],"
        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) Then
            Ssql = Ssql & vbCrLf & " progetti.TitoloBreve,"
            Ssql = Ssql & vbCrLf & "  F.Finanziatore,"
        Else
            Ssql = Ssql & vbCrLf & " '' as TitoloBreve, '' As Finanziatore, "
        End If

        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & " elencosedi.Città ,"
        Else
            Ssql = Ssql & vbCrLf & " '' as Città, "
        End If
        ' The project id is exposed when grouping by project or filtering on one project, and the
        ' GROUP BY below uses the same condition, so the two must change together.
        If Not (IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto)) Or Not (IsNothing.IsNt(VariabiliComuni.Id_Progetto)) Then
            Ssql = Ssql & vbCrLf & " P.Idprogettorendiconto as Idprogettorendiconto, "
        Else
            Ssql = Ssql & vbCrLf & " 0 as Idprogettorendiconto, "
        End If

        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & " P.Idsedecompetenza "
        Else
            Ssql = Ssql & vbCrLf & " 0 as idsedecompetenza "
        End If


        ' B is the alias of a second elencosedi join, on the administrative site; it is joined,
        ' selected and grouped under this same condition, so all three places must change
        ' together.
        If Not (IsNothing.IsNt(VariabiliComuni.Id_SedeAmm)) Or Not (IsNothing.IsNt(VariabiliComuni.RaggruppaSedeAmm)) Then
            Ssql = Ssql & vbCrLf & " , B.città as SedeAmministrativa"
        Else
            Ssql = Ssql & vbCrLf & " , ' ' as SedeAmministrativa"
        End If

        Ssql = Ssql & vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & "gruppicoge "
        ' P is the ledger table named by NomeContabilità; all amounts, dates and ids used in the
        ' filters come from it.
        Ssql = Ssql & vbCrLf & "INNER JOIN " & VariabiliComuni.NomeContabilità & " AS P"
        Ssql = Ssql & vbCrLf & " ON gruppicoge.IDGruppo = P.idgruppo "
        ' The left join keeps ledger rows with no contact; they group under a null company name.
        Ssql = Ssql & vbCrLf & "left JOIN contatti"
        Ssql = Ssql & vbCrLf & " ON contatti.IDcontatto = P.idcontatto "
        Ssql = Ssql & vbCrLf & "INNER JOIN OrdineBilancio "
        Ssql = Ssql & vbCrLf & " ON GruppiCoGe.IDMacro = OrdineBilancio.idMacroConto"

        If Not (IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto)) Or Not (IsNothing.IsNt(VariabiliComuni.Id_Progetto)) Then
            Ssql = Ssql & vbCrLf & " left JOIN progetti "
            Ssql = Ssql & vbCrLf & " ON P.idprogettorendiconto = progetti.ID "
            Ssql = Ssql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        End If

        ' The site join also happens when only Id_sede is set, though Città is then neither
        ' selected nor grouped.
        If Not (IsNothing.IsNt(VariabiliComuni.RaggruppaSede)) Or Not (IsNothing.IsNt(VariabiliComuni.Id_sede)) Then
            Ssql = Ssql & vbCrLf & "left JOIN elencosedi "
            Ssql = Ssql & vbCrLf & " ON P.IdSedeCompetenza = elencosedi.IdSede"
        End If
        If Not (IsNothing.IsNt(VariabiliComuni.Id_SedeAmm)) Or Not (IsNothing.IsNt(VariabiliComuni.RaggruppaSedeAmm)) Then
            Ssql = Ssql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        End If
        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & "left JOIN valute"
            Ssql = Ssql & vbCrLf & " ON P.IDValuta = valute.id "
        End If
        Ssql = Ssql & vbCrLf & " WHERE"
        ' StringaData turns each bound into a date literal; BETWEEN includes both bounds, so
        ' postings dated exactly DateStart or DateEnd are counted.
        Ssql = Ssql & vbCrLf & "(P.DataTransazione BETWEEN " & StringaData(DateStart)
        Ssql = Ssql & vbCrLf & "  AND " & StringaData(DateEnd)
        Ssql = Ssql & vbCrLf & ")"
        ' An account range needs only a start: a missing end becomes the start, giving a single
        ' account. Reversed bounds are swapped through Stringa so BETWEEN gets the lower one
        ' first; for example, start 30 and end 10 become 10 to 30. The swap rewrites the shared
        ' settings, so callers see the corrected range.
        If Not IsNothing.IsNt(VariabiliComuni.ContoInizio) Then
            If IsNothing.IsNt(VariabiliComuni.ContoFine) Then VariabiliComuni.ContoFine = VariabiliComuni.ContoInizio
            Stringa = VariabiliComuni.ContoInizio
            If VariabiliComuni.ContoInizio > VariabiliComuni.ContoFine Then
                VariabiliComuni.ContoInizio = VariabiliComuni.ContoFine
                VariabiliComuni.ContoFine = Stringa
            End If

            Ssql = Ssql & vbCrLf & " AND "
            ' Single quotes are doubled so the account codes stay inside the N'' Unicode literals;
            ' the range is compared on BudgetItem text.
            Ssql = Ssql & vbCrLf & "(gruppicoge.BudgetItem BETWEEN N'" & Replace(VariabiliComuni.ContoInizio, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " AND N'" & Replace(VariabiliComuni.ContoFine, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " ) "

        End If

        If Not IsNothing.IsNt(VariabiliComuni.Id_Progetto) Then

            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & "(P.Idprogettorendiconto = " & VariabiliComuni.Id_Progetto
            Ssql = Ssql & vbCrLf & ") "
        End If
        ' A site filter matches a posting whose competence site or administrative site equals
        ' Id_sede.
        If Not IsNothing.IsNt(VariabiliComuni.Id_sede) Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & "(P.IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & VariabiliComuni.Id_sede
            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " P.idsedeamm= " & VariabiliComuni.Id_sede
            Ssql = Ssql & vbCrLf & "   )"
        End If

        If Not IsNothing.IsNt(VariabiliComuni.Id_SedeAmm) Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & "(P.IdSedeamm = "
            Ssql = Ssql & vbCrLf & VariabiliComuni.Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"
        End If
        ' With Excl set, every line of a transaction is left out when any line with the same
        ' transaction number and site posts to one of the two closing accounts returned by
        ' Funzioni_leggi_conto_fornitori. Closing entries therefore do not enter the balances.
        ' Inside the subquery, B names the ledger again and hides the outer B.
        If Excl Then
            Ssql = Ssql & vbCrLf & " and (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B  "
            Ssql = Ssql & vbCrLf & "  WHERE"
            Ssql = Ssql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Ssql = Ssql & vbCrLf & " and B.idsede = P.idsede"
            Ssql = Ssql & vbCrLf & " and ("
            Ssql = Ssql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " )))"

        End If
        ' GROUP BY repeats the fixed select columns, then adds each optional column under the same
        ' condition that selected it; a mismatch would make the view fail to create.
        Ssql = Ssql & vbCrLf & " group by "
        Ssql = Ssql & vbCrLf & " OrdineBilancio.Macro, "
        Ssql = Ssql & vbCrLf & " OrdineBilancio.Natura, "
        Ssql = Ssql & vbCrLf & " GruppiCoGe.idgruppi,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Category,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Number, "
        Ssql = Ssql & vbCrLf & " gruppicoge.Number1, "

        Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Gruppi, "
        Ssql = Ssql & vbCrLf & " gruppicoge.Sottogruppi,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Dettagli "
        Ssql = Ssql & vbCrLf & ", contatti.nomesocietà "
        If Not (IsNothing.IsNt(VariabiliComuni.Id_SedeAmm)) Or Not (IsNothing.IsNt(VariabiliComuni.RaggruppaSedeAmm)) Then
            Ssql = Ssql & vbCrLf & " , B.città"
        End If
        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & ",  Valute.Descrizione "
        End If
        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) Then
            Ssql = Ssql & vbCrLf & ", progetti.TitoloBreve"
            Ssql = Ssql & vbCrLf & ",  F.Finanziatore"
        End If
        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & ", elencosedi.Città"
        End If
        If Not (IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto)) Or Not (IsNothing.IsNt(VariabiliComuni.Id_Progetto)) Then
            Ssql = Ssql & vbCrLf & ", P.Idprogettorendiconto "
        End If

        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & ", P.Idsedecompetenza  "
        End If


        ' ORDER BY always starts with macro and nature, and the tests below pick one tail for each
        ' of the eight on/off combinations of grouping by site, project and currency. Each tail
        ' starts with BudgetItem, then adds the site id, project title and currency in that order
        ' when they are grouped. For example, site and currency without project order by
        ' BudgetItem, P.Idsedecompetenza, Valute.descrizione.
        Ssql = Ssql & vbCrLf & " ORDER BY "
        Ssql = Ssql & vbCrLf & " OrdineBilancio.Macro, "
        Ssql = Ssql & vbCrLf & " OrdineBilancio.Natura, "


        ' This test matches only when none of the three groupings is set; every nested test below
        ' then fails, so the tail is just BudgetItem.
        If IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) And IsNothing.IsNt(VariabiliComuni.RaggruppaSede) And IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then

            Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem"
        End If

        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaSede) And IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) And IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then

            Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,  "
            Ssql = Ssql & vbCrLf & " P.Idsedecompetenza"
        Else
            If Not IsNothing.IsNt(VariabiliComuni.RaggruppaSede) And Not IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) And IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then

                Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,  "
                Ssql = Ssql & vbCrLf & " P.Idsedecompetenza, "
                Ssql = Ssql & vbCrLf & " progetti.TitoloBreve"

            Else
                If Not IsNothing.IsNt(VariabiliComuni.RaggruppaSede) And Not IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) And Not IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then

                    Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,"
                    Ssql = Ssql & vbCrLf & " P.Idsedecompetenza, "
                    Ssql = Ssql & vbCrLf & " progetti.TitoloBreve,"
                    Ssql = Ssql & vbCrLf & " Valute.descrizione"
                Else
                    If IsNothing.IsNt(VariabiliComuni.RaggruppaSede) And Not IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) And Not IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then

                        Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,"
                        Ssql = Ssql & vbCrLf & " progetti.TitoloBreve,"
                        Ssql = Ssql & vbCrLf & " Valute.descrizione "
                    Else
                        If Not IsNothing.IsNt(VariabiliComuni.RaggruppaSede) And IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) And Not IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then

                            Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,"
                            Ssql = Ssql & vbCrLf & " P.Idsedecompetenza, "
                            Ssql = Ssql & vbCrLf & " Valute.descrizione"

                        Else
                            If IsNothing.IsNt(VariabiliComuni.RaggruppaSede) And IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) And Not IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then

                                Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,"
                                Ssql = Ssql & vbCrLf & " Valute.descrizione "
                            Else
                                If IsNothing.IsNt(VariabiliComuni.RaggruppaSede) And Not IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) And IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) Then

                                    Ssql = Ssql & vbCrLf & " gruppicoge.BudgetItem,"
                                    Ssql = Ssql & vbCrLf & " progetti.TitoloBreve "
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The old view is dropped with errors ignored, so a first run, when SaldiMastri does not
        ' exist yet, still goes on to create it.
        On Error Resume Next
        Stringa = "Drop view SaldiMastri "
        EseguiSqlComm(Stringa)
        ' A failure creating the view jumps to End_Sub, which shows the error and calls Close_rrcd
        ' instead of opening the recordset.
        On Error GoTo End_Sub
        Stringa = "create view SaldiMastri as (      " & Ssql & ")"
        cn.Execute(Stringa)
        ' Error trapping is turned off before opening, so a failure in Open reaches the caller
        ' rather than the handler.
        On Error GoTo 0

        ' The shared recordset rrcd1 is opened on the view with a keyset cursor and pessimistic
        ' locking, and the balances are read from it.
        rrcd1.Open("Select * from SaldiMastri", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Exit Sub keeps the normal path from running into the error handler.
        Exit Sub
        End_Sub:
        MsgBox(Err.Description)
        Close_rrcd()
    End Sub
    ''' <summary>
    ''' Returns, without running it, a UNION fragment of opening-balance postings dated exactly
    ''' DateStart that have no contact and belong to a transaction holding a line on the opening
    ''' account. UNION matches columns by position, so their count and order must line up with the
    ''' query this fragment is appended to. DateEnd is not read. It also picks the ledger table,
    ''' PN_loco when Escluso is set and Partitadoppia otherwise, and leaves that choice in
    ''' NomeContabilità.
    ''' </summary>
    Private Function F_StrAperturaCurr(ByRef DateStart As Date, ByRef DateEnd As Date) As String
        If VariabiliComuni.Escluso Then
            VariabiliComuni.NomeContabilità = "PN_loco"
        Else
            VariabiliComuni.NomeContabilità = "Partitadoppia"
        End If
        F_StrAperturaCurr = ""
        aSql1 = " UNION SELECT  "
        aSql1 = aSql1 & vbCrLf & " gruppicoge.Category"
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.Gruppi "
        ' Number is the first Mastro_lungo()+Conto_lungo()+1 characters of BudgetItem; with
        ' lengths 2 and 3 that is Left(BudgetItem, 6). The same expression is repeated in GROUP
        ' BY.
        aSql1 = aSql1 & vbCrLf & ",  Left(gruppicoge.BudgetItem," & (Mastro_lungo() + Conto_lungo() + 1) & ")  As Number"
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.Sottogruppi"
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.BudgetItem "
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.Dettagli "
        aSql1 = aSql1 & vbCrLf & ",  P.DataTransazione "
        aSql1 = aSql1 & vbCrLf & ",  P.DataFattura"
        aSql1 = aSql1 & vbCrLf & ",  P.DataReport "
        ' The label is the group's smallest transaction number cast to char, which SQL Server pads
        ' to 30 characters, followed by a space and the city of the posting's site. Città sits
        ' outside the aggregate, so it must also be grouped.
        aSql1 = aSql1 & vbCrLf & ",  Cast(Min(P.NumeroTransazione) as Char) +' ' + elencosedi.Città As NumeroTransazione"
        ' Min picks one description to stand for all the postings merged into the group.
        aSql1 = aSql1 & vbCrLf & ",  Min(P.Description) "
        aSql1 = aSql1 & vbCrLf & ",  '' "
        aSql1 = aSql1 & vbCrLf & ",  Valute.Descrizione "
        aSql1 = aSql1 & vbCrLf & ",  Sum(P.ImportoDepositi)"
        aSql1 = aSql1 & vbCrLf & ",  Sum(P.ImportoPrelievi)"
        aSql1 = aSql1 & vbCrLf & ",  Sum(P.DareBLoco)"
        aSql1 = aSql1 & vbCrLf & ",  Sum(P.AvereBLoco) "
        ' AmountEuro is the group's signed net, the sum of DareBLoco minus AvereBLoco; for
        ' example, 100 and 0 give 100, and 0 and 40 give -40.
        aSql1 = aSql1 & vbCrLf & ",  Sum(P.DareBLoco-P.AvereBLoco) As AmountEuro "
        aSql1 = aSql1 & vbCrLf & ",  '' , ''"
        aSql1 = aSql1 & vbCrLf & ",  Conti.ContoReport"
        aSql1 = aSql1 & vbCrLf & ",  Conti.NomeConto "
        aSql1 = aSql1 & vbCrLf & ",  P.Badge "
        aSql1 = aSql1 & vbCrLf & ",  '' "
        aSql1 = aSql1 & vbCrLf & ",  '' "
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.idgruppi"
        aSql1 = aSql1 & vbCrLf & " FROM "
        aSql1 = aSql1 & vbCrLf & " gruppicoge "
        ' Valute and Conti are inner joins, so postings without a matching currency or account are
        ' not returned; projects and sites are left joins.
        aSql1 = aSql1 & vbCrLf & " INNER JOIN " & VariabiliComuni.NomeContabilità & " AS P " & " ON " & " gruppicoge.IDGruppo = P.idgruppo "
        aSql1 = aSql1 & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        aSql1 = aSql1 & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        aSql1 = aSql1 & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        aSql1 = aSql1 & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        aSql1 = aSql1 & vbCrLf & " WHERE"
        ' Only postings dated exactly DateStart count, and only those whose contact is null or 0.
        aSql1 = aSql1 & vbCrLf & " (P.DataTransazione = " & StringaData(DateStart) & ")"
        aSql1 = aSql1 & vbCrLf & " AND "
        aSql1 = aSql1 & vbCrLf & " (P.idcontatto is null"
        aSql1 = aSql1 & vbCrLf & " or "
        aSql1 = aSql1 & vbCrLf & " P.idcontatto =0)"
        ' Same range normalisation as in Elabora_Saldi_Mastri, so whichever routine runs first may
        ' be the one that swaps the shared bounds.
        If Not IsNothing.IsNt(VariabiliComuni.ContoInizio) Then


            If IsNothing.IsNt(VariabiliComuni.ContoFine) Then VariabiliComuni.ContoFine = VariabiliComuni.ContoInizio


            Stringa = VariabiliComuni.ContoInizio
            If VariabiliComuni.ContoInizio > VariabiliComuni.ContoFine Then
                VariabiliComuni.ContoInizio = VariabiliComuni.ContoFine
                VariabiliComuni.ContoFine = Stringa
            End If


            aSql1 = aSql1 & vbCrLf & " AND "

            aSql1 = aSql1 & vbCrLf & " (gruppicoge.BudgetItem BETWEEN N'" & Replace(VariabiliComuni.ContoInizio, "'", "''") & "'"
            aSql1 = aSql1 & vbCrLf & " AND N'" & Replace(VariabiliComuni.ContoFine, "'", "''") & "'"
            aSql1 = aSql1 & vbCrLf & " ) "
        End If
        If Not IsNothing.IsNt(VariabiliComuni.Id_Progetto) Then
            aSql1 = aSql1 & vbCrLf & " AND "
            aSql1 = aSql1 & vbCrLf & " (P.Idprogettorendiconto = " & vbCrLf & VariabiliComuni.Id_Progetto
            aSql1 = aSql1 & vbCrLf & ") "
        End If

        ' With Escluso and a site, a posting is kept when its administrative site is Id_sede, or
        ' when its competence site is Id_sede and its administrative site is not 1. For Id_sede 4,
        ' competence 4 with administrative 1 is dropped, while competence 4 with administrative 2
        ' and competence 7 with administrative 4 are kept. Without Escluso, a match on either site
        ' is enough.
        If Not IsNothing.IsNt(VariabiliComuni.Id_sede) And VariabiliComuni.Escluso Then
            aSql1 = aSql1 & vbCrLf & " and ("
            aSql1 = aSql1 & vbCrLf & " (P.idsedecompetenza= " & VariabiliComuni.Id_sede & " and not p.idsedeamm = 1)"
            aSql1 = aSql1 & vbCrLf & "  Or  ( P.idsedeamm= " & VariabiliComuni.Id_sede & ")"
            aSql1 = aSql1 & vbCrLf & "   )"
        Else
            If Not IsNothing.IsNt(VariabiliComuni.Id_sede) Then
                aSql1 = aSql1 & vbCrLf & " AND"
                aSql1 = aSql1 & vbCrLf & " (P.IdSedeCompetenza = " & VariabiliComuni.Id_sede & " OR  P.idsedeamm= " & VariabiliComuni.Id_sede & "   )"

            End If
        End If

        If Not IsNothing.IsNt(VariabiliComuni.Id_SedeAmm) Then
            aSql1 = aSql1 & vbCrLf & " AND"
            aSql1 = aSql1 & vbCrLf & " (P.IdSedeamm = "
            aSql1 = aSql1 & vbCrLf & VariabiliComuni.Id_SedeAmm
            aSql1 = aSql1 & vbCrLf & ")"
        End If

        ' Unlike the balance query, this fragment can also be limited to one currency.
        If Not IsNothing.IsNt(VariabiliComuni.Id_Valuta) Then
            aSql1 = aSql1 & vbCrLf & " AND"
            aSql1 = aSql1 & vbCrLf & " (P.IdValuta = "
            aSql1 = aSql1 & vbCrLf & VariabiliComuni.Id_Valuta
            aSql1 = aSql1 & vbCrLf & ")"
        End If
        ' Keeps only postings whose transaction, at the same site, has a line on the account
        ' returned by Id_contoApertura. The closing parentheses end this test, the subquery and
        ' the outer condition together.
        aSql1 = aSql1 & vbCrLf & " AND "
        aSql1 = aSql1 & vbCrLf & " ( EXISTS"
        aSql1 = aSql1 & vbCrLf & " (SELECT idconto FROM  " & VariabiliComuni.NomeContabilità & " AS B "
        aSql1 = aSql1 & vbCrLf & "  WHERE"
        aSql1 = aSql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        aSql1 = aSql1 & vbCrLf & " and B.idsede = P.idsede)"
        aSql1 = aSql1 & vbCrLf & " and ("
        aSql1 = aSql1 & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
        aSql1 = aSql1 & ")))  "
        ' GROUP BY lists every non-aggregated column above, including the Number expression and
        ' Città, so postings sharing item, date, site, currency, account and badge merge into one
        ' row.
        aSql1 = aSql1 & vbCrLf & " GROUP BY "
        aSql1 = aSql1 & vbCrLf & " gruppicoge.Category"
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.Gruppi "
        aSql1 = aSql1 & vbCrLf & ",  Left(gruppicoge.BudgetItem," & (Mastro_lungo() + Conto_lungo() + 1) & ")"
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.Sottogruppi"
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.BudgetItem "
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.Dettagli "
        aSql1 = aSql1 & vbCrLf & ",  elencosedi.Città "
        aSql1 = aSql1 & vbCrLf & ",  P.DataTransazione "
        aSql1 = aSql1 & vbCrLf & ",  P.DataFattura"
        aSql1 = aSql1 & vbCrLf & ",  P.DataReport "
        aSql1 = aSql1 & vbCrLf & ",  Valute.Descrizione "
        aSql1 = aSql1 & vbCrLf & ",  Conti.ContoReport"
        aSql1 = aSql1 & vbCrLf & ",  Conti.NomeConto "
        aSql1 = aSql1 & vbCrLf & ",  P.Badge "
        aSql1 = aSql1 & vbCrLf & ",  gruppicoge.idgruppi"
        F_StrAperturaCurr = aSql1
    End Function
End Module
