' Builds SQL SELECT text for spreadsheet balance exports and returns it as a string; nothing here
' runs the query. Two builders read the ledger table named by NomeContabilità: one covers rows
' without a contact and one groups by contact. Both add joins, columns and filters according to
' module-level variables such as Id_Progetto, Id_sede and Id_Valuta and their Raggruppa
' counterparts. The two Curr builders read EstrazioneDettaglioProgettoCompl instead and return
' matching column names fed from local-currency amounts. All four write into the shared Ssql
' variable, so each call replaces the previous text, and the ledger builders may also rewrite
' ContoInizio, ContoFine and Stringa.
Partial Module MastriXLS
    ''' <summary>
    ''' Returns one row per account group with its hierarchy, the optional currency, project, funder
    ''' and seat labels, currency and euro sums, report sums and an average exchange rate. Only
    ''' ledger rows with no contact, dated from DateStart to DateEnd, are counted. Excl drops
    ''' closing transactions, and the four Object flags restrict the account macro classes.
    ''' </summary>
    Public Function F_StrSaldiMastriXls(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByRef Excl As Boolean,
                                         ByRef Oneri As Object,
                                         ByRef Rev As Object,
                                         ByRef Rec As Object,
                                         ByRef Pay As Object) As String

        ' Falls back to the Partitadoppia table when no ledger name is set. The fallback is
        ' written back to the shared variable, so later builders see it too. The name is pasted
        ' into the FROM clause and the Excl subquery as it stands.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Ssql = ""
        Ssql = " SELECT  "
        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        ' Number is a prefix of BudgetItem whose length is Mastro_lungo plus Conto_lungo plus one;
        ' for lengths 2 and 3 it keeps the first 6 characters. The identical expression is
        ' repeated in GROUP BY and ORDER BY and must stay textually the same there, or the server
        ' rejects the column as ungrouped.
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Dettagli "
        ' Each optional dimension (currency, project, seat, administrative seat) is either a real
        ' column, when its filter id or grouping flag is set, or a constant placeholder under the
        ' same alias. This keeps the result's column names the same whichever options are on. The
        ' same test must guard the matching JOIN and GROUP BY entries below.
        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & ", Valute.Descrizione "
        Else
            Ssql = Ssql & vbCrLf & ", '' as Descrizione "
        End If
        Ssql = Ssql & vbCrLf & ",  Sum(P.ImportoDepositi) As DareVal "
        Ssql = Ssql & vbCrLf & ",  Sum(P.ImportoPrelievi) as AvereVal"
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroDepositi) As DareEuro"
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroPrelievi) AS AvereEuro "
        ' This net euro sum has no alias, so a reader of the result can reach it only by position.
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroDepositi-P.EuroPrelievi) "
        ' MAX and AVG collapse the group to one currency code and a mean exchange rate; when a
        ' group mixes currencies, the code shown is simply the highest one.
        Ssql = Ssql & vbCrLf & ",  MAX(P.IsoValuta)  as IsoValuta"
        Ssql = Ssql & vbCrLf & ",  Sum(P.DareRendiconto) AS DareRendiconto"
        Ssql = Ssql & vbCrLf & ",  SUM(P.AvereRendiconto)  AS AvereRendiconto"
        Ssql = Ssql & vbCrLf & ",  Sum(P.DareRendiconto-P.AvereRendiconto)  as Rendiconto"
        Ssql = Ssql & vbCrLf & ",  AVG(P.TassoCambio) as TassoCambio"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.idgruppi"

        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            'Prendo Titolo breve e finanziatore
            Ssql = Ssql & vbCrLf & ", progetti.TitoloBreve"
            Ssql = Ssql & vbCrLf & ",  F.Finanziatore"
        Else
            Ssql = Ssql & vbCrLf & ", '' as TitoloBreve , '' As Finanziatore"
        End If
        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & ", C.Città"
        Else
            Ssql = Ssql & vbCrLf & ", '' as Città  "
        End If


        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            Ssql = Ssql & vbCrLf & " , B.città as SedeAmministrativa"
        Else
            Ssql = Ssql & vbCrLf & " , ' ' as SedeAmministrativa"
        End If


        Ssql = Ssql & vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & " gruppicoge "
        ' The ledger is inner-joined to the account table on the group id, so ledger rows whose
        ' idgruppo has no gruppicoge row are left out of every total.
        Ssql = Ssql & vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            ' Left joins keep ledger rows that have no project or funder. The funder is reached
            ' only through the project row.
            Ssql = Ssql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "

            Ssql = Ssql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        End If

        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            ' unisce la tabella cassa con la tabella sede
            Ssql = Ssql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        End If
        ' Alias B names the administrative seat here. The Excl subquery below reuses B for its own
        ' ledger alias, which hides this one inside that subquery.
        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            Ssql = Ssql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        End If
        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            ' Unlike the other optional joins, this one is inner, so when currency is enabled,
            ' ledger rows without a matching valute row drop out of the totals.
            Ssql = Ssql & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        End If

        Ssql = Ssql & vbCrLf & " WHERE"

        ' BETWEEN includes both ends of the period; the literal text of each date comes from
        ' StringaData.
        Ssql = Ssql & vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DateStart)
        Ssql = Ssql & vbCrLf & "  AND " & StringaData(DateEnd)
        Ssql = Ssql & vbCrLf & ")"


        Ssql = Ssql & vbCrLf & " AND "
        ' Only rows not tied to a contact are summed here; F_StrSaldiDebXls takes the
        ' complementary rows, those with idcontatto above 0.
        Ssql = Ssql & vbCrLf & " (P.idcontatto is null"
        Ssql = Ssql & vbCrLf & " or "
        Ssql = Ssql & vbCrLf & " P.idcontatto =0)"


        ' ContoInizio and ContoFine are shared variables, and this block changes them. A missing
        ' end becomes the start, giving a single-account range, and a reversed pair is swapped
        ' through Stringa. For example, start 30 and end 20 leaves start 20 and end 30, both for
        ' this query and for any later reader.
        If Not IsNt(ContoInizio) Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            Ssql = Ssql & vbCrLf & " AND "

            ' Single quotes are doubled so the bounds stay inside the N'' literals; the range is
            ' compared against the full BudgetItem text.
            Ssql = Ssql & vbCrLf & " (gruppicoge.BudgetItem BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " ) "


        End If
        ' The row filter uses only Id_Progetto; RaggruppaProgetto alone adds the project columns
        ' and grouping without restricting rows.
        If Not IsNt(Id_Progetto) Then
            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (P.Idprogettorendiconto = "
            Ssql = Ssql & CStr(Id_Progetto)
            Ssql = Ssql & vbCrLf & ") "
        End If

        ' A site id matches rows where it is either the competence seat or the administrative
        ' seat.
        If Not IsNt(Id_sede) Then
            Ssql = Ssql & vbCrLf & " AND"

            Ssql = Ssql & vbCrLf & " (P.IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & Id_sede
            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " P.idsedeamm= " & Id_sede
            Ssql = Ssql & vbCrLf & "   )"
        End If
        If Not IsNt(Id_SedeAmm) Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (P.IdSedeamm = "
            Ssql = Ssql & CStr(Id_SedeAmm)
            Ssql = Ssql & vbCrLf & ")"
        End If
        ' With Excl, a ledger row is dropped when any row with the same transaction number and
        ' seat posts to either closing account from Id_contoChiusuraE or Id_contoChiusuraP. Whole
        ' closing transactions therefore leave the totals, not just their closing lines.
        If Excl Then
            Ssql = Ssql & vbCrLf & " and (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            Ssql = Ssql & vbCrLf & "  WHERE"
            Ssql = Ssql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Ssql = Ssql & vbCrLf & " and B.idsede = P.idsede"
            Ssql = Ssql & vbCrLf & " and ("
            Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " )))"

        End If

        ' The four flags build one parenthesised OR list over IdMacro: Oneri 4, Rev 1, Rec 3, Pay
        ' 2. Each later flag searches Ssql for .IdMacro = to choose between opening with AND ( and
        ' continuing with OR. For example, Rev and Pay alone give AND ( GruppiCoge.IdMacro = 1 OR
        ' GruppiCoge.IdMacro = 2 ). The flags are typed Object, so each If converts its value to
        ' Boolean at run time.
        If Oneri Then Ssql = Ssql & " AND (GruppiCoge.IdMacro = 4"
        If Rev Then
            If InStr(1, Ssql, ".IdMacro =") Then
                Ssql = Ssql & " OR"
            Else
                Ssql = Ssql & " AND ("
            End If
            Ssql = Ssql & " GruppiCoge.IdMacro = 1"
        End If
        If Rec Then
            If InStr(1, Ssql, ".IdMacro =") Then
                Ssql = Ssql & " OR"
            Else
                Ssql = Ssql & " AND ("
            End If
            Ssql = Ssql & "  GruppiCoge.IdMacro = 3"
        End If

        If Pay Then
            If InStr(1, Ssql, ".IdMacro =") Then
                Ssql = Ssql & " OR"
            Else
                Ssql = Ssql & " AND ("
            End If
            Ssql = Ssql & "  GruppiCoge.IdMacro = 2"
        End If
        ' Closes the parenthesis only when some flag added a macro test; with no flag set, no
        ' macro filter is applied at all.
        If InStr(1, Ssql, ".IdMacro =") > 0 Then Ssql = Ssql & " )"

        ' GROUP BY must list every non-aggregated real column of the SELECT, under the same
        ' conditions. The placeholder literals need no entry.
        Ssql = Ssql & vbCrLf & "GROUP BY"
        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Dettagli "

        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & ", Valute.Descrizione "
        End If
        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            'Prendo Titolo breve e finanziatore
            Ssql = Ssql & vbCrLf & ", progetti.TitoloBreve"
            Ssql = Ssql & vbCrLf & ",  F.Finanziatore"
        End If
        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & ", C.Città"
        End If

        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            Ssql = Ssql & vbCrLf & " , B.città "
        End If
        Ssql = Ssql & vbCrLf & ",  gruppicoge.idgruppi"
        ' Sorting follows the grouping order, except that the funder column is not used as a sort
        ' key.
        Ssql = Ssql & vbCrLf & " ORDER BY"

        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Dettagli "
        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & ", Valute.Descrizione "
        End If
        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            'Prendo Titolo breve
            Ssql = Ssql & vbCrLf & ", progetti.TitoloBreve"
        End If
        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & ", C.Città"
        End If

        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            Ssql = Ssql & vbCrLf & " , B.città "
        End If
        Ssql = Ssql & vbCrLf & ",  gruppicoge.idgruppi"


        Return Ssql

    End Function
    ''' <summary>
    ''' Returns a balance query over EstrazioneDettaglioProgettoCompl. The text has no WHERE clause,
    ''' so the period and any other filters are whatever that source already holds.
    ''' </summary>
    Public Function F_StrSaldiMastriXlsCurr(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date) As String

        Ssql = ""
        Ssql = " SELECT  "
        Ssql = Ssql & vbCrLf & "Category"
        Ssql = Ssql & vbCrLf & ", Gruppi "
        Ssql = Ssql & vbCrLf & ", BLine"
        Ssql = Ssql & vbCrLf & ", Sottogruppi"
        Ssql = Ssql & vbCrLf & ", BudgetItem "
        Ssql = Ssql & vbCrLf & ", Dettagli "
        Ssql = Ssql & vbCrLf & ", Descrizione "

        Ssql = Ssql & vbCrLf & ",  Sum(ImportoDepositi) As DareVal "
        Ssql = Ssql & vbCrLf & ",  Sum(ImportoPrelievi) as AvereVal"
        ' Local-currency sums DareBLoco and AvereBLoco are returned under the DareEuro and
        ' AvereEuro names used by F_StrSaldiMastriXls, so both results can be read with the same
        ' column names.
        Ssql = Ssql & vbCrLf & ",  Sum(DareBLoco) As DareEuro"
        Ssql = Ssql & vbCrLf & ",  Sum(AvereBLoco) AS AvereEuro "
        Ssql = Ssql & vbCrLf & ",  Sum(DareBLoco-AvereBLoco) As Balance "

        Ssql = Ssql & vbCrLf & ", TitoloBreve"
        Ssql = Ssql & vbCrLf & ", Finanziatore"

        Ssql = Ssql & vbCrLf & ", Città"
        Ssql = Ssql & vbCrLf & ", SedeAmministrativa"
        Ssql = Ssql & vbCrLf & ", idgruppi"
        Ssql = Ssql & vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & " EstrazioneDettaglioProgettoCompl "

        Ssql = Ssql & vbCrLf & " GROUP BY"
        Ssql = Ssql & vbCrLf & " Category"
        Ssql = Ssql & vbCrLf & ", Gruppi "
        Ssql = Ssql & vbCrLf & ", BLine"
        Ssql = Ssql & vbCrLf & ", Sottogruppi"
        Ssql = Ssql & vbCrLf & ", BudgetItem "
        Ssql = Ssql & vbCrLf & ", Dettagli "
        Ssql = Ssql & vbCrLf & ", Descrizione "
        Ssql = Ssql & vbCrLf & ", TitoloBreve"
        Ssql = Ssql & vbCrLf & ", Finanziatore"

        Ssql = Ssql & vbCrLf & ", Città"
        Ssql = Ssql & vbCrLf & ", Sedeamministrativa "
        Ssql = Ssql & vbCrLf & ", idgruppi"
        ' Groups whose local net balance is exactly zero are dropped, even when their currency
        ' amounts are nonzero.
        Ssql = Ssql & vbCrLf & " HAVING NOT  Sum(DareBLoco-AvereBLoco)=0 "
        Ssql = Ssql & vbCrLf & " ORDER BY"

        ' Here BudgetItem sorts ahead of BLine, unlike the column order of the SELECT.
        Ssql = Ssql & vbCrLf & " Category"
        Ssql = Ssql & vbCrLf & ", Gruppi "
        Ssql = Ssql & vbCrLf & ", BudgetItem "
        Ssql = Ssql & vbCrLf & ", BLine"
        Ssql = Ssql & vbCrLf & ", Sottogruppi"
        Ssql = Ssql & vbCrLf & ", Dettagli "
        Ssql = Ssql & vbCrLf & ", Descrizione "
        Ssql = Ssql & vbCrLf & ", TitoloBreve"
        Ssql = Ssql & vbCrLf & ", Città"
        Ssql = Ssql & vbCrLf & ", Sedeamministrativa "
        Ssql = Ssql & vbCrLf & ", idgruppi"

        Return Ssql

    End Function
    ''' <summary>
    ''' Per-contact version of the ledger balance query: Dettagli becomes the contact's nomesocietà,
    ''' Badge is added, and only rows with a contact count. C_TipoAnagrafe restricts the contact
    ''' type, and verofalso adds a nonzero-balance HAVING. This version has no macro-class flags and
    ''' no exchange-rate or report columns.
    ''' </summary>
    Public Function F_StrSaldiDebXls(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByRef Excl As Boolean,
                                          ByVal C_TipoAnagrafe As Double) As String

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Ssql = ""
        Ssql = " SELECT  "
        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql = Ssql & vbCrLf & ",  Contatti.Badge "
        Ssql = Ssql & vbCrLf & ",  contatti.nomesocietà as dettagli "
        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & ", Valute.Descrizione "
        Else
            Ssql = Ssql & vbCrLf & ", '' as Descrizione "
        End If
        Ssql = Ssql & vbCrLf & ",  Sum(P.ImportoDepositi) As DareVal "
        Ssql = Ssql & vbCrLf & ",  Sum(P.ImportoPrelievi) as AvereVal"
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroDepositi) As DareEuro"
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroPrelievi) AS AvereEuro "
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroDepositi-P.EuroPrelievi) "
        Ssql = Ssql & vbCrLf & ",  gruppicoge.idgruppi"

        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            'Prendo Titolo breve e finanziatore
            Ssql = Ssql & vbCrLf & ", progetti.TitoloBreve"
            Ssql = Ssql & vbCrLf & ",  F.Finanziatore"
        Else
            Ssql = Ssql & vbCrLf & ", '' as TitoloBreve , '' as Finanziatore"
        End If
        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & ", C.Città"
        Else
            Ssql = Ssql & vbCrLf & ", '' as Città  "
        End If


        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            Ssql = Ssql & vbCrLf & " , B.città as SedeAmministrativa"
        Else
            Ssql = Ssql & vbCrLf & " , ' ' as SedeAmministrativa"
        End If


        Ssql = Ssql & vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & " gruppicoge "
        Ssql = Ssql & vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        ' The inner join requires a matching contatti row, so ledger rows whose contact id has no
        ' contact record are left out.
        Ssql = Ssql & vbCrLf & " INNER JOIN contatti ON contatti.IDcontatto = P.idcontatto "
        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            Ssql = Ssql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "

            Ssql = Ssql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        End If

        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            ' unisce la tabella cassa con la tabella sede
            Ssql = Ssql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        End If
        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            Ssql = Ssql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        End If
        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        End If

        Ssql = Ssql & vbCrLf & " WHERE"

        Ssql = Ssql & vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DateStart)
        Ssql = Ssql & vbCrLf & "  AND " & StringaData(DateEnd)
        Ssql = Ssql & vbCrLf & ")"


        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " ( P.idcontatto >0)"

        ' The contact-type filter is added only when IsNt is false for C_TipoAnagrafe; it narrows
        ' the rows to a single anagrafica type.
        If Not IsNt(C_TipoAnagrafe) Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (contatti.Idtipoanagrafica= " & CStr(C_TipoAnagrafe)
            Ssql = Ssql & vbCrLf & ")"
        End If
        ' Here the shared ContoInizio and ContoFine bound the contact's nomesocietà rather than
        ' the account code. They get the same fill-in and swap as in F_StrSaldiMastriXls, and the
        ' rewritten values persist after the call.
        If Not IsNt(ContoInizio) Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (contatti.nomesocietà BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " ) "

        End If
        If Not IsNt(Id_Progetto) Then
            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (P.Idprogettorendiconto = "
            Ssql = Ssql & CStr(Id_Progetto)
            Ssql = Ssql & vbCrLf & ") "
        End If

        If Not IsNt(Id_sede) Then
            Ssql = Ssql & vbCrLf & " AND"

            Ssql = Ssql & vbCrLf & " (P.IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & Id_sede
            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " P.idsedeamm= " & Id_sede
            Ssql = Ssql & vbCrLf & "   )"
        End If
        If Not IsNt(Id_SedeAmm) Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (P.IdSedeamm = "
            Ssql = Ssql & CStr(Id_SedeAmm)
            Ssql = Ssql & vbCrLf & ")"
        End If

        ' Drops every row of a transaction that touches either closing account, matched on
        ' transaction number and seat, exactly as in F_StrSaldiMastriXls.
        If Excl Then
            Ssql = Ssql & vbCrLf & " and (NOT EXISTS"
            Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            Ssql = Ssql & vbCrLf & "  WHERE"
            Ssql = Ssql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            Ssql = Ssql & vbCrLf & " and B.idsede = P.idsede"
            Ssql = Ssql & vbCrLf & " and ("
            Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Ssql = Ssql & vbCrLf & " )))"

        End If

        ' Grouping includes the contact badge and name, so each contact gets its own row for each
        ' account.
        Ssql = Ssql & vbCrLf & " GROUP BY"
        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql = Ssql & vbCrLf & ",  Contatti.Badge "
        Ssql = Ssql & vbCrLf & ",  contatti.nomesocietà "

        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            Ssql = Ssql & vbCrLf & ", Valute.Descrizione "
        End If
        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            'Prendo Titolo breve e finanziatore
            Ssql = Ssql & vbCrLf & ", progetti.TitoloBreve"
            Ssql = Ssql & vbCrLf & ",  F.Finanziatore"
        End If
        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            Ssql = Ssql & vbCrLf & ", C.Città"
        End If

        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            Ssql = Ssql & vbCrLf & " , B.città"
        End If
        Ssql = Ssql & vbCrLf & ",  gruppicoge.idgruppi"
        ' When the shared flag verofalso is on, a group is kept if either its net currency total
        ' or its net euro total is nonzero; groups where both are zero are dropped.
        If verofalso Then
            Ssql = Ssql & vbCrLf & " having "

            Ssql = Ssql & vbCrLf & " (((Sum(P.ImportoDepositi) -"
            Ssql = Ssql & vbCrLf & " Sum(P.ImportoPrelievi) <>0)"
            Ssql = Ssql & vbCrLf & " or"
            Ssql = Ssql & vbCrLf & " Sum(P.EuroDepositi) -"
            Ssql = Ssql & vbCrLf & " Sum(P.EuroPrelievi) <>0))"
        End If
        Ssql = Ssql & vbCrLf & " ORDER BY"

        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "

        Ssql = Ssql & vbCrLf & ", contatti.nomesocietà "
        Return Ssql

    End Function
    ''' <summary>
    ''' Per-contact variant of F_StrSaldiMastriXlsCurr: it reads EstrazioneDettaglioProgettoCompl,
    ''' keeps rows with idcontatto above 0 and groups by BadgeC and nomesocietà.
    ''' </summary>
    Public Function F_StrSaldiDebXlsCurr(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByVal C_TipoAnagrafe As Double) As String

        Ssql = ""
        Ssql = " SELECT  "
        Ssql = Ssql & vbCrLf & " Category"
        Ssql = Ssql & vbCrLf & ",  Gruppi "
        Ssql = Ssql & vbCrLf & ",  BLine"
        Ssql = Ssql & vbCrLf & ",  Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  BudgetItem "
        Ssql = Ssql & vbCrLf & ",  BadgeC "
        Ssql = Ssql & vbCrLf & ",  nomesocietà"
        Ssql = Ssql & vbCrLf & ",  Descrizione "
        Ssql = Ssql & vbCrLf & ",  Sum(ImportoDepositi) As DareVal "
        Ssql = Ssql & vbCrLf & ",  Sum(ImportoPrelievi) as AvereVal"
        Ssql = Ssql & vbCrLf & ",  Sum(DareBLoco) As DareEuro"
        Ssql = Ssql & vbCrLf & ",  Sum(AvereBLoco) AS AvereEuro "
        ' The net local balance has no alias, so it is reached by position.
        Ssql = Ssql & vbCrLf & ",  Sum(DareBLoco-AvereBLoco) "

        Ssql = Ssql & vbCrLf & ",  TitoloBreve"
        Ssql = Ssql & vbCrLf & ",  Finanziatore"

        Ssql = Ssql & vbCrLf & ",  Città"
        Ssql = Ssql & vbCrLf & ",  SedeAmministrativa"
        Ssql = Ssql & vbCrLf & ",  idgruppi"
        Ssql = Ssql & vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & " EstrazioneDettaglioProgettoCompl "
        Ssql = Ssql & vbCrLf & " WHERE"
        Ssql = Ssql & vbCrLf & " ( idcontatto >0)"

        Ssql = Ssql & vbCrLf & " GROUP BY"
        Ssql = Ssql & vbCrLf & " Category"
        Ssql = Ssql & vbCrLf & ", Gruppi "
        Ssql = Ssql & vbCrLf & ", BLine"
        Ssql = Ssql & vbCrLf & ", Sottogruppi"
        Ssql = Ssql & vbCrLf & ", BudgetItem "
        Ssql = Ssql & vbCrLf & ", BadgeC "
        Ssql = Ssql & vbCrLf & ", nomesocietà "
        Ssql = Ssql & vbCrLf & ", Descrizione "
        Ssql = Ssql & vbCrLf & ", TitoloBreve"
        Ssql = Ssql & vbCrLf & ", Finanziatore"
        Ssql = Ssql & vbCrLf & ", Città"
        Ssql = Ssql & vbCrLf & ", SedeAmministrativa"
        Ssql = Ssql & vbCrLf & ",  idgruppi"
        ' The HAVING clause always keeps groups with a nonzero local net; with verofalso, it also
        ' keeps groups with a nonzero currency net. The parentheses balance either way: without
        ' the flag, the text is having (( Sum(DareBLoco -AvereBLoco) <>0)).
        Ssql = Ssql & vbCrLf & " having (("
        If verofalso Then
            Ssql = Ssql & vbCrLf & " (Sum(ImportoDepositi) - Sum(ImportoPrelievi) <>0)"
            Ssql = Ssql & vbCrLf & " or"
        End If
        Ssql = Ssql & vbCrLf & " Sum(DareBLoco -AvereBLoco) <>0))"
        Ssql = Ssql & vbCrLf & " ORDER BY"

        Ssql = Ssql & vbCrLf & " Category"
        Ssql = Ssql & vbCrLf & ",  Gruppi "
        Ssql = Ssql & vbCrLf & ",  BudgetItem "
        Ssql = Ssql & vbCrLf & ", nomesocietà "
        Return Ssql

    End Function

End Module
