' Builds report queries over the double-entry ledger, in two ways. Elabora_Saldi_FornitoriRep
' assembles a grouped SELECT of per-contact balances and opens it into rrcd1 on cn. PreparaJournal
' and PreparaJournalCurr each drop the Journal view and recreate it, from PartitaDoppia or from
' EstrazioneDettaglioStampa. All three read module-level state rather than parameters: the
' Raggruppa* flags, Id_sede and the other filters, NomeContabilità, verofalso, and the shared sql
' string. These must be set before a call, and each call overwrites sql.
Imports ADODB
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Sums deposits, withdrawals, euro amounts and report-side Dare/Avere for each account group
    ''' and contact over the date range. It then opens the result keyset/pessimistic into rrcd1. The
    ''' optional grouping by currency, project, competence site and administrative site follows the
    ''' Raggruppa* flags, tested through IsNt. Filters come from ContoInizio/ContoFine, C_Progetto,
    ''' Id_sede and C_TipoAnagrafe. ContoInizio and ContoFine may be rewritten in place.
    ''' </summary>
    Public Sub Elabora_Saldi_FornitoriRep(ByRef DateStart As Date, ByRef DateEnd As Date, ByRef C_Progetto As Double, Optional ByRef C_TipoAnagrafe As Double = 0)

        sql = "SELECT  "
        sql &= vbCrLf & " OrdineBilancio.IDMacro, "
        sql &= vbCrLf & " OrdineBilancio.Natura, "
        sql &= vbCrLf & " GruppiCoGe.idgruppi,"
        sql &= vbCrLf & " gruppicoge.Category,"
        sql &= vbCrLf & " gruppicoge.Number, "
        sql &= vbCrLf & " gruppicoge.Number1, "
        sql &= vbCrLf & " gruppicoge.BudgetItem,"
        sql &= vbCrLf & " gruppicoge.Gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
        sql &= vbCrLf & " gruppicoge.Dettagli, "
        sql &= vbCrLf & " contatti.nomesocietà, "
        ' When currency grouping is off, an empty-string constant takes the column's place, so the
        ' select list keeps the same width and order whichever flags are set.
        If Not IsNt(RaggruppaValuta) Then
            sql &= vbCrLf & " Valute.Descrizione, "
        Else
            sql &= vbCrLf & "'', "
        End If
        ' The ledger table name is spliced into FROM as alias P, so every P. column below reads
        ' from it. Partitadoppia is the fallback when IsNt(NomeContabilità) is True.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        sql &= vbCrLf & " Sum( P.ImportoDepositi) AS [Sum Of ImportoDepositi],"
        sql &= vbCrLf & " Sum( P.ImportoPrelievi) AS [Sum Of ImportoPrelievi],"
        sql &= vbCrLf & " Sum( P.EuroDepositi) AS [Sum Of EuroDepositi],"
        sql &= vbCrLf & " Sum( P.EuroPrelievi) AS [Sum Of EuroPrelievi],"
        sql &= vbCrLf & " Sum( P.DareRendiconto) AS [Sum Of DareRendiconto],"
        sql &= vbCrLf & " Sum( P.AvereRendiconto) AS [Sum Of AvereRendiconto],"
        sql &= vbCrLf & "  P.IsoValuta,"
        ' The exchange rate is averaged across all movements folded into one grouped row, not
        ' taken from any single movement.
        sql &= vbCrLf & " AVG( P.TassoCambio) as TassoCambio,"
        sql &= vbCrLf & " contatti.Indirizzo, "
        sql &= vbCrLf & " contatti.cap, "
        sql &= vbCrLf & " contatti.città as citta, "
        sql &= vbCrLf & " contatti.StatoOProvincia, "
        sql &= vbCrLf & " contatti.codicefiscale, "
        sql &= vbCrLf & " contatti.partitaiva, "

        If Not IsNt(RaggruppaProgetto) Then

            sql &= vbCrLf & " progetti.TitoloBreve,"
        Else
            sql &= vbCrLf & " '', "
        End If
        If Not IsNt(RaggruppaSede) Then

            sql &= vbCrLf & " elencosedi.Città ,"
        Else
            sql &= vbCrLf & " '', "
        End If
        ' The id placeholders are numeric zeros, unlike the text placeholders above, so each
        ' position keeps a consistent type when grouping is off.
        If Not IsNt(RaggruppaProgetto) Then
            sql &= vbCrLf & "  P.Idprogettorendiconto, "
        Else
            sql &= vbCrLf & " 0 , "

        End If
        If Not IsNt(RaggruppaSede) Then
            sql &= vbCrLf & "  P.Idsedecompetenza  "
        Else
            sql &= vbCrLf & " 0  "
        End If
        ' B is a second join to elencosedi on IdSedeAmm, so the administrative site's city can sit
        ' beside the competence site's city.
        If Not IsNt(RaggruppaSedeAmm) Then
            sql &= vbCrLf & " , B.città as SedeAmministrativa"
        Else
            sql &= vbCrLf & ", 0  "
        End If
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " gruppicoge "
        sql &= vbCrLf & " INNER JOIN " & NomeContabilità & " AS P "
        sql &= vbCrLf & " ON gruppicoge.IDGruppo =  P.idgruppo "
        ' These LEFT JOINs keep a movement even with no matching contact, project, site or
        ' currency. The INNER JOINs to gruppicoge and OrdineBilancio drop movements whose group or
        ' macro has no match.
        sql &= vbCrLf & " left JOIN contatti"
        sql &= vbCrLf & " ON contatti.IDcontatto =  P.idcontatto "
        sql &= vbCrLf & " left JOIN progetti "
        sql &= vbCrLf & " ON  P.idprogettorendiconto = progetti.ID "
        sql &= vbCrLf & " left JOIN elencosedi "
        sql &= vbCrLf & " ON  P.IdSedeCompetenza = elencosedi.IdSede"
        sql &= vbCrLf & " left JOIN valute"
        sql &= vbCrLf & " ON  P.IDValuta = valute.id "
        sql &= vbCrLf & " INNER JOIN OrdineBilancio "
        sql &= vbCrLf & " ON GruppiCoGe.IDMacro = OrdineBilancio.IDMacroContiCoge"
        sql &= vbCrLf & " left JOIN elencosedi as B ON  P.IdSedeAmm = B.IdSede "


        sql &= vbCrLf & " where "

        ' Dates are written as year-month-day without zero padding, so month 3 and day 5 give
        ' "-3-5". CONVERT style 102 reads that year-first order on both bounds, and BETWEEN
        ' includes both ends.
        sql &= vbCrLf & " ( P.DataTransazione BETWEEN CONVERT(DATETIME, '" & Year(DateStart) & "-" & Month(DateStart) & "-" & Day(DateStart)
        sql &= vbCrLf & " ', 102) AND CONVERT(DATETIME, '" & Year(DateEnd) & "-" & Month(DateEnd) & "-" & Day(DateEnd)
        sql &= vbCrLf & " ', 102))"
        sql &= vbCrLf & " AND "
        sql &= vbCrLf & " ( "
        ' Only movements attached to a contact (idcontatto above zero) count, because the report
        ' is per contact.
        sql &= vbCrLf & "  P.idcontatto >0)"


        ' A single bound becomes an exact-name range. If the bounds arrive reversed, Stringa swaps
        ' them, so "M" to "C" becomes "C" to "M" and BETWEEN still matches.
        If Not IsNt(ContoInizio) Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            sql &= vbCrLf & " AND "
            ' Single quotes are doubled so a name such as O'Neil stays inside the literal. The N
            ' prefix keeps it a Unicode string.
            sql &= vbCrLf & " (contatti.nomesocietà" & " BETWEEN N'" + Replace(ContoInizio, "'", "''") + "'"
            sql &= vbCrLf & " AND N'" + Replace(ContoFine, "'", "''") + "'"
            sql &= vbCrLf & " ) "

        End If

        ' C_Progetto is concatenated as a number. The filter applies only when IsNt(C_Progetto) is
        ' False.
        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " AND "
            sql &= vbCrLf & " ( P.Idprogettorendiconto = " & C_Progetto
            sql &= vbCrLf & ") "
        End If

        If Not IsNt(Id_sede) Then
            sql &= vbCrLf & " AND"
            sql &= vbCrLf & " ( P.IdSedeCompetenza = " & Id_sede
            sql &= vbCrLf & ")"
        End If

        ' With the default of 0, this block adds a type filter only when IsNt(C_TipoAnagrafe) is
        ' False.
        If Not IsNt(C_TipoAnagrafe) Then
            sql &= vbCrLf & " AND"
            sql &= vbCrLf & " (contatti.Idtipoanagrafica= " & C_TipoAnagrafe
            sql &= vbCrLf & ")"
        End If

        ' Each non-aggregated real column in the SELECT is listed here. Constant placeholders need
        ' no grouping, so only the active Raggruppa* columns are appended below.
        sql &= vbCrLf & " group by "
        sql &= vbCrLf & " OrdineBilancio.IDMacro, "
        sql &= vbCrLf & " OrdineBilancio.Natura, "
        sql &= vbCrLf & " GruppiCoGe.idgruppi,"
        sql &= vbCrLf & " gruppicoge.Category,"
        sql &= vbCrLf & " gruppicoge.Number, "
        sql &= vbCrLf & " gruppicoge.Number1, "
        sql &= vbCrLf & " gruppicoge.BudgetItem,"
        sql &= vbCrLf & " gruppicoge.Gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
        sql &= vbCrLf & " gruppicoge.Dettagli, "

        sql &= vbCrLf & "  P.IsoValuta,"
        sql &= vbCrLf & " contatti.Indirizzo, "
        sql &= vbCrLf & " contatti.cap, "
        sql &= vbCrLf & " contatti.città, "
        sql &= vbCrLf & " contatti.StatoOProvincia, "
        sql &= vbCrLf & " contatti.codicefiscale, "
        sql &= vbCrLf & " contatti.partitaiva, "
        sql &= vbCrLf & " contatti.nomesocietà "

        ' These conditions mirror the SELECT branches, so every grouped column the SELECT shows
        ' also appears here.
        If Not IsNt(RaggruppaValuta) Then
            sql &= vbCrLf & ",  Valute.Descrizione "
        End If
        If Not IsNt(RaggruppaProgetto) Then
            sql &= vbCrLf & ", progetti.TitoloBreve"
        End If

        If Not IsNt(RaggruppaSede) Then
            sql &= vbCrLf & ", elencosedi.Città"
            sql &= vbCrLf & ",  P.Idsedecompetenza  "
        End If


        If Not IsNt(RaggruppaProgetto) Then
            sql &= vbCrLf & ",  P.Idprogettorendiconto "
        End If

        If Not IsNt(RaggruppaSedeAmm) Then
            sql &= vbCrLf & " , B.città"
        End If

        ' When verofalso is set, a contact/group row is kept only if either balance is nonzero.
        ' Deposits 100 and withdrawals 100 in both currency and euro give 0 and 0, and the row is
        ' dropped.
        If verofalso Then
            sql &= vbCrLf & " having "
            sql &= vbCrLf & " (((Sum( P.ImportoDepositi) -"
            sql &= vbCrLf & " Sum( P.ImportoPrelievi) <>0)"
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " Sum( P.EuroDepositi) -"
            sql &= vbCrLf & " Sum( P.EuroPrelievi) <>0))"
        End If
        ' Rows come out by macro, nature, group, budget item and company name. The cascade below
        ' then appends site, project and currency keys in that fixed order for the active flags.
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " OrdineBilancio.IDMacro, "
        sql &= vbCrLf & " OrdineBilancio.Natura, "
        sql &= vbCrLf & " GruppiCoGe.idgruppi,"
        sql &= vbCrLf & " gruppicoge.BudgetItem,"
        sql &= vbCrLf & " contatti.nomesocietà "

        ' Each branch matches one combination of the three flags. Site alone appends
        ' P.Idsedecompetenza. Site with project appends the site and then TitoloBreve, and so on,
        ' keeping site before project before currency.
        If Not IsNt(RaggruppaSede) And IsNt(RaggruppaProgetto) And IsNt(RaggruppaValuta) Then
            sql &= vbCrLf & ",  "
            sql &= vbCrLf & "  P.Idsedecompetenza"

        Else

            If Not IsNt(RaggruppaSede) And Not IsNt(RaggruppaProgetto) And IsNt(RaggruppaValuta) Then
                sql &= vbCrLf & ",  P.Idsedecompetenza, "
                sql &= vbCrLf & " progetti.TitoloBreve"

            Else

                If Not IsNt(RaggruppaSede) And Not IsNt(RaggruppaProgetto) And Not IsNt(RaggruppaValuta) Then
                    sql &= vbCrLf & ",  P.Idsedecompetenza, "
                    sql &= vbCrLf & " progetti.TitoloBreve,"
                    sql &= vbCrLf & " Valute.descrizione"

                Else
                    If IsNt(RaggruppaSede) And Not IsNt(RaggruppaProgetto) And Not IsNt(RaggruppaValuta) Then
                        sql &= vbCrLf & ", progetti.TitoloBreve,"
                        sql &= vbCrLf & " Valute.descrizione "

                    Else

                        If Not IsNt(RaggruppaSede) And IsNt(RaggruppaProgetto) And Not IsNt(RaggruppaValuta) Then
                            sql &= vbCrLf & ",  P.Idsedecompetenza, "
                            sql &= vbCrLf & " Valute.descrizione"

                        Else
                            If IsNt(RaggruppaSede) And IsNt(RaggruppaProgetto) And Not IsNt(RaggruppaValuta) Then
                                sql &= vbCrLf & ","
                                sql &= vbCrLf & " Valute.descrizione "

                            Else

                                If IsNt(RaggruppaSede) And Not IsNt(RaggruppaProgetto) And IsNt(RaggruppaValuta) Then
                                    sql &= vbCrLf & " ,"
                                    sql &= vbCrLf & " progetti.TitoloBreve "
                                End If

                            End If

                        End If

                    End If

                End If

            End If

        End If

        ' If the open fails, control jumps to Close_rrcd and the sub returns without raising. The
        ' Exit Sub keeps a successful open from falling into that cleanup.
        On Error GoTo Etic_Err
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Exit Sub
Etic_Err:
        Close_rrcd()


    End Sub
    ''' <summary>
    ''' Recreates the Journal view over PartitaDoppia rows between DataIn and DataFin, with the
    ''' contact name joined in. It is filtered by project, sites and currency from the module state.
    ''' RefreshLinks runs after the CREATE.
    ''' </summary>
    Public Sub PreparaJournal(ByVal DataIn As Date, ByVal DataFin As Date)

        ' Errors are ignored here so that dropping a Journal view that does not yet exist does not
        ' stop the rebuild.
        On Error Resume Next
        sql = "Drop View Journal"
        EseguiSqlComm(sql)

        sql = "Create view Journal as ("
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & "  PartitaDoppia.DataTransazione"
        sql &= vbCrLf & " , PartitaDoppia.NumeroTransazione"
        sql &= vbCrLf & " , PartitaDoppia.idgruppo"
        sql &= vbCrLf & " , PartitaDoppia.IDConto"
        sql &= vbCrLf & " , C.NomeSocietà"
        ' Here the flags are tested directly as truth values. When a flag is off, a constant with
        ' the same alias (1001 or 0) keeps the view's column names stable.
        If RaggruppaValuta Then
            sql &= vbCrLf & ", PartitaDoppia.IdValuta"
        Else
            sql &= vbCrLf & ", 1001 as IdValuta"
        End If
        If RaggruppaProgetto Then
            sql &= vbCrLf & ", PartitaDoppia.idprogettorendiconto"
        Else
            sql &= vbCrLf & ", 0 as idprogettorendiconto"
        End If
        sql &= vbCrLf & " , PartitaDoppia.IdProgetto"
        sql &= vbCrLf & " , PartitaDoppia.IdSede"
        If RaggruppaSedeAmm Then
            sql &= vbCrLf & ", PartitaDoppia.idsedeamm"
        Else
            sql &= vbCrLf & ", 0 as idsedeamm"
        End If

        If RaggruppaSede Then
            sql &= vbCrLf & ", PartitaDoppia.idsedecompetenza"
        Else
            sql &= vbCrLf & ", 0 as idsedecompetenza"
        End If

        sql &= vbCrLf & " , PartitaDoppia.Description"
        sql &= vbCrLf & " , PartitaDoppia.NrPr as Ref_Nr"
        sql &= vbCrLf & " , PartitaDoppia.DataReport"
        sql &= vbCrLf & " , PartitaDoppia.DataFattura"
        sql &= vbCrLf & " , PartitaDoppia.NumeroFattura"
        sql &= vbCrLf & " , PartitaDoppia.NumeroFatturaAcquisto"
        sql &= vbCrLf & " , PartitaDoppia.ImportoDepositi"
        sql &= vbCrLf & " , PartitaDoppia.ImportoPrelievi"
        sql &= vbCrLf & " , PartitaDoppia.EuroDepositi"
        sql &= vbCrLf & " , PartitaDoppia.EuroPrelievi"
        ' Every row is labelled Euro, whatever IdValuta holds.
        sql &= vbCrLf & " , 'Euro' as IsoValuta"
        sql &= vbCrLf & " FROM PartitaDoppia"
        sql &= vbCrLf & " LEFT JOIN Contatti C on PartitaDoppia.idcontatto=c.idcontatto"


        sql &= vbCrLf & " WHERE "
        sql &= vbCrLf & " (PartitaDoppia.DataTransazione Between " & StringaData(DataIn)
        sql &= vbCrLf & "  And " & StringaData(DataFin)
        sql &= vbCrLf & ") "

        If Not IsNt(Id_Progetto) Then
            sql &= vbCrLf & " AND "
            sql &= vbCrLf & " ( PartitaDoppia.Idprogettorendiconto = "
            sql &= vbCrLf & Id_Progetto
            sql &= vbCrLf & ") "
        End If


        ' With Escluso set and Id_sede 4, a row with competence site 4 and administrative site 1
        ' is left out, while a row with administrative site 4 is kept. Without Escluso, a match on
        ' either site is enough.
        If Not IsNt(Id_sede) And Escluso Then
            sql &= vbCrLf & " and ("
            sql &= vbCrLf & " (PartitaDoppia.idsedecompetenza= " & Id_sede & " and not PartitaDoppia.idsedeamm = 1)"
            sql &= vbCrLf & "  Or  ( PartitaDoppia.idsedeamm= " & Id_sede & ")"
            sql &= vbCrLf & "   )"
        Else
            If Not IsNt(Id_sede) Then
                sql &= vbCrLf & " AND"

                sql &= vbCrLf & " (PartitaDoppia.IdSedeCompetenza = " & Id_sede & " OR  PartitaDoppia.idsedeamm= " & Id_sede & "   )"

            End If

        End If

        If Not IsNt(Id_SedeAmm) Then
            sql &= vbCrLf & " AND"

            sql &= vbCrLf & " ( PartitaDoppia.IdSedeamm = "

            sql &= vbCrLf & Id_SedeAmm

            sql &= vbCrLf & ")"
        End If


        If Not IsNt(Id_Valuta) Then
            sql &= vbCrLf & " AND"
            sql &= vbCrLf & " ( PartitaDoppia.IdValuta = "
            sql &= vbCrLf & Id_Valuta
            sql &= vbCrLf & ")"
        End If


        sql &= vbCrLf & ")"


        ' From here any failure shows its message and Resume Next carries on with the following
        ' statement. If the CREATE fails, RefreshLinks still runs.
        On Error GoTo ERRORE
        EseguiSqlComm(sql)
        RefreshLinks()
        Exit Sub
