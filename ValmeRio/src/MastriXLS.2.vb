' Builds SQL query text for ledger-detail extracts and returns it as a string for the caller to
' run. The detail builders join the ledger table named by NomeContabilità to groups, projects,
' funders, sites, currencies and accounts. They narrow the rows with module-level filters that
' callers set beforehand: project, sites, currency, contact type and a contact-name range.
' F_StrMastriDebXls can also append a UNION branch that collapses earlier movements into one
' opening-balance row per grouping. The two Curr variants read fixed columns from
' EstrazioneDettaglioProgettoCompl instead. Every builder writes into the shared Ssql field, so
' each call replaces the query text left by the previous one.
Partial Module MastriXLS
    ''' <summary>
    ''' Returns the per-contact detail query for DateStart to DateEnd, plus an opening-balance
    ''' branch unless DateStart is the fiscal-year date. DataComodo is ByRef and may be overwritten
    ''' below, so the caller's variable can change.
    ''' </summary>
    Public Function F_StrMastriDebXls(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByRef Excl As Boolean, ByVal C_TipoAnagrafe As Double) As String
        ' Falls back to the Partitadoppia table when no ledger name is set. The name is spliced
        ' into both FROM clauses, so it must name a table or view.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Ssql = " SELECT  "
        Ssql += vbCrLf & " gruppicoge.Category"
        Ssql += vbCrLf & ",  gruppicoge.Gruppi "
        ' Number is the leading part of BudgetItem, sized from the two length helpers. For
        ' example, if Mastro_lungo() returns 2 and Conto_lungo() returns 3, this emits
        ' Left(gruppicoge.BudgetItem,6).
        Ssql += vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        Ssql += vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql += vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql += vbCrLf & ",  Contatti.Badge "
        Ssql += vbCrLf & ",  contatti.nomesocietà as dettagli "
        Ssql += vbCrLf & ",  P.DataTransazione "
        Ssql += vbCrLf & ",  P.DataFattura"
        Ssql += vbCrLf & ",  P.DataReport "
        ' Char(8) pads the transaction number to eight characters before the site city is
        ' appended. Because elencosedi is left-joined, a row without a site yields NULL here on
        ' SQL Server with default settings.
        Ssql += vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"
        Ssql += vbCrLf & ",  P.Description "
        Ssql += vbCrLf & ",  P.Ref_Nr "
        Ssql += vbCrLf & ",  Valute.Descrizione "
        Ssql += vbCrLf & ",  P.ImportoDepositi"
        Ssql += vbCrLf & ",  P.ImportoPrelievi"
        Ssql += vbCrLf & ",  P.EuroDepositi"
        Ssql += vbCrLf & ",  P.EuroPrelievi "
        ' Net euro movement per row: deposits of 150 and withdrawals of 40 give 110. AmountReport
        ' below applies the same rule to the report debit and credit.
        Ssql += vbCrLf & ",  (P.EuroDepositi-P.EuroPrelievi) As AmountEuro "
        Ssql += vbCrLf & ",  P.IsoValuta "
        Ssql += vbCrLf & ",  P.DareRendiconto"
        Ssql += vbCrLf & ",  P.AvereRendiconto "
        Ssql += vbCrLf & ",  (P.DareRendiconto-P.AvereRendiconto) As AmountReport "
        Ssql += vbCrLf & ",  P.TassoCambio "
        ' Returned as Bit so the check flag reads as a boolean. The balance branch puts a constant
        ' 0 in this position.
        Ssql += vbCrLf & ",  cast(P.Spunta as Bit) as Spunta "
        Ssql += vbCrLf & ",  progetti.TitoloBreve"
        Ssql += vbCrLf & ",  F.Finanziatore"
        Ssql += vbCrLf & ",  Conti.ContoReport"
        Ssql += vbCrLf & ",  Conti.NomeConto "
        Ssql += vbCrLf & ",  C.Città "
        Ssql += vbCrLf & ",  B.città as SedeAmministrativa"
        Ssql += vbCrLf & ",  gruppicoge.idgruppi"
        Ssql += vbCrLf & ",  P.SezIva"
        Ssql += vbCrLf & ",  P.TipoIva "
        Ssql += vbCrLf & ",  P.NumeroFattura"
        Ssql += vbCrLf & ",  P.NumerofatturaAcquisto "
        Ssql += vbCrLf & " FROM "
        Ssql += vbCrLf & " gruppicoge "
        ' The inner joins to contatti, valute and Conti drop ledger rows that have no match in
        ' those tables. The left joins keep rows that have no project, funder or site.
        Ssql += vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        Ssql += vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        Ssql += vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        Ssql += vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        Ssql += vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        Ssql += vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        Ssql += vbCrLf & " INNER JOIN contatti ON contatti.IDcontatto = P.idcontatto "
        Ssql += vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        Ssql += vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        Ssql += vbCrLf & " LEFT JOIN IVATrattamento ON P.TraIva =IvaTrattamento.IdAutoNumber "
        Ssql += vbCrLf & " LEFT JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql += vbCrLf & " WHERE"
        ' BETWEEN includes both DateStart and DateEnd.
        Ssql += vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DateStart)
        Ssql += vbCrLf & " AND " & vbCrLf & StringaData(DateEnd) & ")"
        Ssql += vbCrLf & " AND "
        Ssql += vbCrLf & " ("
        ' Keeps only rows assigned to a contact (idcontatto above zero).
        Ssql += vbCrLf & " P.idcontatto >0)"
        ' The contact-type filter is added only when C_TipoAnagrafe is set. The Double is
        ' concatenated as text, so 3 becomes "=3".
        If Not IsNothing.IsNt(C_TipoAnagrafe) Then
            Ssql += vbCrLf & " And "
            Ssql += vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        ' If only ContoInizio is set, ContoFine takes the same value and the range narrows to a
        ' single name. If the bounds are reversed, Stringa serves as a swap buffer. The swap
        ' changes the module fields themselves, so the balance branch and later calls see the
        ' ordered pair.
        If Not IsNothing.IsNt(ContoInizio) Then
            If IsNothing.IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If
            Ssql += vbCrLf & " AND "
            ' Doubling apostrophes keeps a name such as O'Hara inside the literal. The N prefix
            ' makes the bounds Unicode literals.
            Ssql += vbCrLf & " (contatti.nomesocietà BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
            Ssql += vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
            Ssql += vbCrLf & " ) "
        End If

        If Not IsNothing.IsNt(Id_Progetto) Then
            Ssql += vbCrLf & " AND "
            Ssql += vbCrLf & " (P.Idprogettorendiconto = "
            Ssql += vbCrLf & Id_Progetto
            Ssql += vbCrLf & ") "
        End If
        ' Id_sede matches a row when either its competence site or its administrative site equals
        ' the value.
        If Not IsNothing.IsNt(Id_sede) Then
            Ssql += vbCrLf & " AND"
            Ssql += vbCrLf & " (P.IdSedeCompetenza = "
            Ssql += vbCrLf & Id_sede
            Ssql += vbCrLf & " OR "
            Ssql += vbCrLf & " P.idsedeamm= " & Id_sede
            Ssql += vbCrLf & "   )"
        End If
        ' When both Id_sede and Id_SedeAmm are set, both conditions must hold, because they are
        ' joined by AND.
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            Ssql += vbCrLf & " AND"
            Ssql += vbCrLf & " (P.IdSedeamm = "
            Ssql += vbCrLf & Id_SedeAmm
            Ssql += vbCrLf & ")"
        End If
        If Not IsNothing.IsNt(Id_Valuta) Then
            Ssql += vbCrLf & " AND"
            Ssql += vbCrLf & " (P.IdValuta = "
            Ssql += vbCrLf & Id_Valuta
            Ssql += vbCrLf & ")"
        End If


        ' When DateStart equals the fiscal-year start returned by F_DataEsercizio, no
        ' carry-forward rows are added and the plain detail query is returned.
        If DateStart = F_DataEsercizio() Then
            Return Ssql
        End If

        ' A DataComodo later than DateStart would make the balance window empty, so it is reset to
        ' F_DataInizioContab(DateStart). Because DataComodo is ByRef, the reset is visible to the
        ' caller.
        If DataComodo > DateStart Then DataComodo = F_DataInizioContab(DateStart)
        ' Both branches produce 36 columns in the same order, so adding or moving a column in one
        ' branch requires the same change in the other. UNION, unlike UNION ALL, also removes
        ' identical rows across the two branches.
        Ssql += vbCrLf & " union SELECT  "
        Ssql += vbCrLf & " gruppicoge.Category"
        Ssql += vbCrLf & ",  gruppicoge.Gruppi "
        Ssql += vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        Ssql += vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql += vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql += vbCrLf & ",  Contatti.Badge "
        Ssql += vbCrLf & ",  contatti.nomesocietà as dettagli "
        ' All three date columns carry DateStart, so each balance row is dated at the start of the
        ' reported period.
        Ssql += vbCrLf & ", " & StringaData(DateStart)
        Ssql += vbCrLf & ", " & StringaData(DateStart)
        Ssql += vbCrLf & ", " & StringaData(DateStart)
        ' These placeholder literals fill the transaction number, description and reference
        ' positions. The middle one labels the row as the balance carried from the previous
        ' period.
        Ssql += vbCrLf & ", '' "
        Ssql += vbCrLf & ", 'Saldi dal periodo precedente' "
        Ssql += vbCrLf & ", '' "
        Ssql += vbCrLf & ",  Valute.Descrizione "
        ' The amount columns are sums over the balance window, so each group collapses to one net
        ' figure per currency and account.
        Ssql += vbCrLf & ",  Sum(P.ImportoDepositi) "
        Ssql += vbCrLf & ",  Sum(P.ImportoPrelievi)"
        Ssql += vbCrLf & ",  Sum(P.EuroDepositi)"
        Ssql += vbCrLf & ",  Sum(P.EuroPrelievi) "
        Ssql += vbCrLf & ",  Sum(P.EuroDepositi-P.EuroPrelievi) "
        ' Non-grouped scalars are aggregated: MAX picks one ISO code per group and AVG averages
        ' the exchange rate.
        Ssql += vbCrLf & ",  MAX(P.IsoValuta) "
        Ssql += vbCrLf & ",  Sum(P.DareRendiconto)"
        Ssql += vbCrLf & ",  SUM(P.AvereRendiconto) "
        Ssql += vbCrLf & ",  Sum(P.DareRendiconto-P.AvereRendiconto) "
        Ssql += vbCrLf & ",  AVG(P.TassoCambio)"
        Ssql += vbCrLf & ", 0 "
        Ssql += vbCrLf & ",  progetti.TitoloBreve"
        Ssql += vbCrLf & ",  F.Finanziatore"
        Ssql += vbCrLf & ",  Conti.ContoReport"
        Ssql += vbCrLf & ",  Conti.NomeConto "
        Ssql += vbCrLf & ", C.Città "
        Ssql += vbCrLf & ",   B.città as SedeAmministrativa"

        Ssql += vbCrLf & ",  gruppicoge.idgruppi"

        ' Constant 0 and empty strings fill the four VAT and invoice positions, which have no
        ' meaning for a balance row.
        Ssql += vbCrLf & ", 0 "
        Ssql += vbCrLf & ", '' "
        Ssql += vbCrLf & ", '' "
        Ssql += vbCrLf & ", '' "
        Ssql += vbCrLf & " FROM "
        Ssql += vbCrLf & " gruppicoge "
        ' This branch has no IVATrattamento joins; only the detail branch includes them.
        Ssql += vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        Ssql += vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        Ssql += vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        Ssql += vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        Ssql += vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        Ssql += vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        Ssql += vbCrLf & " INNER JOIN contatti ON contatti.IDcontatto = P.idcontatto "
        Ssql += vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        Ssql += vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        Ssql += vbCrLf & " WHERE"
        ' The lower bound is DataComodo, possibly reset above. The upper bound is built by
        ' MaggioreStringaData from DateStart rather than by StringaData.
        Ssql += vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DataComodo)
        Ssql += vbCrLf & " AND " & vbCrLf & MaggioreStringaData(DateStart) & ")"
        Ssql += vbCrLf & " AND "
        Ssql += vbCrLf & " ("
        Ssql += vbCrLf & vbCrLf & " P.idcontatto >0)"
        ' The same filters as the detail branch are repeated here so that the balances cover
        ' exactly the same subset of contacts, projects, sites and currency.
        If Not IsNothing.IsNt(C_TipoAnagrafe) Then
            Ssql += vbCrLf & " And "
            Ssql += vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        If Not IsNothing.IsNt(ContoInizio) Then
            If IsNothing.IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If
            Ssql += vbCrLf & " AND "
            Ssql += vbCrLf & " (contatti.nomesocietà BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
            Ssql += vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
            Ssql += vbCrLf & " ) "
        End If


        If Not IsNothing.IsNt(Id_Progetto) Then
            Ssql += vbCrLf & " AND "
            Ssql += vbCrLf & " (P.Idprogettorendiconto = "
            Ssql += vbCrLf & Id_Progetto
            Ssql += vbCrLf & ") "
        End If
        If Not IsNothing.IsNt(Id_sede) Then
            Ssql += vbCrLf & " AND"
            Ssql += vbCrLf & " (P.IdSedeCompetenza = "
            Ssql += vbCrLf & Id_sede
            Ssql += vbCrLf & " OR "
            Ssql += vbCrLf & " P.idsedeamm= " & Id_sede
            Ssql += vbCrLf & "   )"
        End If
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            Ssql += vbCrLf & " AND"
            Ssql += vbCrLf & " (P.IdSedeamm = "
            Ssql += vbCrLf & Id_SedeAmm
            Ssql += vbCrLf & ")"
        End If
        If Not IsNothing.IsNt(Id_Valuta) Then
            Ssql += vbCrLf & " AND"
            Ssql += vbCrLf & " (P.IdValuta = "
            Ssql += vbCrLf & Id_Valuta
            Ssql += vbCrLf & ")"
        End If


        ' Every non-aggregated column appears here, giving one balance row per group, budget item,
        ' contact, currency, project, funder, account and site pair. The Left expression is
        ' repeated in full because SQL Server does not accept the select alias Number in GROUP BY.
        Ssql += vbCrLf & " GROUP BY "
        Ssql += vbCrLf & "  gruppicoge.Category"
        Ssql += vbCrLf & ",  gruppicoge.Gruppi "
        Ssql += vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        Ssql += vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql += vbCrLf & ",  gruppicoge.BudgetItem"
        Ssql += vbCrLf & ",  Contatti.Badge "
        Ssql += vbCrLf & ",  contatti.nomesocietà "
        Ssql += vbCrLf & ",  Valute.Descrizione "
        Ssql += vbCrLf & ",  progetti.TitoloBreve"
        Ssql += vbCrLf & ",  F.Finanziatore"
        Ssql += vbCrLf & ",  Conti.ContoReport"
        Ssql += vbCrLf & ",  Conti.NomeConto "
        Ssql += vbCrLf & ",  C.Città "
        Ssql += vbCrLf & ",  B.città "
        Ssql += vbCrLf & ",  gruppicoge.idgruppi"
        Return Ssql

    End Function
    ''' <summary>
    ''' Reads precomputed columns from EstrazioneDettaglioProgettoCompl. The only row filter is
    ''' idcontatto &gt; 0, and none of the module-level filters are applied.
    ''' </summary>
    Public Function F_StrMastriDebXlsCurr(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByVal C_TipoAnagrafe As Double) As String

        Ssql = " SELECT  "
        Ssql += vbCrLf & " Category"
        Ssql += vbCrLf & ",  Gruppi "
        Ssql += vbCrLf & ",  BLine"
        Ssql += vbCrLf & ",  Sottogruppi"
        Ssql += vbCrLf & ",  BudgetItem "
        Ssql += vbCrLf & ",  BadgeC "
        Ssql += vbCrLf & ",  nomesocietà "
        Ssql += vbCrLf & ",  DataTransazione "
        Ssql += vbCrLf & ",  DataFattura"
        Ssql += vbCrLf & ",  DataReport "
        Ssql += vbCrLf & ",  NumeroTransazione"
        Ssql += vbCrLf & ",  Description "
        Ssql += vbCrLf & ",  Ref_Nr "
        Ssql += vbCrLf & ",  Descrizione "
        Ssql += vbCrLf & ",  ImportoDepositi"
        Ssql += vbCrLf & ",  ImportoPrelievi"
        Ssql += vbCrLf & ",  DareBLoco"
        Ssql += vbCrLf & ",  AvereBLoco "
        Ssql += vbCrLf & ",  AmountEuro "
        Ssql += vbCrLf & ",  TitoloBreve"
        Ssql += vbCrLf & ",  Finanziatore"
        Ssql += vbCrLf & ",  ContoReport"
        Ssql += vbCrLf & ",  NomeConto "
        Ssql += vbCrLf & ",  Città "
        Ssql += vbCrLf & ",  SedeAmministrativa"
        Ssql += vbCrLf & ",  idgruppi"
        Ssql += vbCrLf & " FROM "
        Ssql += vbCrLf & " EstrazioneDettaglioProgettoCompl"
        Ssql += vbCrLf & " WHERE"
        Ssql += vbCrLf & " ( idcontatto >0)"
        Return Ssql

    End Function

    ''' <summary>
    ''' Builds a detail query like the first branch of F_StrMastriDebXls, but without joining
    ''' contatti. Rows therefore need no contact, and Badge comes from the ledger row itself.
    ''' </summary>
    Public Function F_StrPDXls(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date) As String
        Dim ArrAppoggio As String = ""
        Ssql = " SELECT  "
        Ssql += vbCrLf & "  P.DataTransazione "
        Ssql += vbCrLf & ",  P.DataFattura"
        Ssql += vbCrLf & ",  P.DataReport "
        ' Uses the same Number prefix rule as F_StrMastriDebXls, so both extracts group budget
        ' items alike.
        Ssql += vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        Ssql += vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql += vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql += vbCrLf & ",  gruppicoge.Dettagli "
        Ssql += vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"
        Ssql += vbCrLf & ",  P.Description "
        Ssql += vbCrLf & ",  P.Ref_Nr "
        Ssql += vbCrLf & ",  Valute.Descrizione "
        Ssql += vbCrLf & ",  P.ImportoDepositi"
        Ssql += vbCrLf & ",  P.ImportoPrelievi"
        Ssql += vbCrLf & ",  P.EuroDepositi"
        Ssql += vbCrLf & ",  P.EuroPrelievi "
        Ssql += vbCrLf & ",  (P.EuroDepositi-P.EuroPrelievi) As AmountEuro "
        Ssql += vbCrLf & ",  P.IsoValuta "
        Ssql += vbCrLf & ",  P.DareRendiconto"
        Ssql += vbCrLf & ",  P.AvereRendiconto "
        Ssql += vbCrLf & ",  (P.DareRendiconto-P.AvereRendiconto) As AmountReport "
        Ssql += vbCrLf & ",  P.TassoCambio "
        Ssql += vbCrLf & ",  cast(P.Spunta as Bit) as Spunta "
        Ssql += vbCrLf & ",  progetti.TitoloBreve"
        Ssql += vbCrLf & ",  F.Finanziatore"
        Ssql += vbCrLf & ",  Conti.ContoReport"
        Ssql += vbCrLf & ",  Conti.NomeConto "
        Ssql += vbCrLf & ",  P.Badge "
        Ssql += vbCrLf & ",  C.Città "
        Ssql += vbCrLf & ",  B.città as SedeAmministrativa"
        Ssql += vbCrLf & ",  gruppicoge.idgruppi"
        Ssql += vbCrLf & ",  P.SezIva"
        Ssql += vbCrLf & ",  P.TipoIva "
        Ssql += vbCrLf & ",  P.NumeroFattura"
        Ssql += vbCrLf & ",  P.NumerofatturaAcquisto "
        Ssql += vbCrLf & " FROM "
        Ssql += vbCrLf & " gruppicoge "
        Ssql += vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        Ssql += vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        Ssql += vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        Ssql += vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        Ssql += vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        Ssql += vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        ' Without the contatti join or the idcontatto condition, rows are dropped only when they
        ' lack a currency or account match.
        Ssql += vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        Ssql += vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        Ssql += vbCrLf & " LEFT JOIN IVATrattamento ON P.TraIva =IvaTrattamento.IdAutoNumber "
        Ssql += vbCrLf & " LEFT JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql += vbCrLf & " WHERE"
        Ssql += vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DateStart)
        Ssql += vbCrLf & " AND " & vbCrLf & StringaData(DateEnd) & ")"
        ' The filters here are plain AND conditions. There is no contact-type or contact-name
        ' range condition.
        If Not IsNothing.IsNt(Id_Progetto) Then
            Ssql += vbCrLf & "  And"
            Ssql += vbCrLf & "  ("
            Ssql += vbCrLf & "  idprogettorendiconto =" & Id_Progetto
            Ssql += vbCrLf & "  )"
        End If
        If Not IsNothing.IsNt(Id_sede) Then
            Ssql += vbCrLf & "  And"
            Ssql += vbCrLf & "  ("
            ' Unlike F_StrMastriDebXls, Id_sede matches only the competence site, not the
            ' administrative site.
            Ssql += vbCrLf & "  idsedecompetenza =" & Id_sede
            Ssql += vbCrLf & "  )"
        End If
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            Ssql += vbCrLf & "  And"
            Ssql += vbCrLf & "  ("
            Ssql += vbCrLf & "  idsedeamm =" & Id_SedeAmm
            Ssql += vbCrLf & "  )"
        End If
        If Not IsNothing.IsNt(Id_Valuta) Then
            Ssql += vbCrLf & "  And"
            Ssql += vbCrLf & "  ("
            Ssql += vbCrLf & "  P.IdValuta =" & Id_Valuta
            Ssql += vbCrLf & "  )"
        End If
        ' The returned string is the same text left in Ssql.
        ArrAppoggio = Ssql
        Return ArrAppoggio
    End Function
    ''' <summary>
    ''' Selects every row of EstrazioneDettaglioProgettoCompl with no WHERE clause, listing
    ''' TitoloBreve first and Finanziatore last.
    ''' </summary>
    Public Function F_StrPDXlsCurr(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date) As String
        Dim ArrAppoggio As String = ""
        Ssql = " SELECT  "
        Ssql += vbCrLf & "  TitoloBreve"
        Ssql += vbCrLf & ",  DataTransazione "
        Ssql += vbCrLf & ",  DataFattura"
        Ssql += vbCrLf & ",  DataReport "
        Ssql += vbCrLf & ",  BLine"
        Ssql += vbCrLf & ",  Sottogruppi"
        Ssql += vbCrLf & ",  BudgetItem "
        Ssql += vbCrLf & ",  Dettagli "
        Ssql += vbCrLf & ",  NumeroTransazione"
        Ssql += vbCrLf & ",  Description "
        Ssql += vbCrLf & ",  Ref_Nr "
        Ssql += vbCrLf & ",  Descrizione "
        Ssql += vbCrLf & ",  ImportoDepositi"
        Ssql += vbCrLf & ",  ImportoPrelievi"
        Ssql += vbCrLf & ",  DareBLoco"
        Ssql += vbCrLf & ",  AvereBLoco "
        Ssql += vbCrLf & ",  AmountEuro "
        Ssql += vbCrLf & ",  ContoReport"
        Ssql += vbCrLf & ",  NomeConto "
        Ssql += vbCrLf & ",  Badge "
        Ssql += vbCrLf & ",  Città "
        Ssql += vbCrLf & ",  SedeAmministrativa"

        Ssql += vbCrLf & ",  idgruppi"
        Ssql += vbCrLf & ",  Finanziatore"

        Ssql += vbCrLf & " FROM "
        Ssql += vbCrLf & " EstrazioneDettaglioProgettoCompl"
        ArrAppoggio = Ssql
        Return ArrAppoggio
    End Function

End Module
