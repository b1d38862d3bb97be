' Builds and opens a recordset of per-contact ledger rows for a date range, drawn from the ledger
' table named in NomeContabilità and joined to account groups, contacts, projects, offices and
' currencies. Filters come partly from the parameters and partly from shared module state
' (Id_sede, Id_SedeAmm, Id_Valuta, ContoInizio, ContoFine). When DateStart differs from
' DataComodo, a UNION adds summed "Balance from previous period" rows dated DateStart, so opening
' balances sit with the movements. The Raggruppa flags decide both how those balances are grouped
' and how the whole result is sorted. The rows land in rrcd1 on cn, and ErrOpen tells the caller
' whether the open failed.
Imports System.Data.Odbc
Imports System.Windows.Forms
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' DataComodo marks the start of the window summed into the opening balance. Because it is
    ''' ByRef, a caller that passes a value later than DateStart gets it back changed.
    ''' C_TipoAnagrafe adds a filter on contatti.idtipoanagrafica whenever IsNt reports that it
    ''' holds a value.
    ''' </summary>
    Public Sub Elabora_Mastri_FornitoriRep(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByRef C_Progetto As Double _
                                           , Optional ByRef C_TipoAnagrafe As Double = 0)
        ' MODIFICA is always True and is only compared with the Raggruppa flags in the ORDER BY
        ' choice, so each comparison amounts to testing whether that flag is set.
        Dim MODIFICA As Boolean = True 'giugno 05
        ' A window start later than DateStart would give the balance BETWEEN its bounds in reverse
        ' order. The start is instead pulled back to the date F_DataInizioContab returns for
        ' DateStart.
        If DataComodo > DateStart Then
            DataComodo = F_DataInizioContab(DateStart)
        End If
        ' NomeContabilità is pasted directly into both FROM clauses as the ledger table name, so a
        ' missing value falls back to Partitadoppia.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = ""
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = ""

        ' This SELECT fixes the result's shape. The balance SELECT below must supply the same 37
        ' columns in the same positions, and readers of rrcd1 see this part's column names, such
        ' as dettagli and SedeAmministrativa.
        sql = " SELECT  "

        sql = sql & vbCrLf & " gruppicoge.Category,"

        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " gruppicoge.Number1, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " contatti.nomesocietà as dettagli, "

        sql = sql & vbCrLf & "  P.DataTransazione, "
        sql = sql & vbCrLf & "  P.DataReport, "
        sql = sql & vbCrLf & "  P.NumeroTransazione,"
        sql = sql & vbCrLf & "  P.Description, "
        sql = sql & vbCrLf & "  P.Ref_Nr, "
        sql = sql & vbCrLf & " Valute.Descrizione, "
        sql = sql & vbCrLf & "  P.ImportoDepositi,"
        sql = sql & vbCrLf & "  P.ImportoPrelievi,"
        sql = sql & vbCrLf & "  P.EuroDepositi,"
        sql = sql & vbCrLf & "  P.EuroPrelievi, "
        sql = sql & vbCrLf & "  P.DareRendiconto,"
        sql = sql & vbCrLf & "  P.AvereRendiconto, "
        sql = sql & vbCrLf & "  P.IsoValuta,"
        sql = sql & vbCrLf & "  P.TassoCambio,"
        sql = sql & vbCrLf & "  P.Spunta, "

        'giugno2005
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " elencosedi.Città ,"
        sql = sql & vbCrLf & "  P.Idprogettorendiconto, "
        sql = sql & vbCrLf & "  P.Idsedecompetenza,  "
        sql = sql & vbCrLf & "  P.IdsedeAmm,  "
        sql = sql & vbCrLf & "  P.SezIva,"
        sql = sql & vbCrLf & "  P.TipoIva, "
        sql = sql & vbCrLf & "  P.NumeroFattura,"
        sql = sql & vbCrLf & "  P.NumerofatturaAcquisto, "
        sql = sql & vbCrLf & "  P.DataFattura,"

        sql = sql & vbCrLf & " gruppicoge.idgruppi"
        ' B is a second copy of elencosedi, joined on the administrative office. Its city is
        ' therefore separate from elencosedi.Città, which follows the competence office.
        sql = sql & vbCrLf & " , B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ", P.idsede"
        sql = sql & vbCrLf & ", P.idtransazione"
        sql = sql & vbCrLf & ",  P.idcontatto "

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge "
        ' Every later reference uses the alias P, so the query text does not depend on which
        ' ledger table is chosen.
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & " AS P "

        sql = sql & vbCrLf & " ON gruppicoge.IDGruppo =  P.idgruppo "
        ' These inner joins drop any ledger row whose group or contact has no match.
        sql = sql & vbCrLf & " INNER JOIN contatti"

        sql = sql & vbCrLf & " ON contatti.IDcontatto =  P.idcontatto "

        ' These are left joins, so period rows without a matching project or office are kept.
        sql = sql & vbCrLf & " LEFT JOIN progetti "


        sql = sql & vbCrLf & " ON  P.idprogettorendiconto = progetti.ID "

        sql = sql & vbCrLf & " LEFT JOIN elencosedi "
        sql = sql & vbCrLf & " ON  P.IdSedeCompetenza = elencosedi.IdSede"
        sql = sql & vbCrLf & " LEFT JOIN valute"

        sql = sql & vbCrLf & " ON  P.IDValuta = valute.id "


        sql = sql & vbCrLf & " left JOIN elencosedi as B ON  P.IdSedeAmm = B.IdSede "

        sql = sql & vbCrLf & " where "

        ' BETWEEN includes both ends, so rows dated exactly DateStart or DateEnd are kept.
        sql = sql & vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(DateStart)

        sql = sql & vbCrLf & " AND "
        sql = sql & StringaData(DateEnd) & ")"
        sql = sql & vbCrLf & " AND "

        sql = sql & vbCrLf & " ( "

        ' Only rows tied to a contact are kept, since the report is per contact.
        sql = sql & vbCrLf & "  P.idcontatto >0)"
        ' Each optional filter is appended only when IsNt reports a value. Numbers are
        ' concatenated into the SQL as text.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " ( P.Idprogettorendiconto = "
            sql = sql & C_Progetto
            sql = sql & vbCrLf & ") "
        End If

        ' Id_sede, Id_SedeAmm and Id_Valuta are shared state rather than parameters, so whatever
        ' values the caller last set narrow both parts of the query.
        If Not IsNt(Id_sede) Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " ( P.IdSedeCompetenza = "
            sql = sql & Id_sede
            sql = sql & vbCrLf & ")"
        End If
        If Not IsNt(Id_SedeAmm) Then
            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " ( P.IdSedeamm = "
            sql = sql & Id_SedeAmm
            sql = sql & vbCrLf & ")"
        End If
        If Not IsNt(Id_Valuta) Then

            sql = sql & vbCrLf & " AND"
            sql = sql & vbCrLf & " ( P.IdValuta = "
            sql = sql & Id_Valuta
            sql = sql & vbCrLf & ")"
        End If


        If Not IsNt(C_TipoAnagrafe) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        ' This builds the contact-name range. A missing end makes it a single name. Reversed
        ' bounds are swapped through Stringa; for example, "Beta" to "Alfa" becomes "Alfa" to
        ' "Beta". Because both variables are shared, the swap persists after the call.
        If Not IsNt(ContoInizio) Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio

            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            ' Single quotes are doubled so a name containing an apostrophe stays inside the
            ' literal. The N prefix marks the literals as Unicode strings.
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (contatti.nomesocietà BETWEEN N'"
            sql = sql & Replace(ContoInizio, "'", "''") & "'"
            sql = sql & vbCrLf & " AND N'"
            sql = sql & Replace(ContoFine, "'", "''") & "'"
            sql = sql & vbCrLf & " ) "
        End If

        ' When DateStart equals DataComodo there is no earlier window, so no balance part is
        ' added.
        If DateStart = DataComodo Then
        Else
            ' UNION rather than UNION ALL means fully identical rows anywhere in the combined
            ' result are merged into one.
            sql = sql & vbCrLf & " union SELECT  "
            sql = sql & vbCrLf & " gruppicoge.Category,"
            sql = sql & vbCrLf & " gruppicoge.Number, "
            sql = sql & vbCrLf & " gruppicoge.Number1, "
            sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
            sql = sql & vbCrLf & " gruppicoge.Gruppi, "
            sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
            sql = sql & vbCrLf & " contatti.nomesocietà, "
            ' MODFICA SYSDATE
            sql = sql & StringaData(DateStart) & ", "
            ' DataTransazione and DataReport both take DateStart, and NumeroTransazione is 0.
            ' Under the sort below, the balance row therefore precedes the contact's later-dated
            ' rows and any rows on DateStart with a number above 0.
            sql = sql & StringaData(DateStart) & ", "
            sql = sql & vbCrLf & " 0 , "
            sql = sql & vbCrLf & " 'Balance from previous period ',"
            sql = sql & vbCrLf & "'', "

            ' Each Raggruppa flag either selects the real column, which the GROUP BY below then
            ' includes, or a constant. With the flag off, balances merge across that dimension.
            ' For example, with RaggruppaProgetto off, prior movements on two projects sum into
            ' one row with an empty TitoloBreve.
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " Valute.Descrizione, "
            Else
                sql = sql & vbCrLf & " '' , "
            End If

            ' Worked example: earlier deposits of 100 and 50 plus a withdrawal of 30 for the same
            ' grouping yield one row with ImportoDepositi 150 and ImportoPrelievi 30.
            sql = sql & vbCrLf & " Sum( P.ImportoDepositi) ,"
            sql = sql & vbCrLf & " Sum( P.ImportoPrelievi) ,"
            sql = sql & vbCrLf & " Sum( P.EuroDepositi) ,"
            sql = sql & vbCrLf & " Sum( P.EuroPrelievi) ,"
            sql = sql & vbCrLf & " Sum( P.DareRendiconto) ,"
            sql = sql & vbCrLf & " Sum( P.AvereRendiconto) ,"
            sql = sql & vbCrLf & "  P.IsoValuta,"
            ' The exchange rate is averaged rather than summed across the grouped rows. The 0 that
            ' follows fills the Spunta position.
            sql = sql & vbCrLf & " AVG( P.TassoCambio),"
            sql = sql & vbCrLf & " 0 , "
            If RaggruppaProgetto Then
                sql = sql & vbCrLf & " progetti.TitoloBreve,"
            Else
                sql = sql & vbCrLf & " '', "

            End If
            'giugno 05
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
            ' These constants occupy the SezIva, TipoIva, NumeroFattura, NumerofatturaAcquisto and
            ' DataFattura positions so the later columns stay aligned with the first SELECT.
            sql = sql & vbCrLf & " 0 ,"
            sql = sql & vbCrLf & " ''  , "
            sql = sql & vbCrLf & " 0 ,"
            sql = sql & vbCrLf & " '', "
            sql = sql & vbCrLf & "  '',"
            'fine giugno 05

            sql = sql & vbCrLf & " gruppicoge.idgruppi,"
            ' With RaggruppaSedeAmm off, a single space fills SedeAmministrativa.
            If RaggruppaSedeAmm Then
                sql = sql & vbCrLf & " B.città "
            Else
                sql = sql & vbCrLf & " ' '  "
            End If
            ' idsede and idtransazione are 0, so a balance row carries no transaction id.
            sql = sql & vbCrLf & ", 0 ,0"
            sql = sql & vbCrLf & ",  P.idcontatto "


            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " gruppicoge "
            sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & " AS P "

            sql = sql & vbCrLf & " ON gruppicoge.IDGruppo =  P.idgruppo "
            sql = sql & vbCrLf & " INNER JOIN contatti"

            sql = sql & vbCrLf & " ON contatti.IDcontatto =  P.idcontatto "

            'anche in questo esempio è mancante il left join con la tabella transazioni
            sql = sql & vbCrLf & " left JOIN progetti "

            sql = sql & vbCrLf & " ON  P.idprogettorendiconto = progetti.ID "
            sql = sql & vbCrLf & " left JOIN elencosedi "
            sql = sql & vbCrLf & " ON  P.IdSedeCompetenza = elencosedi.IdSede"
            sql = sql & vbCrLf & " left JOIN valute"

            sql = sql & vbCrLf & " ON  P.IDValuta = valute.id "


            sql = sql & vbCrLf & " left JOIN elencosedi as B ON  P.IdSedeAmm = B.IdSede "

            sql = sql & vbCrLf & " where "

            ' The balance window runs from DataComodo up to the bound that MaggioreStringaData
            ' builds from DateStart, not the plain StringaData literal.
            sql = sql & vbCrLf & " ( P.DataTransazione between  " & StringaData(DataComodo) & " and " & MaggioreStringaData(DateStart)
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND "

            sql = sql & vbCrLf & " ( "

            sql = sql & vbCrLf & "  P.idcontatto >0)"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " ( P.Idprogettorendiconto = "
                sql = sql & C_Progetto
                sql = sql & vbCrLf & ") "
            End If
            ' The same filters as the main part are applied, so balances cover the same contacts,
            ' offices, projects and currencies as the movements.
            If Not IsNt(C_TipoAnagrafe) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
            End If

            If Not IsNt(Id_sede) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " ( P.IdSedeCompetenza = "
                sql = sql & Id_sede
                sql = sql & vbCrLf & ")"
            End If
            If Not IsNt(Id_SedeAmm) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " ( P.IdSedeamm = "
                sql = sql & Id_SedeAmm
                sql = sql & vbCrLf & ")"
            End If
            If Not IsNt(Id_Valuta) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " ( P.IdValuta = "
                sql = sql & Id_Valuta
                sql = sql & vbCrLf & ")"
            End If

            ' The first block has already ordered and stored the bounds, so the swap here finds
            ' them in order and only the SQL text is repeated.
            If Not IsNt(ContoInizio) Then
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
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " ( P.Idprogettorendiconto = "
                sql = sql & C_Progetto
                sql = sql & vbCrLf & ") "
            End If

            If Not IsNt(Id_sede) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " ( P.IdSedeCompetenza = "
                sql = sql & Id_sede
                sql = sql & vbCrLf & ")"
            End If
            If Not IsNt(Id_SedeAmm) Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " ( P.IdSedeamm = "
                sql = sql & Id_SedeAmm
                sql = sql & vbCrLf & ")"
            End If

            ' Every selected column that is neither aggregated nor constant must appear here. The
            ' flag tests must therefore stay in step with the matching ones in the SELECT, or the
            ' database rejects the query.
            sql = sql & vbCrLf & " group by "
            sql = sql & vbCrLf & " gruppicoge.Category,"
            sql = sql & vbCrLf & " gruppicoge.Number, "
            sql = sql & vbCrLf & " gruppicoge.Number1, "
            sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
            sql = sql & vbCrLf & " gruppicoge.Gruppi, "
            sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
            sql = sql & vbCrLf & "  P.IsoValuta,"
            sql = sql & vbCrLf & " contatti.nomesocietà"
            If RaggruppaSedeAmm Then sql = sql & vbCrLf & " , B.città"

            'giugno 05
            If RaggruppaValuta Then
                sql = sql & vbCrLf & ",  Valute.Descrizione "
            End If
            If RaggruppaProgetto Then
                sql = sql & vbCrLf & ", progetti.TitoloBreve"
            End If
            'giugno 05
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

            ' Grouping by idgruppi and idcontatto, together with IsoValuta, gives one balance per
            ' account group, per contact, per currency code, further split by any enabled flag.
            sql = sql & vbCrLf & ", gruppicoge.idgruppi"
            sql = sql & vbCrLf & ",  P.idcontatto "

        End If


        'giugno 05
        If RaggruppaProgetto = MODIFICA Then
            ' ORDER BY sorts the whole UNION. The first set flag leads, in the priority project,
            ' competence office, administrative office, currency, and enabled lower-priority flags
            ' follow. Every branch ends with budget item, contact name, date, number and idsede,
            ' so each contact's rows run in date order.
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " progetti.TitoloBreve"
            If RaggruppaSede = MODIFICA Then
                sql = sql & vbCrLf & ",  P.Idsedecompetenza"
            End If
            If RaggruppaSedeAmm = MODIFICA Then
                sql = sql & vbCrLf & ",  P.idsedeamm "
            End If
            If RaggruppaValuta = MODIFICA Then
                sql = sql & vbCrLf & ", valute.descrizione"
            End If
            sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
            sql = sql & vbCrLf & " P.DataTransazione, "
            sql = sql & vbCrLf & " P.numeroTransazione, "
            sql = sql & vbCrLf & " P.idsede "
        Else
            ' Project is off here, so the competence office leads, followed by any enabled
            ' administrative-office and currency keys.
            If RaggruppaSede = MODIFICA Then
                sql = sql & vbCrLf & " ORDER BY "
                sql = sql & vbCrLf & " P.Idsedecompetenza"
                If RaggruppaSedeAmm = MODIFICA Then
                    sql = sql & vbCrLf & ",  P.idsedeamm "
                End If
                If RaggruppaValuta = MODIFICA Then
                    sql = sql & vbCrLf & ",  valute.descrizione"
                End If
                sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
                sql = sql & vbCrLf & " P.DataTransazione, "
                sql = sql & vbCrLf & " P.numeroTransazione, "
                sql = sql & vbCrLf & " P.idsede "
            Else
                ' When only the administrative office leads, the competence office still follows
                ' it, even though RaggruppaSede is off in this branch.
                If RaggruppaSedeAmm = MODIFICA Then
                    sql = sql & vbCrLf & " ORDER BY "
                    sql = sql & vbCrLf & " P.idsedeamm, "
                    sql = sql & vbCrLf & " P.Idsedecompetenza"
                    If RaggruppaValuta = MODIFICA Then
                        sql = sql & vbCrLf & ",  valute.descrizione"
                    End If
                    sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
                    sql = sql & vbCrLf & " P.DataTransazione, "
                    sql = sql & vbCrLf & " P.numeroTransazione, "
                    sql = sql & vbCrLf & " P.idsede "
                Else
                    If RaggruppaValuta = MODIFICA Then
                        sql = sql & vbCrLf & " ORDER BY "
                        sql = sql & vbCrLf & " valute.descrizione"
                        sql = sql & vbCrLf & ", gruppicoge.BudgetItem,contatti.nomesocietà,"
                        sql = sql & vbCrLf & " P.DataTransazione, "
                        sql = sql & vbCrLf & " P.numeroTransazione, "
                        sql = sql & vbCrLf & " P.idsede "
                    Else
                        ' With no grouping flag set, rows sort by budget item, then contact, then
                        ' date.
                        sql = sql & vbCrLf & " ORDER BY "
                        sql = sql & vbCrLf & " gruppicoge.BudgetItem,contatti.nomesocietà,"
                        sql = sql & vbCrLf & " P.DataTransazione, "
                        sql = sql & vbCrLf & " P.numeroTransazione, "
                        sql = sql & vbCrLf & " P.idsede "
                    End If
                End If
            End If

        End If


        ' ErrOpen is cleared before each attempt, so a failure from an earlier call does not
        ' linger.
        On Error GoTo errordicarica
        ErrOpen = False
        ' The recordset opens with a keyset cursor and pessimistic locking on the shared
        ' connection cn.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Exit Sub
errordicarica:
        ' On failure, ErrOpen is set, the provider's message is shown, and rrcd1 is handed to
        ' Close_rrcd. Callers read ErrOpen to learn that no rows are available.
        ErrOpen = True
        MsgBox(Err.Description)
        Close_rrcd()
    End Sub

End Module