ERRORE:
        MsgBox(Err.Description)

        Resume Next

    End Sub
    ''' <summary>
    ''' Recreates Journal from EstrazioneDettaglioStampa instead of PartitaDoppia. Every row is
    ''' labelled with the caller's currency code Curr rather than Euro.
    ''' </summary>
    Public Sub PreparaJournalCurr(ByVal DataIn As Date, ByVal DataFin As Date, ByVal Curr As String)

        On Error Resume Next
        sql = "Drop View Journal"
        EseguiSqlComm(sql)

        sql = "Create view Journal as ("
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & "   DataTransazione"
        sql &= vbCrLf & " ,  NumeroTransazione"
        sql &= vbCrLf & " ,  idgruppo"
        sql &= vbCrLf & " ,  IDConto"
        sql &= vbCrLf & " ,  NomeSocietà"
        sql &= vbCrLf & " ,  IdValuta"
        sql &= vbCrLf & " ,  idprogettorendiconto"
        sql &= vbCrLf & " ,  IdProgetto"
        sql &= vbCrLf & " ,  IdSede"
        sql &= vbCrLf & " ,  IdSedeAmm"
        sql &= vbCrLf & " ,  IdSedeCompetenza"
        sql &= vbCrLf & " ,  Description"
        sql &= vbCrLf & " ,  Ref_Nr"
        sql &= vbCrLf & " ,  DataReport"
        sql &= vbCrLf & " ,  DataFattura"
        sql &= vbCrLf & " ,  NumeroFatturaAcquisto"
        sql &= vbCrLf & " ,  ImportoDepositi"
        sql &= vbCrLf & " ,  ImportoPrelievi"
        ' The local-currency columns are renamed to EuroDepositi/EuroPrelievi, matching the amount
        ' column names in PreparaJournal's view.
        sql &= vbCrLf & " ,  DareBLoco as EuroDepositi"
        sql &= vbCrLf & " ,  AvereBLoco as EuroPrelievi"
        ' Doubling single quotes keeps a Curr value containing an apostrophe inside its string
        ' literal.
        sql &= vbCrLf & " , '" & Replace(Curr, "'", "''") & "' as IsoValuta"
        sql &= vbCrLf & " FROM EstrazioneDettaglioStampa"
        sql &= vbCrLf & ")"


        ' Unlike PreparaJournal, this runs the CREATE directly on cn. On failure it shows the
        ' message, writes the statement out through SalvaInTxtComando, and then resumes with the
        ' next statement.
        On Error GoTo ERRORE
        cn.Execute(sql)
        RefreshLinks()
        Exit Sub
ERRORE:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

End Module
