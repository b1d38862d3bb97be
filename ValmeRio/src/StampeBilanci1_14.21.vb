' Builds and runs the ledger-detail query for an account-ledger report, leaving the result open in
' the shared recordset rrcd1 on connection cn. Elabora_MastriRep reads its filters from
' module-level state (ContoInizio, ContoFine, Id_sede, Id_SedeAmm, Id_Valuta, the Raggruppa flags,
' NomeContabilità) and writes back into some of it, so callers must set these first and may find
' them changed afterwards. The query lists each matching posting between DateStart and DateEnd.
' When DataComodo ends up different from DateStart, a UNION adds summed opening-balance rows per
' account group, split further by whichever Raggruppa flags are on. An ORDER BY chosen from the
' same flags keeps each account's rows together.
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' All parameters are ByRef, but only DataComodo is reassigned here, so the caller sees the
    ''' adjusted start of the balance window after the call.
    ''' </summary>
    Public Sub Elabora_MastriRep(ByRef DataComodo As Date, _
   ByRef DateStart As Date, _
   ByRef DateEnd As Date, _
   ByRef C_Progetto As Double)

        ' The ledger table name is spliced directly into both FROM clauses, so it must name an
        ' existing table; when IsNt reports it unset, Partitadoppia is used.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        sql = ""
        ' The select list has 36 columns, and UNION matches columns by position, so any column
        ' added here must be added at the same position in the balance SELECT below.
        sql = " SELECT  "

        sql &= vbCrLf & " gruppicoge.Category,"
        sql &= vbCrLf & " gruppicoge.Number, "
        sql &= vbCrLf & " gruppicoge.Number1, "
        sql &= vbCrLf & " gruppicoge.BudgetItem,"
        sql &= vbCrLf & " gruppicoge.Gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
        sql &= vbCrLf & " gruppicoge.Dettagli, "

        sql &= vbCrLf & "  P.DataTransazione, "
        sql &= vbCrLf & "  P.DataReport, "
        sql &= vbCrLf & "  P.NumeroTransazione,"

        sql &= vbCrLf & "  P.Description, "
        sql &= vbCrLf & "  P.Ref_Nr, "

        sql &= vbCrLf & " Valute.Descrizione, "

        sql &= vbCrLf & "  P.ImportoDepositi,"
        sql &= vbCrLf & "  P.ImportoPrelievi,"
        sql &= vbCrLf & "  P.EuroDepositi,"
        sql &= vbCrLf & "  P.EuroPrelievi, "
        sql &= vbCrLf & "  P.DareRendiconto,"
        sql &= vbCrLf & "  P.AvereRendiconto, "
        sql &= vbCrLf & "  P.IsoValuta,"

        sql &= vbCrLf & "  P.TassoCambio,"

        sql &= vbCrLf & "  P.Spunta, "

        sql &= vbCrLf & " progetti.TitoloBreve,"
        sql &= vbCrLf & " elencosedi.Città ,"

        sql &= vbCrLf & "  P.Idprogettorendiconto, "
        sql &= vbCrLf & "  P.Idsedecompetenza,  "
        sql &= vbCrLf & "  P.IdsedeAmm,  "
        sql &= vbCrLf & "  P.SezIva,"
        sql &= vbCrLf & "  P.TipoIva, "
        sql &= vbCrLf & "  P.NumeroFattura,"
        sql &= vbCrLf & "  P.NumerofatturaAcquisto, "
        sql &= vbCrLf & "  P.DataFattura,"
        sql &= vbCrLf & " gruppicoge.idgruppi"

        ' The second join to elencosedi, aliased B, resolves the administrative site separately
        ' from the competence site joined as elencosedi.
        sql &= vbCrLf & " , B.città as SedeAmministrativa"

        sql &= vbCrLf & ", P.idsede"
        sql &= vbCrLf & ", P.idtransazione"


        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " gruppicoge "
        ' Inner joins to conti and valute drop postings with no matching account or currency,
        ' while the left joins keep postings that have no project or site.
        sql &= vbCrLf & " INNER JOIN " & NomeContabilità & " AS P "
        sql &= vbCrLf & " ON gruppicoge.IDGruppo =  P.idgruppo "

        sql &= vbCrLf & " left JOIN progetti "
        sql &= vbCrLf & " ON  P.idprogettorendiconto = progetti.ID "

        sql &= vbCrLf & " inner JOIN conti "
        sql &= vbCrLf & " ON  P.idconto = conti.IDconto "

        sql &= vbCrLf & " left JOIN elencosedi "
        sql &= vbCrLf & " ON  P.IdSedeCompetenza = elencosedi.IdSede"

        sql &= vbCrLf & " INNER JOIN valute"
        sql &= vbCrLf & " ON  P.IdValuta = valute.id "

        sql &= vbCrLf & " left JOIN elencosedi as B ON  P.IdSedeAmm = B.IdSede "

        sql &= vbCrLf & " where "
        ' BETWEEN includes both ends, so postings dated exactly DateStart or DateEnd are listed;
        ' StringaData supplies the date literals.
        sql &= vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(DateStart) & vbCrLf _
            & " AND " & StringaData(DateEnd) & ")"
        ' When only ContoInizio is set, ContoFine is copied from it so the range covers one
        ' account. Reversed bounds are swapped through Stringa; for example, a start of 5100 and
        ' an end of 4000 become 4000 to 5100. These are shared variables, so the swap persists for
        ' later code.
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) = True Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If
            ' Aggiunto il 26/04/2007
            sql = sql & vbCrLf & " AND "
            ' Single quotes are doubled so an account code containing an apostrophe stays inside
            ' the N'...' literal.
            sql = sql & vbCrLf & " (gruppicoge.BudgetItem " _
                & "BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
            sql = sql & vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
            sql = sql & vbCrLf & " ) "
        End If

        ' The numeric filters are appended only when IsNt is False for their value, and each adds
        ' one more AND condition to the detail rows.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " ( P.Idprogettorendiconto = " & C_Progetto
            sql = sql & vbCrLf & ") "

        End If

        If IsNt(Id_sede) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " ( P.IdSedeCompetenza = " & Id_sede
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " ( P.IdSedeamm = " & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(Id_Valuta) = False Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " ( P.IdValuta = " & Id_Valuta
            sql = sql & vbCrLf & ")"
        End If

        ' A balance start later than DateStart is replaced with what F_DataInizioContab returns
        ' for DateStart, and the caller's variable changes too.
        If DataComodo > DateStart Then DataComodo = F_DataInizioContab(DateStart)

        ' Equal dates mean there is nothing before the period to carry forward, so no balance rows
        ' are added.
        If DateStart = DataComodo Then
        Else

            ' The balance rows fill the detail columns with constants: DataTransazione and
            ' DataReport both become DateStart, and NumeroTransazione becomes 0. Ordering by date
            ' and then number therefore places them at the start of each account's period, ahead
            ' of same-day postings numbered above zero.
            sql = sql & vbCrLf & " union SELECT  "
            sql = sql & vbCrLf & " gruppicoge.Category,"
            sql = sql & vbCrLf & " gruppicoge.Number, "
            sql = sql & vbCrLf & " gruppicoge.Number1, "
            sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
            sql = sql & vbCrLf & " gruppicoge.Gruppi, "
            sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
            sql = sql & vbCrLf & " gruppicoge.Dettagli, "

            sql = sql & vbCrLf & " "
            sql = sql & vbCrLf & " "
            sql = sql & StringaData(DateStart) & ", "
            sql = sql & StringaData(DateStart) & ", "

            sql = sql & vbCrLf & " 0 , "
            sql = sql & vbCrLf & " 'Balance from previous period ',"
            sql = sql & vbCrLf & "'', "

            ' Each Raggruppa flag either selects the real column, which is also put in GROUP BY so
            ' the balance splits by that value, or a constant '' or 0, which collapses those
            ' values into one balance row.
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " Valute.Descrizione, "
            Else
                sql = sql & vbCrLf & " '' , "
            End If

            ' The six amount columns are summed over the balance window, so each balance row
            ' carries the totals of all matching earlier postings.
            sql = sql & vbCrLf & " Sum( P.ImportoDepositi) ,"
            sql = sql & vbCrLf & " Sum( P.ImportoPrelievi) ,"
            sql = sql & vbCrLf & " Sum( P.EuroDepositi) ,"
            sql = sql & vbCrLf & " Sum( P.EuroPrelievi) ,"

            sql = sql & vbCrLf & " Sum( P.DareRendiconto) ,"
            sql = sql & vbCrLf & " Sum( P.AvereRendiconto) ,"
            ' IsoValuta is always selected and grouped, so balances in different currencies are
            ' never added together, even when RaggruppaValuta is off.
            sql = sql & vbCrLf & "  P.IsoValuta,"
            sql = sql & vbCrLf & " 0 ,"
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
                sql = sql & vbCrLf & "  P.Idprogettorendiconto, "
            Else
                sql = sql & vbCrLf & " 0 , "
            End If

            If RaggruppaSede Then
                sql = sql & vbCrLf & "  P.Idsedecompetenza,  "
            Else
                sql = sql & vbCrLf & " 0 , "
            End If

            If RaggruppaSedeAmm Then
                sql = sql & vbCrLf & "  P.IdsedeAmm,  "
            Else
                sql = sql & vbCrLf & " 0 , "
            End If

            ' These constants fill TassoCambio through DataFattura in order, keeping the column
            ' count aligned with the detail SELECT.
            sql = sql & vbCrLf & " 0 ,"
            sql = sql & vbCrLf & " ''  , "
            sql = sql & vbCrLf & " 0 ,"
            sql = sql & vbCrLf & " '', "
            sql = sql & vbCrLf & "  '',"
            sql = sql & vbCrLf & " gruppicoge.idgruppi,"
            ' B.città must be grouped whenever it is selected, so it is tied to the same flag as
            ' IdsedeAmm in GROUP BY.
            If RaggruppaSedeAmm = True Then
                sql = sql & vbCrLf & " B.città "
            Else
                sql = sql & vbCrLf & " ' '  "
            End If
            ' These two zeros fill the idsede and idtransazione positions, which have no single
            ' value for an aggregated row.
            sql = sql & vbCrLf & ", 0 ,0"

            ' The same joins as the detail query are repeated so that the balance rows obey the
            ' same account, currency and site matching.
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " gruppicoge "
            sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & " AS P "
            sql = sql & vbCrLf & " ON gruppicoge.IDGruppo =  P.idgruppo "

            sql = sql & vbCrLf & " left JOIN progetti "
            sql = sql & vbCrLf & " ON  P.idprogettorendiconto = progetti.ID "

            sql = sql & vbCrLf & " inner JOIN conti "
            sql = sql & vbCrLf & " ON  P.idconto = conti.IDconto "

            sql = sql & vbCrLf & " left JOIN elencosedi "
            sql = sql & vbCrLf & " ON  P.IdSedeCompetenza = elencosedi.IdSede"

            sql = sql & vbCrLf & " INNER JOIN valute"
            sql = sql & vbCrLf & " ON  P.IdValuta = valute.id "

            sql = sql & vbCrLf & " left JOIN elencosedi as B ON  P.IdSedeAmm = B.IdSede "
            sql = sql & vbCrLf & " where "
            ' The balance window runs from DataComodo up to the bound MaggioreStringaData builds
            ' from DateStart, rather than the detail range.
            sql = sql & vbCrLf & " ( P.DataTransazione between  " _
                & StringaData(DataComodo) & " and " & MaggioreStringaData(DateStart)
            sql = sql & vbCrLf & ")"

            If IsNt(ContoInizio) = False Then
                If IsNt(ContoFine) = True Then ContoFine = ContoInizio
                Stringa = ContoInizio
                If ContoInizio > ContoFine Then
                    ContoInizio = ContoFine
                    ContoFine = Stringa
                End If
                ' Aggiunto il 26/04/2007
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " (gruppicoge.BudgetItem " _
                    & "BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
                sql = sql & vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
                sql = sql & vbCrLf & " ) "
            End If

            If IsNt(ContoInizio) = False Then
                If IsNt(ContoFine) = True Then ContoFine = ContoInizio
                Stringa = ContoInizio
                If ContoInizio > ContoFine Then
                    ContoInizio = ContoFine
                    ContoFine = Stringa
                End If
                ' Aggiunto il 26/04/2007
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " (gruppicoge.BudgetItem " _
                    & "BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
                sql = sql & vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
                sql = sql & vbCrLf & " ) "
            End If

            ' The same project, site and currency filters are applied, so the opening balance
            ' covers the same subset of postings as the detail rows.
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " ( P.Idprogettorendiconto = " & C_Progetto
                sql = sql & vbCrLf & ") "

            End If

            If IsNt(Id_sede) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " ( P.IdSedeCompetenza = " & Id_sede
                sql = sql & vbCrLf & ")"
            End If

            If IsNt(Id_SedeAmm) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " ( P.IdSedeamm = " & Id_SedeAmm
                sql = sql & vbCrLf & ")"
            End If

            If IsNt(Id_Valuta) = False Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " ( P.IdValuta = " & Id_Valuta
                sql = sql & vbCrLf & ")"
            End If

            ' Apart from IsoValuta and the group columns, only columns selected under an active
            ' Raggruppa flag are grouped, which matches the SELECT so the aggregate stays valid.
            sql = sql & vbCrLf & " group by "
            sql = sql & vbCrLf & "  P.IsoValuta,"
            sql = sql & vbCrLf & " gruppicoge.Category,"
            sql = sql & vbCrLf & " gruppicoge.Number, "
            sql = sql & vbCrLf & " gruppicoge.Number1, "
            sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
            sql = sql & vbCrLf & " gruppicoge.Gruppi, "
            sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
            sql = sql & vbCrLf & " gruppicoge.Dettagli "
            If RaggruppaValuta Then
                sql = sql & vbCrLf & ",  Valute.Descrizione "
            End If

            If RaggruppaProgetto Then
                sql = sql & vbCrLf & ", progetti.TitoloBreve"
            End If

            If RaggruppaSede Then
                sql = sql & vbCrLf & ", elencosedi.Città"
            End If

            If RaggruppaProgetto Then
                sql = sql & vbCrLf & ",  P.Idprogettorendiconto "

            End If
            If RaggruppaSede Then
                sql = sql & vbCrLf & ",  P.Idsedecompetenza  "
            End If
            If RaggruppaSedeAmm Then
                sql = sql & vbCrLf & ",  P.IdsedeAmm  "
                sql = sql & vbCrLf & ", B.città "
            End If

            ' idgruppi is grouped because it is selected as a plain column, although each account
            ' group row should yield a single value.
            sql = sql & vbCrLf & ", gruppicoge.idgruppi"

        End If


        ' The ORDER BY applies to the whole UNION. BudgetItem always comes first, then the active
        ' grouping columns, with project before site, then administrative site, then currency.
        ' DataTransazione, numeroTransazione and idsede come last for a stable chronological order
        ' within each group.
        If RaggruppaProgetto = True Then
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
            sql = sql & vbCrLf & " "
            sql = sql & vbCrLf & " "

            sql = sql & vbCrLf & " progetti.TitoloBreve"
            If RaggruppaSede = True Then
                sql = sql & vbCrLf & ",  P.Idsedecompetenza"
            End If
            If RaggruppaSedeAmm = True Then
                sql = sql & vbCrLf & ",  P.idsedeamm "
            End If

            If RaggruppaValuta = True Then
                sql = sql & vbCrLf & ", valute.descrizione"
            End If
            sql = sql & vbCrLf & ","
            sql = sql & vbCrLf & " P.DataTransazione, "
            sql = sql & vbCrLf & " P.numeroTransazione, "
            sql = sql & vbCrLf & " P.idsede "

        Else
            ' Without project grouping, the competence site follows BudgetItem, and the
            ' administrative site and currency are added only when their flags are on.
            If RaggruppaSede = True Then
                sql = sql & vbCrLf & " ORDER BY "
                sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
                sql = sql & vbCrLf & " P.Idsedecompetenza "
                If RaggruppaSedeAmm = True Then
                    sql = sql & vbCrLf & ",  P.idsedeamm "
                End If
                If RaggruppaValuta = True Then
                    sql = sql & vbCrLf & ",  valute.descrizione"
                End If
                sql = sql & vbCrLf & ", "
                sql = sql & vbCrLf & " "
                sql = sql & vbCrLf & " "
                sql = sql & vbCrLf & " P.DataTransazione, "
                sql = sql & vbCrLf & " P.numeroTransazione, "
                sql = sql & vbCrLf & " P.idsede "

            Else
                ' With only administrative-site grouping, idsedeamm comes before Idsedecompetenza,
                ' so competence sites are nested inside each administrative site.
                If RaggruppaSedeAmm = True Then
                    sql = sql & vbCrLf & " ORDER BY "
                    sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
                    sql = sql & vbCrLf & " P.idsedeamm, "
                    sql = sql & vbCrLf & " P.Idsedecompetenza"
                    sql = sql & vbCrLf & " "
                    sql = sql & vbCrLf & " "
                    If RaggruppaValuta = True Then
                        sql = sql & vbCrLf & ",  valute.descrizione"
                    End If
                    sql = sql & vbCrLf & ", "
                    sql = sql & vbCrLf & " P.DataTransazione, "
                    sql = sql & vbCrLf & " P.numeroTransazione, "
                    sql = sql & vbCrLf & " P.idsede "

                Else
                    ' With currency grouping alone, each account's rows are split by currency
                    ' description before the chronological columns.
                    If RaggruppaValuta = True Then
                        sql = sql & vbCrLf & " ORDER BY "
                        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
                        sql = sql & vbCrLf & " "
                        sql = sql & vbCrLf & " "

                        sql = sql & vbCrLf & " valute.descrizione,"
                        sql = sql & vbCrLf & " P.DataTransazione, "
                        sql = sql & vbCrLf & " P.numeroTransazione, "
                        sql = sql & vbCrLf & " P.idsede "

                    Else
                        ' With no grouping flag set, rows are ordered only by account code and
                        ' then chronologically.
                        sql = sql & vbCrLf & " ORDER BY "
                        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
                        sql = sql & vbCrLf & " "
                        sql = sql & vbCrLf & " "
                        sql = sql & vbCrLf & " P.DataTransazione, "
                        sql = sql & vbCrLf & " P.numeroTransazione, "
                        sql = sql & vbCrLf & " P.idsede "

                    End If
                End If
            End If

        End If

L4:
        On Error GoTo L4
        ' ErrOpen is reset before the attempt so callers can tell whether this open failed.
        ErrOpen = False
        ' A keyset cursor with pessimistic locking makes rrcd1 navigable and updatable by the
        ' caller. ADO requires rrcd1 to be closed before it can be opened again.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


    End Sub
End Module
