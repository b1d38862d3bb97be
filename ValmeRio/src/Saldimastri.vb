' Builds SQL text over a ledger table whose name is held in the shared NomeContabilità, which
' falls back to Partitadoppia, and then either runs it through EseguiSqlComm or opens it into the
' shared recordset rrcd1 on connection cn. One routine rebuilds a grouped balance view. The others
' load ledger lines that have a contact, or lines that have none, and some of them can add summed
' carry-forward rows before the period. Filters and grouping come from module-level state, such as
' Id_Progetto, Id_sede, Id_SedeAmm, Id_Valuta, ContoInizio, ContoFine and the Raggruppa flags, so
' callers must set these before calling. Every routine overwrites the shared sql string.
Imports ADODB

Module Saldimastri

    ''' <summary>
    ''' Recreates the view EstrazioneSaldiCassa. It drops the view first and then issues CREATE VIEW
    ''' from a SELECT that totals the ledger per account code, month, year, project, sede of
    ''' competence, administrative sede and currency description. The view is a fixed object in the
    ''' database, so it must be rebuilt whenever NomeContabilità points to a different ledger table.
    ''' If it is not rebuilt, the view keeps reading the table that was current when it was last
    ''' created.
    ''' </summary>
    Public Sub CreaVistaSaldiLiquidi()
        ' This handler covers only the DROP below. When the view does not exist yet, the DROP
        ' fails, and execution simply moves on to building the CREATE statement instead of
        ' stopping.
        On Error Resume Next

        ' The view is dropped before it is created, because CREATE VIEW fails when a view with the
        ' same name already exists.
        sql = "drop view EstrazioneSaldiCassa"
        EseguiSqlComm(sql)
        ' The table name is spliced directly into the SQL text many times below. An unset value
        ' would produce statements such as ".ImportoDepositi" with no table qualifier, so a
        ' default name is filled in before any text is built.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        'AGGIUNGO LO IDPROGETTORENDICONTO 
        'AGGIUNTO LUNEDI 29/01/2007
        sql = "create view EstrazioneSaldiCassa as ("
        sql = sql & vbCrLf & "SELECT "
        ' SQL Server accepts an ORDER BY inside a view definition only when the SELECT also has a
        ' TOP clause. TOP 100 PERCENT lets the ORDER BY at the end of this definition compile
        ' without limiting the rows.
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & " conti.NomeConto,"
        sql = sql & vbCrLf & " conti.IdGruppi, "
        sql = sql & vbCrLf & " valute.descrizione, "
        ' Each group's balance is the sum of deposits minus withdrawals per row, cast to two
        ' decimals. For example, rows with deposits 100 and 30 and withdrawals 20 and 0 give
        ' (100-20)+(30-0) = 110.00. A row with a NULL amount makes its own difference NULL, and
        ' SUM ignores NULL values.
        sql = sql & vbCrLf & " cast(SUM(" & NomeContabilità & ".ImportoDepositi-" & NomeContabilità & ".ImportoPrelievi) AS decimal(18, 2)) AS Saldo, "
        'AGGIUNGO SALDO IN EURO
        'AGGIUNTO LUNEDI 29/01/2007
        sql = sql & vbCrLf & " cast(SUM(" & NomeContabilità & ".EuroDepositi-" & NomeContabilità & ".EuroPrelievi) AS decimal(18, 2)) AS SaldoEuro, "
        'AGGIUNGO MESE E ANNO DATATRANSAZIONE
        '12/03/2007
        sql = sql & vbCrLf & " MONTH(" & NomeContabilità & ".DataTransazione) AS Mese,"
        ' The month and the year are separate grouped columns, so each account gets one balance
        ' row per calendar month and year, rather than one running total for all time.
        sql = sql & vbCrLf & " YEAR(" & NomeContabilità & ".DataTransazione) AS Anno, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdSedeCompetenza,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idSedeAmm"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "        GruppiCogeRiclCee "
        sql = sql & vbCrLf & " INNER JOIN"
        ' Accounts are joined to the reclassification table on two keys at once, the group code
        ' and the macro/mastro id. An account whose group code matches but whose mastro differs is
        ' therefore left out.
        sql = sql & vbCrLf & " conti ON GruppiCogeRiclCee.IdCodice = conti.IdGruppi "
        sql = sql & vbCrLf & " AND GruppiCogeRiclCee.IDMacroContiCoge = conti.IdMastro "

        sql = sql & vbCrLf & " INNER JOIN"
        'JOIN DEL CAMPO CAMBIO SULLA BASE DI PARTITADOPPIA 
        'AGGIUNTO LUNEDI 29/01/2007
        sql = sql & vbCrLf & " " & NomeContabilità & " ON conti.IdConto = " & NomeContabilità & ".IDConto"
        ' These are inner joins, so a ledger row whose IDConto has no match in conti, or whose
        ' IDValuta has no match in valute, contributes nothing to any balance.
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON valute.Id = " & NomeContabilità & ".IDValuta"

        ' The GROUP BY must list every non-aggregated column of the SELECT, including the MONTH
        ' and YEAR expressions written exactly as above. Adding a column to the SELECT without
        ' adding it here makes the CREATE VIEW fail.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & " conti.NomeConto,"
        sql = sql & vbCrLf & " conti.IdGruppi,"
        sql = sql & vbCrLf & "  MONTH(" & NomeContabilità & ".DataTransazione), "
        sql = sql & vbCrLf & " YEAR(" & NomeContabilità & ".DataTransazione), "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdSedeCompetenza , "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idSedeAmm"
        '20131008 aggiunto per vedere partite saldo cassa divise per sede
        sql = sql & vbCrLf & " HAVING   "
        ' The HAVING conditions test only columns that are grouped, so they keep the same rows a
        ' WHERE would keep. Only macro 3 and codes starting with C.IV. reach the view.
        sql = sql & vbCrLf & "    (GruppiCogeRiclCee.IDMacroContiCoge = 3) "
        sql = sql & vbCrLf & " AND (GruppiCogeRiclCee.IdCodice LIKE N'C.IV.%')"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdSedeCompetenza ,"
        sql = sql & vbCrLf & "  " & NomeContabilità & ".idSedeAmm"
        ' This closing parenthesis matches the one opened after "as (" at the start, so the whole
        ' SELECT is wrapped.
        sql = sql & vbCrLf & ")"


        ' From this point on, a failure of the CREATE is no longer swallowed. It jumps to L1 and
        ' is shown to the user, while the earlier Resume Next only covered the DROP.
        On Error GoTo L1
        EseguiSqlComm(sql)

        Exit Sub
