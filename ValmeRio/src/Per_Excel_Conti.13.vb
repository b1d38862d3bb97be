' Builds, but does not run, the SQL text for a ledger-detail report on the accounting table named
' in NomeContabilità. The query lists each transaction between the start and end dates, with its
' account, group, project, office, currency, amounts and VAT data. The filters come from the
' module-level account range, project, office and currency values. When the opening date falls
' before the start date, a UNION ALL adds one summed opening-balance row per account grouping,
' covering the earlier period. Its 36 columns line up by position with the detail rows, so both
' row kinds share one result and one ordering.
Partial Module Per_Excel_Conti


#Region "StrMastri "

    Function F_StrMastriBI(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByRef Excl As Boolean) As String

        ' The table name is spliced into every column and join below, so an empty name would
        ' produce invalid SQL; this line gives it a default before any text is built.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' sql is shared module state; it is reset here so each call returns only its own query.
        sql = ""
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        ' The group key is the leading part of BudgetItem, sized from the two length settings plus
        ' one character. For example, lengths of 2 and 3 give Left(BudgetItem, 6). The
        ' carry-forward branch and its GROUP BY use the same expression, so the keys of both row
        ' kinds match.
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & (Mastro_lungo() + Conto_lungo() + 1) & ")  As Number"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".DataTransazione "
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".DataFattura"
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".DataReport "
        ' Char(8) pads the number with spaces to a fixed width. If the left join finds no office,
        ' Città is taken as empty, so the number is still shown.
        sql = sql & vbCrLf & ",  Cast(" & NomeContabilità & ".NumeroTransazione AS Char(8)) +' ' + ISNULL(elencosedi.Città, '') As NumeroTransazione"
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".Description "
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".Ref_Nr "
        sql = sql & vbCrLf & ",  Valute.Descrizione "

        sql = sql & vbCrLf & ",  " & NomeContabilità & ".ImportoDepositi"
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".ImportoPrelievi"
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".EuroDepositi"
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".EuroPrelievi "

        ' Each amount pair is also returned as one signed value (deposits minus withdrawals, debit
        ' minus credit), so the report needs no extra arithmetic.
        sql = sql & vbCrLf & ",  (" & NomeContabilità & ".EuroDepositi-" & NomeContabilità & ".EuroPrelievi) As AmountEuro "

        sql = sql & vbCrLf & ",  " & NomeContabilità & ".IsoValuta "
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".DareRendiconto"
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".AvereRendiconto "
        sql = sql & vbCrLf & ",  (" & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto) As AmountReport "
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".TassoCambio "
        ' Spunta is cast to Bit so this column has the same type as the literal 0 that fills the
        ' same position in the carry-forward rows.
        sql = sql & vbCrLf & ",  cast(" & NomeContabilità & ".Spunta as Bit) as Spunta "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  Conti.ContoReport"
        sql = sql & vbCrLf & ",  Conti.NomeConto "

        sql = sql & vbCrLf & ",  " & NomeContabilità & ".Badge "
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"

        sql = sql & vbCrLf & ",  " & NomeContabilità & ".SezIva"
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".TipoIva "
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".NumeroFattura"
        sql = sql & vbCrLf & ",  " & NomeContabilità & ".NumerofatturaAcquisto "
        sql = sql & vbCrLf & ", IvaTipoTrattamento.Descrizione"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Conti "
        ' Detail rows reach gruppicoge through the account's IdGruppoCoge, and project and
        ' currency are inner joins. A transaction with no matching project or currency is
        ' therefore left out of the detail rows.
        sql = sql & vbCrLf & " INNER JOIN gruppicoge " _
      & " ON gruppicoge.IDGruppo = Conti.IdGruppoCoge "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità _
    & " ON " & NomeContabilità & ".IDConto =Conti.idConto "
        sql = sql & vbCrLf & " INNER JOIN progetti " _
             & " ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
        ' Three aliases of elencosedi serve three roles: the transaction office (used in
        ' NumeroTransazione), the office of competence (C) and the administrative office (B). They
        ' are left joins, so a missing office gives NULL and keeps the row.
        sql = sql & vbCrLf & " left JOIN elencosedi " _
            & "ON " & NomeContabilità & ".IdSede = elencosedi.IdSede"


        sql = sql & vbCrLf & " left JOIN elencosedi C " _
         & "ON " & NomeContabilità & ".IdSedeCompetenza = C.IdSede"


        sql = sql & vbCrLf & " left JOIN elencosedi as B " _
            & "ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "

        sql = sql & vbCrLf & " INNER JOIN valute " _
            & "ON " & NomeContabilità & ".IDValuta = valute.id "

        sql = sql & vbCrLf & " LEFT JOIN IVATrattamento " _
    & "ON " & NomeContabilità & ".TraIva =IvaTrattamento.IdAutoNumber "

        sql = sql & vbCrLf & " LEFT JOIN IvaTipoTrattamento " _
            & "ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"

        sql = sql & vbCrLf & " WHERE"
        ' StringaData turns each date into the literal spliced into the SQL. BETWEEN includes both
        ' ends of the range.
        sql = sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione BETWEEN " & StringaData(DateStart)
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & StringaData(DateEnd) & ")"

        sql = sql & vbCrLf & " AND "
        ' Only postings with no contact are reported; a contact id of NULL and one of 0 are both
        ' treated as none.
        sql = sql & vbCrLf & " (" & NomeContabilità & ".idcontatto is null"
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idcontatto =0)"

        ' If only a start account is set, the end takes the same value, so the range is a single
        ' account. The swap ensures BETWEEN gets its bounds in order. It writes back to the
        ' module-level values, so later reads see the ordered pair.
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            If ContoInizio > ContoFine Then
                Dim ContoScambio = ContoInizio
                ContoInizio = ContoFine
                ContoFine = ContoScambio
            End If
            sql = sql & vbCrLf & " AND "
            ' Single quotes are doubled so an account code with a quote stays inside the N''
            ' Unicode literal.
            sql = sql _
        & vbCrLf & " (conti.contoreport BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'" _
        & vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'" _
        & vbCrLf & " ) "
        End If


        ' Project, office and currency ids are spliced in as raw numbers, and each filter is added
        ' only when its value is set.
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = "
            sql = sql & vbCrLf & Id_Progetto
            sql = sql & vbCrLf & ") "
        End If

        If IsNt(Id_Sede) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = "
            sql = sql & vbCrLf & Id_Sede
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeamm = "
            sql = sql & vbCrLf & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_Valuta) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdValuta = "
            sql = sql & vbCrLf & Id_Valuta
            sql = sql & vbCrLf & ")"
        End If

        ' DataComodo is ByRef, so the caller sees this change. An opening date later than the
        ' start is replaced with the value F_DataInizioContab derives from DateStart.
        If DataComodo > DateStart Then DataComodo = F_DataInizioContab(DateStart)

        ' When the opening date equals the start date, no earlier period exists, so only the
        ' detail rows are returned, ordered by account, group, item, date and number.
        If DateStart = DataComodo Then
            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & "  Conti.ContoReport"
            sql = sql & vbCrLf & ", gruppicoge.Category"
            sql = sql & vbCrLf & ",  gruppicoge.Number"
            sql = sql & vbCrLf & ",  BudgetItem"
            sql = sql & vbCrLf & ",  DataTransazione "
            sql = sql & vbCrLf & ",  NumeroTransazione"
        Else

            ' This second SELECT yields the opening-balance rows. Its column order copies the
            ' detail SELECT, because UNION ALL matches columns by position and not by name.
            sql = sql & vbCrLf & " union all SELECT  "
            sql = sql & vbCrLf & " gruppicoge.Category"
            sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
            sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & (Mastro_lungo() + Conto_lungo() + 1) & ")  As Number"
            sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
            sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
            sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
            ' The start date fills all three date columns, so opening-balance rows sort with the
            ' first dates of the period.
            sql = sql & vbCrLf & ", " & StringaData(DateStart)
            sql = sql & vbCrLf & ", " & StringaData(DateStart)
            sql = sql & vbCrLf & ", " & StringaData(DateStart)
            ' Placeholder text fills the number, description and reference columns. The
            ' description marks the row as carried forward from the previous period.
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & ", 'Riporto dal periodo precedente' "
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & ",  Valute.Descrizione "

            sql = sql & vbCrLf & ",  Sum(" & NomeContabilità & ".ImportoDepositi) "
            sql = sql & vbCrLf & ",  Sum(" & NomeContabilità & ".ImportoPrelievi)"
            sql = sql & vbCrLf & ",  Sum(" & NomeContabilità & ".EuroDepositi)"
            sql = sql & vbCrLf & ",  Sum(" & NomeContabilità & ".EuroPrelievi) "
            sql = sql & vbCrLf & ",  Sum(" & NomeContabilità & ".EuroDepositi-" & NomeContabilità & ".EuroPrelievi) "
            ' Currency code and exchange rate cannot be summed, so MAX and AVG each reduce them to
            ' one value per group.
            sql = sql & vbCrLf & ",  MAX(" & NomeContabilità & ".IsoValuta) "
            sql = sql & vbCrLf & ",  Sum(" & NomeContabilità & ".DareRendiconto)"
            sql = sql & vbCrLf & ",  SUM(" & NomeContabilità & ".AvereRendiconto) "
            sql = sql & vbCrLf & ",  Sum(" & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto) "
            sql = sql & vbCrLf & ",  AVG(" & NomeContabilità & ".TassoCambio)"
            ' The literal 0 fills the Spunta column; opening-balance rows are never ticked.
            sql = sql & vbCrLf & ", 0 "
            sql = sql & vbCrLf & ",  progetti.TitoloBreve"
            sql = sql & vbCrLf & ",  Conti.ContoReport"
            sql = sql & vbCrLf & ",  Conti.NomeConto "

            sql = sql & vbCrLf & ",  " & NomeContabilità & ".Badge "
            sql = sql & vbCrLf & ", C.Città "
            sql = sql & vbCrLf & ",   B.città as SedeAmministrativa"
            sql = sql & vbCrLf & ",  gruppicoge.idgruppi"

            ' The VAT section, type and invoice columns get neutral values, because a sum across
            ' many postings has no single invoice.
            sql = sql & vbCrLf & ", 0 "
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & ", '' "
            sql = sql & vbCrLf & " FROM "
            ' Here gruppicoge is joined through the posting's own idgruppo, not through the
            ' account. Project is a left join, so postings with no project still count toward the
            ' opening totals.
            sql = sql & vbCrLf & " gruppicoge "
            sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità _
         & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo "
            sql = sql & vbCrLf & " left JOIN progetti " _
      & " ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
            sql = sql & vbCrLf & " left JOIN elencosedi " _
             & "ON " & NomeContabilità & ".IdSede = elencosedi.IdSede"


            sql = sql & vbCrLf & " left JOIN elencosedi C " _
       & "ON " & NomeContabilità & ".IdSedeCompetenza = C.IdSede"


            sql = sql & vbCrLf & " left JOIN elencosedi as B " _
             & "ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "

            sql = sql & vbCrLf & " INNER JOIN valute " _
             & "ON " & NomeContabilità & ".IDValuta = valute.id "

            sql = sql & vbCrLf & " INNER JOIN Conti " _
            & "ON " & NomeContabilità & ".IDConto =Conti.idConto "

            sql = sql & vbCrLf & " WHERE"
            ' The earlier period runs from the opening date to the bound that MaggioreStringaData
            ' builds from DateStart. DateEnd plays no part here.
            sql = sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione BETWEEN " & StringaData(DataComodo)
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & MaggioreStringaData(DateStart) & ")"

            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".idcontatto is null"
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " " & NomeContabilità & ".idcontatto =0)"

            ' The carry-forward rows repeat the same account, project, office and currency
            ' filters, so the opening totals cover exactly the postings the detail part selects.
            ' The first block has already ordered the account pair.
            If IsNt(ContoInizio) = False Then
                If IsNt(ContoFine) Then ContoFine = ContoInizio
                If ContoInizio > ContoFine Then
                    ContoInizio = ContoFine
                    ContoFine = ApriDbSede.Stringa
                End If
                sql = sql & vbCrLf & " AND "
                sql = sql _
               & vbCrLf & " (conti.contoreport BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'" _
               & vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'" _
               & vbCrLf & " ) "
            End If


            If IsNt(Id_Progetto) = False Then
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = "
                sql = sql & vbCrLf & Id_Progetto
                sql = sql & vbCrLf & ") "
            End If

            If IsNt(Id_Sede) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = "
                sql = sql & vbCrLf & Id_Sede
                sql = sql & vbCrLf & ")"
            End If

            If IsNt(Id_SedeAmm) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeamm = "
                sql = sql & vbCrLf & Id_SedeAmm
                sql = sql & vbCrLf & ")"
            End If

            If IsNt(Id_Valuta) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (" & NomeContabilità & ".IdValuta = "
                sql = sql & vbCrLf & Id_Valuta
                sql = sql & vbCrLf & ")"
            End If

            ' Grouping by every non-aggregated column gives one opening row for each combination
            ' of group, badge, currency, project, account and offices. Here C.Città and B.città
            ' have no alias, since GROUP BY takes the expressions, not output names.
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & "  gruppicoge.Category"
            sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
            sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & (Mastro_lungo() + Conto_lungo() + 1) & ")"
            sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
            sql = sql & vbCrLf & ",  gruppicoge.BudgetItem"
            sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
            sql = sql & vbCrLf & ",  " & NomeContabilità & ".Badge "
            sql = sql & vbCrLf & ",  Valute.Descrizione "
            sql = sql & vbCrLf & ",  progetti.TitoloBreve"
            sql = sql & vbCrLf & ",  Conti.ContoReport"
            sql = sql & vbCrLf & ",  Conti.NomeConto "
            sql = sql & vbCrLf & ",  C.Città "
            sql = sql & vbCrLf & ",  B.città "
            sql = sql & vbCrLf & ",  gruppicoge.idgruppi"

            ' In a UNION the ORDER BY applies to the combined result, so opening rows and detail
            ' rows interleave by account and then date. This ordering also adds DataFattura and
            ' DataReport, which the single-query branch does not.
            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & "  Conti.ContoReport"
            sql = sql & vbCrLf & ", gruppicoge.Category"
            sql = sql & vbCrLf & ",  gruppicoge.Number"
            sql = sql & vbCrLf & ",  BudgetItem"
            sql = sql & vbCrLf & ",  DataTransazione "
            sql = sql & vbCrLf & ",  NumeroTransazione"
            sql = sql & vbCrLf & ",  DataFattura"
            sql = sql & vbCrLf & ",  DataReport "

        End If
        ' Only the text is returned; running it and reading the columns by position are left to
        ' the caller.
        F_StrMastriBI = sql
    End Function

#End Region

End Module
