' Builds the opening-balance part of a ledger query. Each function returns SQL text that starts
' with UNION SELECT, so it is appended to a larger SELECT and must match that SELECT's column
' count and order. All three select grouped sums of postings from the table named in
' NomeContabilità. The postings are dated exactly on DateStart and have no contact, and are
' narrowed by the module-wide filters ContoInizio/ContoFine, Id_Progetto, Id_sede, Id_SedeAmm and
' Id_Valuta. Only transactions that touch the account from Id_contoApertura() are kept. The text
' is built in the shared aSql1, and ContoInizio and ContoFine may be reordered in place; only
' F_StrAperturaCurrDebCr sets NomeContabilità, and the other two use whatever table name is
' already there.
Imports ValmeRio.VariabiliComuni

Partial Module MastriXLS

    ''' <summary>
    ''' Returns a 26-column UNION SELECT of opening postings grouped per account group and contact.
    ''' Debit, credit and balance come from DareBLoco and AvereBLoco rather than the Euro columns.
    ''' Unlike the other two builders it sets NomeContabilità itself, and that choice stays in the
    ''' shared variable for any builder called afterwards.
    ''' </summary>
    Private Function F_StrAperturaCurrDebCr(ByRef DateStart As Date, ByRef DateEnd As Date) As String
        ' Escluso selects the source table, PN_loco when set and Partitadoppia otherwise. The name
        ' is spliced into both the main FROM and the EXISTS subquery, so both always read the same
        ' table.
        If Escluso Then
            NomeContabilità = "PN_loco"
        Else
            NomeContabilità = "Partitadoppia"
        End If
        F_StrAperturaCurrDebCr = ""
        ' aSql1 is module-wide, so it is reset here rather than appended to. Callers must keep the
        ' returned string, because the next builder call overwrites aSql1.
        aSql1 = " UNION SELECT  "
        aSql1 &= vbCrLf & " gruppicoge.Category"
        aSql1 &= vbCrLf & ",  gruppicoge.Gruppi "
        ' Because + binds tighter than & in VB, the two lengths and 1 are added before
        ' concatenation when they are numbers: 2 and 3 give Left(gruppicoge.BudgetItem,6). The
        ' identical expression is repeated in GROUP BY, and both copies must change together.
        aSql1 &= vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        aSql1 &= vbCrLf & ",  gruppicoge.Sottogruppi"
        aSql1 &= vbCrLf & ",  gruppicoge.BudgetItem "
        aSql1 &= vbCrLf & ",  Contatti.Badge "
        aSql1 &= vbCrLf & ",  contatti.nomesocietà as dettagli "
        aSql1 &= vbCrLf & ",  P.DataTransazione "
        aSql1 &= vbCrLf & ",  P.DataFattura"
        aSql1 &= vbCrLf & ",  P.DataReport "
        ' Min picks one transaction number per group. If openings 12 and 15 fall in the same
        ' group, the row shows 12 followed by the site city, while the sums cover both. Città is
        ' not aggregated, so it also has to appear in GROUP BY.
        aSql1 &= vbCrLf & ",  Cast(Min(P.NumeroTransazione) as Char) +' ' + elencosedi.Città As NumeroTransazione"
        aSql1 &= vbCrLf & ",  Min(P.Description) "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  Valute.Descrizione "
        aSql1 &= vbCrLf & ",  Sum(P.ImportoDepositi)"
        aSql1 &= vbCrLf & ",  Sum(P.ImportoPrelievi)"
        aSql1 &= vbCrLf & ",  Sum(P.DareBLoco)"
        aSql1 &= vbCrLf & ",  Sum(P.AvereBLoco) "
        ' AmountEuro here is debit minus credit of the BLoco columns, for example 300 debit and
        ' 100 credit give 200.
        aSql1 &= vbCrLf & ",  Sum(P.DareBLoco-P.AvereBLoco) As AmountEuro "
        aSql1 &= vbCrLf & ",  '', ''"
        aSql1 &= vbCrLf & ",  Conti.ContoReport"
        aSql1 &= vbCrLf & ",  Conti.NomeConto "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  gruppicoge.idgruppi"
        aSql1 &= vbCrLf & " FROM "
        aSql1 &= vbCrLf & " gruppicoge "
        aSql1 &= vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        aSql1 &= vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        aSql1 &= vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        ' Only rows without a contact pass the WHERE below. For a null idcontatto this left join
        ' finds nothing, so Badge and dettagli come out null.
        aSql1 &= vbCrLf & " left JOIN contatti ON contatti.IDcontatto = P.idcontatto "
        aSql1 &= vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        aSql1 &= vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        aSql1 &= vbCrLf & " WHERE"
        ' This is an equality, not a range: only postings dated exactly on DateStart are taken,
        ' using the text StringaData produces for that date.
        aSql1 &= vbCrLf & " (P.DataTransazione = " & StringaData(DateStart) & ")"
        aSql1 &= vbCrLf & " AND "
        aSql1 &= vbCrLf & " (P.idcontatto is null"
        aSql1 &= vbCrLf & " or "
        aSql1 &= vbCrLf & " P.idcontatto =0)"
        ' The account range is applied only when ContoInizio is given, and a missing ContoFine
        ' collapses it to that single code. Reversed bounds are swapped through Stringa so BETWEEN
        ' gets the lower one first, e.g. 5000 and 4000 become 4000 to 5000. The swap writes back
        ' to the shared variables, so it persists after this call.
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If
            aSql1 &= vbCrLf & " AND "
            aSql1 &= vbCrLf & " (gruppicoge.BudgetItem BETWEEN N'"
            ' Single quotes are doubled so that a quote inside the code does not end the N'...'
            ' literal.
            aSql1 &= vbCrLf & Replace(ContoInizio, "'", "''") & "'"
            aSql1 &= vbCrLf & " AND N'"
            aSql1 &= vbCrLf & Replace(ContoFine, "'", "''") & "'"
            aSql1 &= vbCrLf & " ) "
        End If

        ' The project, site, admin-site and currency ids are spliced in unquoted and compared as
        ' numbers. Each filter is added only when IsNt reports a value for it.
        If IsNt(Id_Progetto) = False Then
            aSql1 &= vbCrLf & " AND "
            aSql1 &= vbCrLf & " (P.Idprogettorendiconto = "
            aSql1 &= vbCrLf & Id_Progetto
            aSql1 &= vbCrLf & ") "
        End If

        ' With Escluso and a site given, a posting matches when its competence site is Id_sede and
        ' its admin site is not 1, or when its admin site is Id_sede. Otherwise either site
        ' matching is enough. The Id_SedeAmm filter below is ANDed on top of either form.
        If IsNt(Id_sede) = False And Escluso Then
            aSql1 &= vbCrLf & " and ("
            aSql1 &= vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
            aSql1 &= vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
            aSql1 &= vbCrLf & "   )"
        Else
            If IsNt(Id_sede) = False Then
                aSql1 &= vbCrLf & " AND"
                aSql1 &= vbCrLf & " (P.IdSedeCompetenza = " & Id_sede & " OR  P.idsedeamm= " & Id_sede & "   )"
            End If
        End If
        If IsNt(Id_SedeAmm) = False Then
            aSql1 &= vbCrLf & " AND"
            aSql1 &= vbCrLf & " (P.IdSedeamm = "
            aSql1 &= vbCrLf & Id_SedeAmm
            aSql1 &= vbCrLf & ")"
        End If

        If IsNt(Id_Valuta) = False Then
            aSql1 &= vbCrLf & " AND"
            aSql1 &= vbCrLf & " (P.IdValuta = "
            aSql1 &= vbCrLf & Id_Valuta
            aSql1 &= vbCrLf & ")"
        End If
        ' The EXISTS keeps every line of a transaction, identified by number and site, in which at
        ' least one line is posted to the account Id_contoApertura() returns. The other lines of
        ' that transaction are kept too, not only the opening account's own line.
        aSql1 &= vbCrLf & " AND "
        aSql1 &= vbCrLf & " ( EXISTS"
        aSql1 &= vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        aSql1 &= vbCrLf & "  WHERE"
        aSql1 &= vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        aSql1 &= vbCrLf & " and B.idsede = P.idsede)"
        aSql1 &= vbCrLf & " and ("
        aSql1 &= vbCrLf & " b.idconto = " & Id_contoApertura()
        ' Closes the account test, the subquery and the EXISTS group in one step; this must stay
        ' matched with the three parentheses opened above.
        aSql1 &= ")))  "
        ' Every non-aggregated select expression must be listed here. Dettagli is grouped although
        ' it is not selected, so rows that differ only in it stay in separate result rows.
        aSql1 &= vbCrLf & " GROUP BY "
        aSql1 &= vbCrLf & " gruppicoge.Category"
        aSql1 &= vbCrLf & ",  gruppicoge.Gruppi "
        aSql1 &= vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ") "
        aSql1 &= vbCrLf & ",  gruppicoge.Sottogruppi"
        aSql1 &= vbCrLf & ",  gruppicoge.BudgetItem "
        aSql1 &= vbCrLf & ",  gruppicoge.Dettagli "
        aSql1 &= vbCrLf & ",  Contatti.Badge "
        aSql1 &= vbCrLf & ",  contatti.nomesocietà  "
        aSql1 &= vbCrLf & ",  P.DataTransazione "
        aSql1 &= vbCrLf & ",  P.DataFattura"
        aSql1 &= vbCrLf & ",  P.DataReport "
        aSql1 &= vbCrLf & ",  Valute.Descrizione "
        aSql1 &= vbCrLf & ",  Conti.ContoReport"
        aSql1 &= vbCrLf & ",  Conti.NomeConto "
        aSql1 &= vbCrLf & ",  elencosedi.Città "
        aSql1 &= vbCrLf & ",  gruppicoge.idgruppi"
        F_StrAperturaCurrDebCr = aSql1
    End Function

    ''' <summary>
    ''' Returns a 36-column UNION SELECT of opening postings grouped per account group and posting
    ''' badge. It sums original, Euro and report amounts and averages the exchange rate. It reads
    ''' the table name from NomeContabilità as left by an earlier caller.
    ''' </summary>
    Private Function F_StrApertura(ByRef DateStart As Date, ByRef DateEnd As Date) As String
        F_StrApertura = ""
        aSql1 = " UNION SELECT  "
        aSql1 &= vbCrLf & " gruppicoge.Category"
        aSql1 &= vbCrLf & ",  gruppicoge.Gruppi "
        aSql1 &= vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        aSql1 &= vbCrLf & ",  gruppicoge.Sottogruppi"
        aSql1 &= vbCrLf & ",  gruppicoge.BudgetItem "
        aSql1 &= vbCrLf & ",  gruppicoge.Dettagli "
        aSql1 &= vbCrLf & ",  P.DataTransazione "
        aSql1 &= vbCrLf & ",  P.DataFattura"
        aSql1 &= vbCrLf & ",  P.DataReport "
        aSql1 &= vbCrLf & ",  Cast(Min(P.NumeroTransazione) as Char) +' ' + elencosedi.Città As NumeroTransazione"
        aSql1 &= vbCrLf & ",  Min(P.Description) "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  Valute.Descrizione "
        aSql1 &= vbCrLf & ",  Sum(P.ImportoDepositi)"
        aSql1 &= vbCrLf & ",  Sum(P.ImportoPrelievi)"
        aSql1 &= vbCrLf & ",  Sum(P.EuroDepositi)"
        aSql1 &= vbCrLf & ",  Sum(P.EuroPrelievi) "
        ' AmountEuro and AmountReport are each debit minus credit within the group, for example
        ' EuroDepositi 500 and EuroPrelievi 200 give 300.
        aSql1 &= vbCrLf & ",  Sum(P.EuroDepositi-P.EuroPrelievi) As AmountEuro "
        aSql1 &= vbCrLf & ",  ''  as IsoValuta "
        aSql1 &= vbCrLf & ",  Sum(P.DareRendiconto)"
        aSql1 &= vbCrLf & ",  Sum(P.AvereRendiconto )"
        aSql1 &= vbCrLf & ",  Sum(P.DareRendiconto-P.AvereRendiconto) As AmountReport "
        ' The exchange rate is a plain average over the grouped lines, not weighted by amount.
        ' Spunta is the constant 1 on every opening row.
        aSql1 &= vbCrLf & ",  AVG(P.TassoCambio) "
        aSql1 &= vbCrLf & ",  1 as Spunta "
        aSql1 &= vbCrLf & ",  '', '' "
        aSql1 &= vbCrLf & ",  Conti.ContoReport"
        aSql1 &= vbCrLf & ",  Conti.NomeConto "
        aSql1 &= vbCrLf & ",  P.Badge "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  gruppicoge.idgruppi"
        ' The constant 0 and the blank strings that follow fill positions so that the column count
        ' lines up with the query this fragment is unioned to.
        aSql1 &= vbCrLf & ",  0"
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  ''"
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & " FROM "
        aSql1 &= vbCrLf & " gruppicoge "
        aSql1 &= vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        aSql1 &= vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        aSql1 &= vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        aSql1 &= vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        aSql1 &= vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        aSql1 &= vbCrLf & " WHERE"
        ' As in the other builders, only postings dated exactly on DateStart are selected.
        aSql1 &= vbCrLf & " (P.DataTransazione = " & StringaData(DateStart) & ")"
        aSql1 &= vbCrLf & " AND "
        aSql1 &= vbCrLf & " (P.idcontatto is null"
        aSql1 &= vbCrLf & " or "
        aSql1 &= vbCrLf & " P.idcontatto =0)"
        ' This uses the same range normalisation as F_StrAperturaCurrDebCr, including the in-place
        ' swap of the shared bounds.
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If
            aSql1 &= vbCrLf & " AND "
            aSql1 &= vbCrLf & " (gruppicoge.BudgetItem BETWEEN N'"
            aSql1 &= vbCrLf & Replace(ContoInizio, "'", "''") & "'"
            aSql1 &= vbCrLf & " AND N'"
            aSql1 &= vbCrLf & Replace(ContoFine, "'", "''") & "'"
            aSql1 &= vbCrLf & " ) "
        End If

        If IsNt(Id_Progetto) = False Then
            aSql1 &= vbCrLf & " AND "
            aSql1 &= vbCrLf & " (P.Idprogettorendiconto = "
            aSql1 &= vbCrLf & Id_Progetto
            aSql1 &= vbCrLf & ") "
        End If

        ' A site id here matches on either competence or admin site, without the admin-site-1
        ' exclusion that F_StrAperturaCurrDebCr applies under Escluso.
        If IsNt(Id_sede) = False Then
            aSql1 &= vbCrLf & " AND"
            aSql1 &= vbCrLf & " (P.IdSedeCompetenza = "
            aSql1 &= vbCrLf & Id_sede
            aSql1 &= vbCrLf & " OR "
            aSql1 &= vbCrLf & " P.idsedeamm= " & Id_sede
            aSql1 &= vbCrLf & "   )"
        End If
        If IsNt(Id_SedeAmm) = False Then
            aSql1 &= vbCrLf & " AND"
            aSql1 &= vbCrLf & " (P.IdSedeamm = "
            aSql1 &= vbCrLf & Id_SedeAmm
            aSql1 &= vbCrLf & ")"
        End If

        If IsNt(Id_Valuta) = False Then
            aSql1 &= vbCrLf & " AND"
            aSql1 &= vbCrLf & " (P.IdValuta = "
            aSql1 &= vbCrLf & Id_Valuta
            aSql1 &= vbCrLf & ")"
        End If
        ' This is the same EXISTS test as the other builders, so whole transactions containing a
        ' line on the opening account are kept.
        aSql1 &= vbCrLf & " AND "
        aSql1 &= vbCrLf & " ( EXISTS"
        aSql1 &= vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        aSql1 &= vbCrLf & "  WHERE"
        aSql1 &= vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        aSql1 &= vbCrLf & " and B.idsede = P.idsede)"
        aSql1 &= vbCrLf & " and ("
        aSql1 &= vbCrLf & " b.idconto = " & Id_contoApertura()
        aSql1 &= ")))  "
        aSql1 &= vbCrLf & " GROUP BY "
        aSql1 &= vbCrLf & " gruppicoge.Category"
        aSql1 &= vbCrLf & ",  gruppicoge.Gruppi "
        aSql1 &= vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        aSql1 &= vbCrLf & ",  gruppicoge.Sottogruppi"
        aSql1 &= vbCrLf & ",  gruppicoge.BudgetItem "
        aSql1 &= vbCrLf & ",  gruppicoge.Dettagli "
        ' Città and P.Badge are listed because they are selected without aggregation.
        aSql1 &= vbCrLf & ",  elencosedi.Città "
        aSql1 &= vbCrLf & ",  P.DataTransazione "
        aSql1 &= vbCrLf & ",  P.DataFattura"
        aSql1 &= vbCrLf & ",  P.DataReport "
        aSql1 &= vbCrLf & ",  Valute.Descrizione "
        aSql1 &= vbCrLf & ",  Conti.ContoReport"
        aSql1 &= vbCrLf & ",  Conti.NomeConto "
        aSql1 &= vbCrLf & ",  P.Badge "
        aSql1 &= vbCrLf & ",  gruppicoge.idgruppi"
        F_StrApertura = aSql1
    End Function

    ''' <summary>
    ''' Returns the same 36 columns as F_StrApertura, but keyed on the contact's badge and company
    ''' name. The position after Spunta is filled with the funder of the posting's project.
    ''' </summary>
    Private Function F_StrAperturaDebCr(ByRef DateStart As Date, ByRef DateEnd As Date) As String
        F_StrAperturaDebCr = ""
        aSql1 = " UNION SELECT  "
        aSql1 &= vbCrLf & " gruppicoge.Category"
        aSql1 &= vbCrLf & ",  gruppicoge.Gruppi "
        aSql1 &= vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        aSql1 &= vbCrLf & ",  gruppicoge.Sottogruppi"
        aSql1 &= vbCrLf & ",  gruppicoge.BudgetItem "
        aSql1 &= vbCrLf & ",  Contatti.Badge "
        aSql1 &= vbCrLf & ",  contatti.nomesocietà as dettagli "
        aSql1 &= vbCrLf & ",  P.DataTransazione "
        aSql1 &= vbCrLf & ",  P.DataFattura"
        aSql1 &= vbCrLf & ",  P.DataReport "
        aSql1 &= vbCrLf & ",  Cast(Min(P.NumeroTransazione) as Char) +' ' + elencosedi.Città As NumeroTransazione"
        aSql1 &= vbCrLf & ",  Min(P.Description) "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  Valute.Descrizione "
        aSql1 &= vbCrLf & ",  Sum(P.ImportoDepositi)"
        aSql1 &= vbCrLf & ",  Sum(P.ImportoPrelievi)"
        aSql1 &= vbCrLf & ",  Sum(P.EuroDepositi)"
        aSql1 &= vbCrLf & ",  Sum(P.EuroPrelievi) "
        aSql1 &= vbCrLf & ",  Sum(P.EuroDepositi-P.EuroPrelievi) As AmountEuro "
        aSql1 &= vbCrLf & ",  ''  as IsoValuta "
        aSql1 &= vbCrLf & ",  Sum(P.DareRendiconto)"
        aSql1 &= vbCrLf & ",  Sum(P.AvereRendiconto )"
        aSql1 &= vbCrLf & ",  Sum(P.DareRendiconto-P.AvereRendiconto) As AmountReport "
        aSql1 &= vbCrLf & ",  AVG(P.TassoCambio) "
        aSql1 &= vbCrLf & ",  1 as Spunta "
        aSql1 &= vbCrLf & ",  ''"
        aSql1 &= vbCrLf & ",  F.Finanziatore"
        aSql1 &= vbCrLf & ",  Conti.ContoReport"
        aSql1 &= vbCrLf & ",  Conti.NomeConto "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  gruppicoge.idgruppi"
        aSql1 &= vbCrLf & ",  0"
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & ",  ''"
        aSql1 &= vbCrLf & ",  '' "
        aSql1 &= vbCrLf & " FROM "
        aSql1 &= vbCrLf & " gruppicoge "
        aSql1 &= vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        aSql1 &= vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        ' The funder is reached through the project, so a posting with no project, or whose
        ' project has no funder, gives a null Finanziatore.
        aSql1 &= vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        aSql1 &= vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        aSql1 &= vbCrLf & " left JOIN contatti ON contatti.IDcontatto = P.idcontatto "
        aSql1 &= vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        aSql1 &= vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        aSql1 &= vbCrLf & " WHERE"
        aSql1 &= vbCrLf & " (P.DataTransazione = " & StringaData(DateStart) & ")"
        aSql1 &= vbCrLf & " AND "
        aSql1 &= vbCrLf & " (P.idcontatto is null"
        aSql1 &= vbCrLf & " or "
        aSql1 &= vbCrLf & " P.idcontatto =0)"
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If
            aSql1 &= vbCrLf & " AND "
            aSql1 &= vbCrLf & " (gruppicoge.BudgetItem BETWEEN N'"
            aSql1 &= vbCrLf & Replace(ContoInizio, "'", "''") & "'"
            aSql1 &= vbCrLf & " AND N'"
            aSql1 &= vbCrLf & Replace(ContoFine, "'", "''") & "'"
            aSql1 &= vbCrLf & " ) "
        End If

        If IsNt(Id_Progetto) = False Then
            aSql1 &= vbCrLf & " AND "
            aSql1 &= vbCrLf & " (P.Idprogettorendiconto = "
            aSql1 &= vbCrLf & Id_Progetto
            aSql1 &= vbCrLf & ") "
        End If


        ' Site matching is the plain competence-or-admin form, the same as in F_StrApertura.
        If IsNt(Id_sede) = False Then
            aSql1 &= vbCrLf & " AND"
            aSql1 &= vbCrLf & " (P.IdSedeCompetenza = "
            aSql1 &= vbCrLf & Id_sede
            aSql1 &= vbCrLf & " OR "
            aSql1 &= vbCrLf & " P.idsedeamm= " & Id_sede
            aSql1 &= vbCrLf & "   )"
        End If
        If IsNt(Id_SedeAmm) = False Then
            aSql1 &= vbCrLf & " AND"
            aSql1 &= vbCrLf & " (P.IdSedeamm = "
            aSql1 &= vbCrLf & Id_SedeAmm
            aSql1 &= vbCrLf & ")"
        End If

        If IsNt(Id_Valuta) = False Then
            aSql1 &= vbCrLf & " AND"
            aSql1 &= vbCrLf & " (P.IdValuta = "
            aSql1 &= vbCrLf & Id_Valuta
            aSql1 &= vbCrLf & ")"
        End If
        aSql1 &= vbCrLf & " AND "
        aSql1 &= vbCrLf & " ( EXISTS"
        ' The subquery reads the same table as the main FROM, so NomeContabilità must already be
        ' set before this builder runs.
        aSql1 &= vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        aSql1 &= vbCrLf & "  WHERE"
        aSql1 &= vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        aSql1 &= vbCrLf & " and B.idsede = P.idsede)"
        aSql1 &= vbCrLf & " and ("
        aSql1 &= vbCrLf & " b.idconto = " & Id_contoApertura()
        aSql1 &= ")))  "
        aSql1 &= vbCrLf & " GROUP BY "
        aSql1 &= vbCrLf & " gruppicoge.Category"
        aSql1 &= vbCrLf & ",  gruppicoge.Gruppi "
        aSql1 &= vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ") "
        aSql1 &= vbCrLf & ",  gruppicoge.Sottogruppi"
        aSql1 &= vbCrLf & ",  gruppicoge.BudgetItem "
        aSql1 &= vbCrLf & ",  gruppicoge.Dettagli "
        aSql1 &= vbCrLf & ",  Contatti.Badge "
        aSql1 &= vbCrLf & ",  contatti.nomesocietà  "
        aSql1 &= vbCrLf & ",  P.DataTransazione "
        aSql1 &= vbCrLf & ",  P.DataFattura"
        aSql1 &= vbCrLf & ",  P.DataReport "
        aSql1 &= vbCrLf & ",  Valute.Descrizione "
        aSql1 &= vbCrLf & ",  Conti.ContoReport"
        aSql1 &= vbCrLf & ",  Conti.NomeConto "
        aSql1 &= vbCrLf & ",  elencosedi.Città "
        aSql1 &= vbCrLf & ",  gruppicoge.idgruppi"
        ' Finanziatore is selected without aggregation, so it is grouped too, and postings with
        ' different funders never share a row.
        aSql1 &= vbCrLf & ",  F.Finanziatore"
        F_StrAperturaDebCr = aSql1
    End Function

End Module