L1:
        ' The routine reports the database error text and returns, and the view may then be
        ' missing. Nothing tells the caller that the CREATE failed.
        MsgBox(Err.Description)
    End Sub


    'qui sotto viene caricata la griglia della pagina delle scritture contabili

    Public Sub Elabora_Mastri_Fornitori(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, Optional ByRef Excl As Boolean = False, Optional ByRef C_TipoAnagrafe As Double = 0)

        ' Opens in rrcd1 the ledger lines that have a contact, dated between DateStart and
        ' DateEnd. Unless DataComodo equals DateStart, it also adds a UNION block with one summed
        ' carry-forward row per contact and grouping key, covering the lines dated from DataComodo
        ' up to DateStart. When DataComodo is later than DateStart, it is replaced by
        ' F_DataInizioContab(DateStart). Because the parameter is ByRef, the caller's variable
        ' changes as well.
        If DataComodo > DateStart Then DataComodo = F_DataInizioContab(DateStart)
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        sql = ""
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = ""
        ' This first SELECT fixes the names and the order of the result's 33 columns. The
        ' carry-forward SELECT below fills the same 33 positions by position, so adding, removing
        ' or moving a column here needs the same change there.
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category,"
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        ' The contact's company name is exposed as dettagli. This lets the grid use the same
        ' column name that Elabora_Mastri_Dettagli fills from gruppicoge.dettagli.
        sql = sql & vbCrLf & " contatti.nomesocietà as dettagli, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & " Valute.Descrizione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoPrelievi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".EuroDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".EuroPrelievi, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Spunta, "
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " elencosedi.Città ,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idsedecompetenza,  "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdsedeAmm,  "
        sql = sql & vbCrLf & " " & NomeContabilità & ".SezIva,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".TipoIva, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroFattura,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumerofatturaAcquisto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataFattura,"
        sql = sql & vbCrLf & " gruppicoge.idgruppi"
        'aggiunta del 20200124
        sql = sql & vbCrLf & " , B.città as SedeAmministrativa"
        ' idsede, idtransazione and idcontatto are the last three columns (31 to 33). The
        ' carry-forward block supplies 0, 0 and the real idcontatto in these places.
        sql = sql & vbCrLf & "," & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & "," & NomeContabilità & ".idtransazione"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".idcontatto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge "
        ' In the detail block, contatti, progetti and elencosedi are all inner joined. A line
        ' whose project or sede of competence has no match is dropped here, even though the
        ' carry-forward block uses left joins and would still count it in its sums.
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & ""
        sql = sql & vbCrLf & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo "
        sql = sql & vbCrLf & " INNER JOIN contatti"
        sql = sql & vbCrLf & " ON contatti.IDcontatto = " & NomeContabilità & ".idcontatto "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " INNER JOIN elencosedi "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IdSedeCompetenza = elencosedi.IdSede"

        ' The currency and the administrative sede are left joined, so a missing currency or
        ' administrative sede yields NULL columns instead of dropping the line.
        sql = sql & vbCrLf & " LEFT JOIN valute"
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IDValuta = valute.id "
        'SEDI AMMINISTRATIVE AGGIUNGO AL JOIN 
        'IL RIFERIMENTO PER LA SEDE AMMINISTRATIVA
        'SEGNALATO LUNEDI 30/01/2007
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "

        sql = sql & vbCrLf & " WHERE"

        ' BETWEEN includes both ends. The date literals come from StringaData, so the exact
        ' comparison follows the text that StringaData builds.
        sql = sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione BETWEEN " & StringaData(DateStart)
        sql = sql & vbCrLf & " AND " & StringaData(DateEnd) & ")"
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " ( "
        ' This condition keeps only lines with a positive idcontatto. Lines with zero, a negative
        ' value or NULL are left out, and Elabora_Mastri_Dettagli selects those lines instead.
        sql = sql & vbCrLf & " " & NomeContabilità & ".idcontatto >0)"

        ' Each optional filter adds one more AND condition, and only when IsNt says the shared
        ' value is set. The ids are concatenated as numbers without quotes.
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ") "
        End If
        If IsNt(Id_sede) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = " & Id_sede
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeamm = " & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If
        If IsNt(Id_Valuta) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdValuta = " & Id_Valuta
            sql = sql & vbCrLf & ")"
        End If
        ' 1= fornitori, 2= clienti
        If IsNt(C_TipoAnagrafe) = False Then
            ' The registry type is compared with the numeric parameter on contatti, so only
            ' contacts of that type are kept.
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        ' ContoInizio and ContoFine bound the company name alphabetically, not an account number.
        ' When only the start is set, the end is copied from it, so the range matches that single
        ' name.
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            ' Reversed bounds are swapped, using Stringa as a temporary holder. For example, a
            ' start of M and an end of B become BETWEEN N'B' AND N'M'. The swap is written back to
            ' the shared variables, so the carry-forward block below and later callers see the
            ' ordered pair.
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (contatti.nomesocietà BETWEEN N'"
            ' Single quotes are doubled so that the value stays inside the N'...' literal. For
            ' example, x'y is written as x''y.
            sql = sql & Replace(ContoInizio, "'", "''") & "'"
            sql = sql & vbCrLf & " AND N'"
            sql = sql & Replace(ContoFine, "'", "''") & "'"
            sql = sql & vbCrLf & " ) "
        End If



        ' When the carry-forward period is empty, the union is skipped and the code jumps straight
        ' to the ORDER BY.
        If DateStart = DataComodo Then GoTo l100
        ' UNION, not UNION ALL, removes rows that are identical across both blocks, so duplicate
        ' detail lines collapse into one. Each carry-forward row uses DateStart as its transaction
        ' and report dates, so it sorts at the start of the period. It also has 0 as its
        ' transaction number, and the fixed Riporto text as its description.
        sql = sql & vbCrLf & " union SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category,"
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " contatti.nomesocietà, "
        ' Positions 8 and 9, DataTransazione and DataReport, are both set to DateStart.
        sql = sql & vbCrLf & " " & StringaData(DateStart) & ", "
        sql = sql & vbCrLf & " " & StringaData(DateStart) & ", "
        sql = sql & vbCrLf & " 0 , "
        sql = sql & vbCrLf & " 'Riporto dal periodo precedente',"
        sql = sql & vbCrLf & "'', "
        ' When currencies are not grouped, an empty string takes the currency's place. Without a
        ' currency column in the GROUP BY, all currencies are then summed into one row.
        If RaggruppaValuta Then
            sql = sql & vbCrLf & " Valute.Descrizione, "
        Else
            sql = sql & vbCrLf & " '' , "
        End If

        ' Positions 14 to 17 carry the totals of the same four amount columns that the detail
        ' block shows line by line. This makes a carry row add up like an opening line.
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".ImportoDepositi) ,"
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".ImportoPrelievi) ,"
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".EuroDepositi) ,"
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".EuroPrelievi) ,"
        ' Position 18 (Spunta) is set to 0 on carry-forward rows.
        sql = sql & vbCrLf & " 0 , "

        ' Each Raggruppa flag decides whether a real column or a constant fills its position. A
        ' constant makes every row share one value, so the totals are no longer split by project,
        ' sede or administrative sede. For example, with RaggruppaSede off, all sedi of a contact
        ' fall into a single carry row with 0 as its sede id.
        If RaggruppaProgetto Then
            sql = sql & vbCrLf & " progetti.TitoloBreve,"
        Else
            sql = sql & vbCrLf & " '', "
        End If

        If RaggruppaSede Then
            sql = sql & vbCrLf & " elencosedi.Città ,"
        Else
            sql = sql & vbCrLf & " '', "
        End If
        If RaggruppaProgetto Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".Idprogettorendiconto, "
        Else
            sql = sql & vbCrLf & " 0 , "
        End If
        If RaggruppaSede Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".Idsedecompetenza,  "
        Else
            sql = sql & vbCrLf & " 0 , "
        End If

        If RaggruppaSedeAmm Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".IdsedeAmm,  "
        Else
            sql = sql & vbCrLf & " 0 , "
        End If
        ' Positions 24 to 28, the VAT section, VAT type, invoice numbers and invoice date, have no
        ' meaning for a summed row. They are filled with 0 or empty strings so that the column
        ' count still matches.
        sql = sql & vbCrLf & " 0 ,"

        sql = sql & vbCrLf & " ''  , "

        sql = sql & vbCrLf & " 0 ,"

        sql = sql & vbCrLf & " '', "
        sql = sql & vbCrLf & "  '',"
        'agguinto il 22102011
        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
        ' Position 30, SedeAmministrativa, is the administrative sede city when that grouping is
        ' on, and a single space otherwise.
        If RaggruppaSedeAmm Then
            sql = sql & vbCrLf & " B.città "
        Else
            sql = sql & vbCrLf & " ' '  "
        End If
        'aggiunto il 20131003
        sql = sql & vbCrLf & ", 0 ,0"

        ' idcontatto is always selected and grouped, so there is at least one carry-forward row
        ' per contact and account group.
        sql = sql & vbCrLf & ", " & NomeContabilità & ".idcontatto "

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & ""
        sql = sql & vbCrLf & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo "
        sql = sql & vbCrLf & " INNER JOIN contatti"
        sql = sql & vbCrLf & " ON contatti.IDcontatto = " & NomeContabilità & ".idcontatto "
        ' Here progetti and elencosedi are left joined, unlike in the detail block. Lines without
        ' a matching project or sede still add to the totals, and they show NULL names when the
        ' grouping is on.
        sql = sql & vbCrLf & " left JOIN progetti "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN elencosedi "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IdSedeCompetenza = elencosedi.IdSede"
        'aggiunta il 22 11 2010
        sql = sql & vbCrLf & " left JOIN valute"
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IDValuta = valute.id "
        'SEDI AMMINISTRATIVE AGGIUNGO AL JOIN 
        'IL RIFERIMENTO PER LA SEDE AMMINISTRATIVA
        'SEGNALATO LUNEDI 30/01/2007
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "

        sql = sql & vbCrLf & " WHERE"

        ' The carry-forward window starts at DataComodo. Its upper bound comes from
        ' MaggioreStringaData(DateStart), so whether lines on DateStart itself are counted depends
        ' on the literal that MaggioreStringaData builds.
        sql = sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione between  " & StringaData(DataComodo) & " and " & MaggioreStringaData(DateStart)

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idcontatto >0)"

        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ") "
        End If

        ' 1= fornitori, 2= clienti
        If IsNt(C_TipoAnagrafe) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        If IsNt(Id_sede) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = " & Id_sede
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeamm = " & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If
        If IsNt(Id_Valuta) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdValuta = " & Id_Valuta
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (contatti.nomesocietà BETWEEN N'"
            sql = sql & Replace(ContoInizio, "'", "''") & "'"
            sql = sql & vbCrLf & " AND N'"
            sql = sql & Replace(ContoFine, "'", "''") & "'"
            sql = sql & vbCrLf & " ) "
        End If
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ") "
        End If
        If IsNt(Id_sede) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = " & Id_sede
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeamm = " & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If
        ' With Excl set, the carry-forward sums leave out every line whose transaction, identified
        ' by NumeroTransazione together with idsede, also has a line on either of the accounts
        ' returned by Id_contoChiusuraE() and Id_contoChiusuraP(). The detail block is never
        ' filtered this way.
        If Excl = True Then
            sql = sql & vbCrLf & " and (NOT EXISTS"
            ' Inside this subquery, B is the alias of a second copy of the ledger table and hides
            ' the outer B used for elencosedi. The unqualified table name still refers to the row
            ' of the outer query, which makes the subquery correlated.
            sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            sql = sql & vbCrLf & " and ("
            ' The two account ids are read once, while the SQL is being built, and written into
            ' the text as numbers.
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " )))"
        End If
        ' The GROUP BY holds the six gruppicoge fields, the company name, idgruppi and idcontatto.
        ' It also holds whichever real columns the Raggruppa flags put into the SELECT above. A
        ' flag-dependent column added to the SELECT must be added here under the same flag, or SQL
        ' Server rejects the query.
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " gruppicoge.Category,"
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " contatti.nomesocietà"
        ' When SedeAmm grouping is on, B.città is listed here and again further down. Repeating a
        ' column in a GROUP BY does not change the groups.
        If RaggruppaSedeAmm Then sql = sql & vbCrLf & " , B.città"
        If RaggruppaValuta Then
            sql = sql & vbCrLf & ",  Valute.Descrizione "
        End If
        If RaggruppaProgetto = True Then
            sql = sql & vbCrLf & ", progetti.TitoloBreve"
        End If
        If RaggruppaSede = True Then
            sql = sql & vbCrLf & ", elencosedi.Città"
        End If
        If RaggruppaProgetto Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".Idprogettorendiconto "
        End If
        If RaggruppaSede Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".Idsedecompetenza  "
        End If

        If RaggruppaSedeAmm Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".IdsedeAmm  "
            sql = sql & vbCrLf & ", B.città "
        End If
        'aggiunto il 22102011
        sql = sql & vbCrLf & ", gruppicoge.idgruppi"

        ' idcontatto is the last grouping key, which keeps contacts with the same company name
        ' apart.
        sql = sql & vbCrLf & ", " & NomeContabilità & ".idcontatto "
' The ORDER BY applies to the whole result, including any UNION. The first flag found true, in the
' order Progetto, Sede, SedeAmm, Valuta, picks the leading sort keys. Every option then ends with
' BudgetItem, company name, date, transaction number and idsede. For example, with Sede and Valuta
' on and Progetto off, the order is Idsedecompetenza, valute.descrizione, BudgetItem and then the
' rest.
l100:
        ' With project grouping on, the project title leads the sort, and sede, administrative
        ' sede and currency are added after it only when their own flags are also set.
        If RaggruppaProgetto = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " progetti.TitoloBreve"
            If RaggruppaSede = True Then
                sql = sql & vbCrLf & ", " & NomeContabilità & ".Idsedecompetenza"
            End If
            If RaggruppaSedeAmm = True Then
                sql = sql & vbCrLf & ", " & NomeContabilità & ".idsedeamm "
            End If
            If RaggruppaValuta = True Then
                sql = sql & vbCrLf & ", valute.descrizione"
            End If
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & NomeContabilità & ".DataTransazione, "
            sql = sql & NomeContabilità & ".numeroTransazione, "
            sql = sql & NomeContabilità & ".idsede "
            GoTo l10
        End If

        ' The sede branch is reached only when project grouping is off. It leads with the sede of
        ' competence.
        If RaggruppaSede = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & NomeContabilità & ".Idsedecompetenza"
            If RaggruppaSedeAmm = True Then
                sql = sql & vbCrLf & ", " & NomeContabilità & ".idsedeamm "
            End If
            If RaggruppaValuta = True Then
                sql = sql & vbCrLf & ",  valute.descrizione"
            End If
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & NomeContabilità & ".DataTransazione, "
            sql = sql & NomeContabilità & ".numeroTransazione, "
            sql = sql & NomeContabilità & ".idsede "
            GoTo l10
        End If

        ' The SedeAmm branch sorts by the administrative sede first and then by the sede of
        ' competence, even when sede grouping is off.
        If RaggruppaSedeAmm = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & NomeContabilità & ".idsedeamm, "
            sql = sql & NomeContabilità & ".Idsedecompetenza"
            If RaggruppaValuta = True Then
                sql = sql & vbCrLf & ",  valute.descrizione"
            End If
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & NomeContabilità & ".DataTransazione, "
            sql = sql & NomeContabilità & ".numeroTransazione, "
            sql = sql & NomeContabilità & ".idsede "
            GoTo l10
        End If

        ' The Valuta branch is the last choice before the default. It sorts by the currency
        ' description first.
        If RaggruppaValuta = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " valute.descrizione"
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & NomeContabilità & ".DataTransazione, "
            sql = sql & NomeContabilità & ".numeroTransazione, "
            sql = sql & NomeContabilità & ".idsede "
            GoTo l10
        End If

        ' With no grouping flag set, the rows are ordered by account item, company name, date,
        ' transaction number and sede. A carry-forward row dated DateStart therefore comes before
        ' that contact's lines in the period.
        sql = sql & vbCrLf & " ORDER BY "

        sql = sql & vbCrLf & " gruppicoge.BudgetItem,contatti.nomesocietà,"
        sql = sql & NomeContabilità & ".DataTransazione, "
        sql = sql & NomeContabilità & ".numeroTransazione, "
        sql = sql & NomeContabilità & ".idsede "
' All ORDER BY options jump here, so the single Open below runs for every shape of the query.
l10:
        On Error GoTo L1
        ErrOpen = False
        ' The recordset is opened with a keyset cursor and pessimistic locking on the shared
        ' connection cn. rrcd1 must be closed before this call, because opening an ADODB recordset
        ' that is already open raises an error, which would then be caught below.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Exit Sub
L1:
        ' ErrOpen is set to True so that callers can tell the load failed. The error text is
        ' shown, and Close_rrcd is called before the routine returns.
        ErrOpen = True
        MsgBox(Err.Description)
        Close_rrcd()
    End Sub

    'qui sotto viene caricata la griglia della pagina delle scritture contabili

    Public Sub Elabora_Mastri_FornitoriReport(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, Optional ByRef C_TipoAnagrafe As Double = 0)
        ' Opens the same two-block result as Elabora_Mastri_Fornitori, with the same filters,
        ' carry-forward rule, GROUP BY and ORDER BY choices. The difference is that positions 16
        ' and 17 carry DareRendiconto and AvereRendiconto instead of the euro amounts, and there
        ' is no Excl option. The carry-forward sums therefore always include every transaction in
        ' the window. The same ByRef adjustment of DataComodo applies.
        If DataComodo > DateStart Then DataComodo = F_DataInizioContab(DateStart)

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = ""
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category,"
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " contatti.nomesocietà as dettagli, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & " Valute.Descrizione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoPrelievi,"
        ' Only these two amount columns differ from the non-report loader. The column names are
        ' fixed by this first SELECT, so a grid bound to EuroDepositi will not find them here.
        sql = sql & vbCrLf & " " & NomeContabilità & ".DareRendiconto,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Spunta, "
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " elencosedi.Città ,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idsedecompetenza,  "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdsedeAmm,  "
        sql = sql & vbCrLf & " " & NomeContabilità & ".SezIva,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".TipoIva, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroFattura,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumerofatturaAcquisto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataFattura,"
        sql = sql & vbCrLf & " gruppicoge.idgruppi"
        'aggiunta del 20200124
        sql = sql & vbCrLf & " , B.città as SedeAmministrativa"
        sql = sql & vbCrLf & "," & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & "," & NomeContabilità & ".idtransazione"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".idcontatto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & ""
        sql = sql & vbCrLf & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo "
        sql = sql & vbCrLf & " INNER JOIN contatti"
        sql = sql & vbCrLf & " ON contatti.IDcontatto = " & NomeContabilità & ".idcontatto "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " INNER JOIN elencosedi "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IdSedeCompetenza = elencosedi.IdSede"

        sql = sql & vbCrLf & " LEFT JOIN valute"
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IDValuta = valute.id "

        'SEDI AMMINISTRATIVE AGGIUNGO AL JOIN 
        'IL RIFERIMENTO PER LA SEDE AMMINISTRATIVA
        'SEGNALATO LUNEDI 30/01/2007
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "

        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione BETWEEN " & StringaData(DateStart)
        sql = sql & vbCrLf & " AND " & StringaData(DateEnd) & ")"
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idcontatto >0)"

        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ") "
        End If
        If IsNt(Id_sede) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = " & Id_sede
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeamm = " & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If
        If IsNt(Id_Valuta) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdValuta = " & Id_Valuta
            sql = sql & vbCrLf & ")"
        End If
        ' 1= fornitori, 2= clienti
        If IsNt(C_TipoAnagrafe) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (contatti.nomesocietà BETWEEN N'"
            sql = sql & Replace(ContoInizio, "'", "''") & "'"
            sql = sql & vbCrLf & " AND N'"
            sql = sql & Replace(ContoFine, "'", "''") & "'"
            sql = sql & vbCrLf & " ) "
        End If



        ' When DataComodo equals DateStart, there is nothing to carry forward, and only the detail
        ' rows are opened.
        If DateStart = DataComodo Then GoTo l100
        sql = sql & vbCrLf & " union SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category,"
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " contatti.nomesocietà, "
        sql = sql & vbCrLf & " " & StringaData(DateStart) & ", "
        sql = sql & vbCrLf & " " & StringaData(DateStart) & ", "
        sql = sql & vbCrLf & " 0 , "
        sql = sql & vbCrLf & " 'Riporto dal periodo precedente',"
        sql = sql & vbCrLf & "'', "
        If RaggruppaValuta Then
            sql = sql & vbCrLf & " Valute.Descrizione, "
        Else
            sql = sql & vbCrLf & " '' , "
        End If

        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".ImportoDepositi) ,"
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".ImportoPrelievi) ,"
        ' The carry-forward totals sum the same two statement columns as the detail block, so that
        ' opening and period amounts line up in positions 16 and 17.
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".DareRendiconto) ,"
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".AvereRendiconto) ,"
        sql = sql & vbCrLf & " 0 , "

        If RaggruppaProgetto Then
            sql = sql & vbCrLf & " progetti.TitoloBreve,"
        Else
            sql = sql & vbCrLf & " '', "
        End If

        If RaggruppaSede Then
            sql = sql & vbCrLf & " elencosedi.Città ,"
        Else
            sql = sql & vbCrLf & " '', "
        End If
        If RaggruppaProgetto Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".Idprogettorendiconto, "
        Else
            sql = sql & vbCrLf & " 0 , "
        End If
        If RaggruppaSede Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".Idsedecompetenza,  "
        Else
            sql = sql & vbCrLf & " 0 , "
        End If

        If RaggruppaSedeAmm Then
            sql = sql & vbCrLf & " " & NomeContabilità & ".IdsedeAmm,  "
        Else
            sql = sql & vbCrLf & " 0 , "
        End If
        sql = sql & vbCrLf & " 0 ,"

        sql = sql & vbCrLf & " ''  , "

        sql = sql & vbCrLf & " 0 ,"

        sql = sql & vbCrLf & " '', "
        sql = sql & vbCrLf & "  '',"
        'agguinto il 22102011
        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
        If RaggruppaSedeAmm Then
            sql = sql & vbCrLf & " B.città "
        Else
            sql = sql & vbCrLf & " ' '  "
        End If
        'aggiunto il 20131003
        sql = sql & vbCrLf & ", 0 ,0"

        sql = sql & vbCrLf & ", " & NomeContabilità & ".idcontatto "

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & ""
        sql = sql & vbCrLf & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo "
        sql = sql & vbCrLf & " INNER JOIN contatti"
        sql = sql & vbCrLf & " ON contatti.IDcontatto = " & NomeContabilità & ".idcontatto "
        sql = sql & vbCrLf & " left JOIN progetti "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN elencosedi "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IdSedeCompetenza = elencosedi.IdSede"
        'aggiunta il 22 11 2010
        sql = sql & vbCrLf & " left JOIN valute"
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IDValuta = valute.id "
        'SEDI AMMINISTRATIVE AGGIUNGO AL JOIN 
        'IL RIFERIMENTO PER LA SEDE AMMINISTRATIVA
        'SEGNALATO LUNEDI 30/01/2007
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "

        sql = sql & vbCrLf & " WHERE"

        ' The window for the summed rows, from DataComodo up to the bound built by
        ' MaggioreStringaData(DateStart), is the same as in the non-report loader.
        sql = sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione between  " & StringaData(DataComodo) & " and " & MaggioreStringaData(DateStart)

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idcontatto >0)"

        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ") "
        End If

        ' 1= fornitori, 2= clienti
        If IsNt(C_TipoAnagrafe) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        If IsNt(Id_sede) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = " & Id_sede
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeamm = " & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If
        If IsNt(Id_Valuta) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdValuta = " & Id_Valuta
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (contatti.nomesocietà BETWEEN N'"
            sql = sql & Replace(ContoInizio, "'", "''") & "'"
            sql = sql & vbCrLf & " AND N'"
            sql = sql & Replace(ContoFine, "'", "''") & "'"
            sql = sql & vbCrLf & " ) "
        End If
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ") "
        End If
        If IsNt(Id_sede) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = " & Id_sede
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " (" & NomeContabilità & ".IdSedeamm = " & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If

        ' There is no NOT EXISTS clause before this GROUP BY, so lines of transactions that touch
        ' the accounts of Id_contoChiusuraE and Id_contoChiusuraP are summed as well.
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " gruppicoge.Category,"
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " contatti.nomesocietà"
        If RaggruppaSedeAmm Then sql = sql & vbCrLf & " , B.città"
        If RaggruppaValuta Then
            sql = sql & vbCrLf & ",  Valute.Descrizione "
        End If
        If RaggruppaProgetto = True Then
            sql = sql & vbCrLf & ", progetti.TitoloBreve"
        End If
        If RaggruppaSede = True Then
            sql = sql & vbCrLf & ", elencosedi.Città"
        End If
        If RaggruppaProgetto Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".Idprogettorendiconto "
        End If
        If RaggruppaSede Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".Idsedecompetenza  "
        End If

        If RaggruppaSedeAmm Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".IdsedeAmm  "
            sql = sql & vbCrLf & ", B.città "
        End If
        'aggiunto il 22102011
        sql = sql & vbCrLf & ", gruppicoge.idgruppi"

        sql = sql & vbCrLf & ", " & NomeContabilità & ".idcontatto "
l100:
        If RaggruppaProgetto = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " progetti.TitoloBreve"
            If RaggruppaSede = True Then
                sql = sql & vbCrLf & ", " & NomeContabilità & ".Idsedecompetenza"
            End If
            If RaggruppaSedeAmm = True Then
                sql = sql & vbCrLf & ", " & NomeContabilità & ".idsedeamm "
            End If
            If RaggruppaValuta = True Then
                sql = sql & vbCrLf & ", valute.descrizione"
            End If
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & NomeContabilità & ".DataTransazione, "
            sql = sql & NomeContabilità & ".numeroTransazione, "
            sql = sql & NomeContabilità & ".idsede "
            GoTo l10
        End If

        If RaggruppaSede = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & NomeContabilità & ".Idsedecompetenza"
            If RaggruppaSedeAmm = True Then
                sql = sql & vbCrLf & ", " & NomeContabilità & ".idsedeamm "
            End If
            If RaggruppaValuta = True Then
                sql = sql & vbCrLf & ",  valute.descrizione"
            End If
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & NomeContabilità & ".DataTransazione, "
            sql = sql & NomeContabilità & ".numeroTransazione, "
            sql = sql & NomeContabilità & ".idsede "
            GoTo l10
        End If

        If RaggruppaSedeAmm = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & NomeContabilità & ".idsedeamm, "
            sql = sql & NomeContabilità & ".Idsedecompetenza"
            If RaggruppaValuta = True Then
                sql = sql & vbCrLf & ",  valute.descrizione"
            End If
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & NomeContabilità & ".DataTransazione, "
            sql = sql & NomeContabilità & ".numeroTransazione, "
            sql = sql & NomeContabilità & ".idsede "
            GoTo l10
        End If

        If RaggruppaValuta = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " valute.descrizione"
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & NomeContabilità & ".DataTransazione, "
            sql = sql & NomeContabilità & ".numeroTransazione, "
            sql = sql & NomeContabilità & ".idsede "
            GoTo l10
        End If

        sql = sql & vbCrLf & " ORDER BY "

        sql = sql & vbCrLf & " gruppicoge.BudgetItem,contatti.nomesocietà,"
        sql = sql & NomeContabilità & ".DataTransazione, "
        sql = sql & NomeContabilità & ".numeroTransazione, "
        sql = sql & NomeContabilità & ".idsede "
l10:
        On Error GoTo L1
        ErrOpen = False
        ' The open and the error handling below behave as in the non-report loader, with ErrOpen
        ' reporting failure to the caller.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Exit Sub
L1:
        ' On failure, the user sees the database message and rrcd1 is closed.
        ErrOpen = True
        MsgBox(Err.Description)
        Close_rrcd()
    End Sub

    ' viene caricata la tabella contenente tutte le scritture dei mastri 
    Public Sub Elabora_Mastri_Dettagli(ByRef DateStart As Date, ByRef DateEnd As Date)
        ' Opens in rrcd1 every ledger line dated between DateStart and DateEnd that has no
        ' positive contact, with the account group description in dettagli. It shares no
        ' carry-forward block or optional filter with the contact loaders, and ignores every Id_
        ' and Raggruppa setting. The rows are sorted first by OrdineBilancio.IDMacro.
        sql = ""

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        ' Because sql starts empty, the text begins with a line break. SQL Server ignores leading
        ' whitespace.
        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category,"
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        ' dettagli here comes from gruppicoge, whereas the contact loaders fill it with the
        ' company name, so the same grid column shows different content.
        sql = sql & vbCrLf & " gruppicoge.dettagli as dettagli, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & " Valute.Descrizione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoPrelievi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".EuroDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".EuroPrelievi, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Spunta, "
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " elencosedi.Città ,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idsedecompetenza,  "
        sql = sql & vbCrLf & " " & NomeContabilità & ".SezIva,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".TipoIva, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroFattura,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumerofatturaAcquisto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataFattura,"
        ' idgruppo and OrdineBilancio.IDMacro are selected here, and idsede and idcontatto are
        ' not. The columns therefore differ from the contact loaders' layout in number and order.
        sql = sql & vbCrLf & " gruppicoge.idgruppo,"
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.idgruppi"
        'aggiunta del 20200124
        sql = sql & vbCrLf & " , B.città as SedeAmministrativa"
        sql = sql & vbCrLf & "," & NomeContabilità & ".idtransazione"

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & ""
        sql = sql & vbCrLf & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " INNER JOIN elencosedi "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IdSedeCompetenza = elencosedi.IdSede"
        ' The currency and OrdineBilancio are inner joined. A line whose currency or macro has no
        ' match is dropped, while the contact loaders keep lines without a currency.
        sql = sql & vbCrLf & " INNER JOIN valute"
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IDValuta = valute.id "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio "
        sql = sql & vbCrLf & " ON GruppiCoGe.IDMacro = OrdineBilancio.IDMacroContiCoge"
        'SEDI AMMINISTRATIVE AGGIUNGO AL JOIN 
        'IL RIFERIMENTO PER LA SEDE AMMINISTRATIVA
        'SEGNALATO LUNEDI 30/01/2007
        'aggiunta del 20200124
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "


        sql = sql & vbCrLf & " WHERE"
        ' The dates are sent as year-month-day text without leading zeros and converted with
        ' CONVERT style 102. For example, month 3 and day 5 are written as -3-5.
        sql = sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione BETWEEN CONVERT(DATETIME, '"
        sql = sql & Year(DateStart) & "-" & Month(DateStart) & "-" & Day(DateStart)
        sql = sql & vbCrLf & " ', 102) AND CONVERT(DATETIME, '"
        sql = sql & Year(DateEnd) & "-" & Month(DateEnd) & "-" & Day(DateEnd)
        sql = sql & vbCrLf & " ', 102))"
        ' NOT (idcontatto > 0) keeps lines with zero or negative contact ids. A NULL idcontatto
        ' makes the test unknown, and NOT of unknown is still unknown, so lines with NULL contacts
        ' are excluded here too.
        sql = sql & vbCrLf & " AND not "
        sql = sql & vbCrLf & " (" & NomeContabilità & ".idcontatto >0)"

        ' Sorting by IDMacro first groups the lines in balance-sheet order, and then by group,
        ' item, description, project and date.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataTransazione "
        On Error GoTo L1
        ErrOpen = False
        ' The open and error handling match the other loaders: ErrOpen is False on success, and on
        ' failure it is True, the message is shown and the recordset is closed.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Exit Sub
L1:
        ErrOpen = True
        MsgBox(Err.Description)
        Close_rrcd()
    End Sub
    ''' <summary>
    ''' Opens in rrcd1 all ledger lines dated between DateStart and DateEnd that have a positive
    ''' contact, optionally limited to one registry type. It adds no carry-forward rows and ignores
    ''' the project, sede, currency and name-range settings. The currency is inner joined, so lines
    ''' without a matching currency are left out. Unlike the other loaders, it sets no error
    ''' handler. A failure in Open goes to the caller, and ErrOpen keeps whatever value it had.
    ''' </summary>
    Public Sub Elabora_Fornitori_Dettagli(ByRef DateStart As Date, ByRef DateEnd As Date, Optional ByRef C_TipoAnagrafe As Double = 0)

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = ""

        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category,"
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " contatti.nomesocietà as dettagli, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & " Valute.Descrizione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoPrelievi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".EuroDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".EuroPrelievi, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Spunta, "
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " elencosedi.Città ,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idsedecompetenza,  "
        sql = sql & vbCrLf & " " & NomeContabilità & ".SezIva,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".TipoIva, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroFattura,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumerofatturaAcquisto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataFattura,"
        ' idcontatto and IdTipoAnagrafica are exposed from contatti, so that callers can break
        ' totals by contact and registry type. This matches the ORDER BY below.
        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
        sql = sql & vbCrLf & " contatti.idcontatto,"
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica "
        'aggiunta del 20200124
        sql = sql & vbCrLf & " , B.città as SedeAmministrativa"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & ""
        sql = sql & vbCrLf & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo "
        sql = sql & vbCrLf & " INNER JOIN contatti"
        sql = sql & vbCrLf & " ON contatti.IDcontatto = " & NomeContabilità & ".idcontatto "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " INNER JOIN elencosedi "
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IdSedeCompetenza = elencosedi.IdSede"
        sql = sql & vbCrLf & " INNER JOIN valute"
        sql = sql & vbCrLf & " ON " & NomeContabilità & ".IDValuta = valute.id "
        'SEDI AMMINISTRATIVE AGGIUNGO AL JOIN 
        'IL RIFERIMENTO PER LA SEDE AMMINISTRATIVA
        'SEGNALATO LUNEDI 30/01/2007
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf & " WHERE"
        ' The date bounds are built in the same unpadded year-month-day form with CONVERT style
        ' 102 as in Elabora_Mastri_Dettagli, and BETWEEN includes both ends.
        sql = sql & vbCrLf & " (" & NomeContabilità & ".DataTransazione BETWEEN CONVERT(DATETIME, '"
        sql = sql & Year(DateStart) & "-" & Month(DateStart) & "-" & Day(DateStart)
        sql = sql & vbCrLf & " ', 102) AND CONVERT(DATETIME, '"
        sql = sql & Year(DateEnd) & "-" & Month(DateEnd) & "-" & Day(DateEnd)
        sql = sql & vbCrLf & " ', 102))"
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idcontatto >0)"

        ' 1= fornitori, 2= clienti
        If IsNt(C_TipoAnagrafe) = False Then
            ' This condition is added only when IsNt reports C_TipoAnagrafe as set. Otherwise
            ' contacts of every type are returned.
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        ' The rows are ordered by account group, then registry type, item and company name.
        ' idcontatto comes before the date, so two contacts with the same company name never
        ' interleave.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,contatti.nomesocietà,"
        sql = sql & vbCrLf & " contatti.idcontatto,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataTransazione "


        ' The recordset is opened keyset and pessimistic like the others. With no handler in this
        ' routine, a failure here is left to the caller, and rrcd1 is not closed.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

    End Sub
End Module
