' Rebuilds three named SQL views: per-supplier carried balances, ledger rows by account group with
' an optional carry-forward line, and a single purchase with its payments. Each routine first
' drops its view with errors ignored, so a view that does not yet exist is not a failure. It then
' concatenates a CREATE VIEW statement into the shared sql variable, executes it, and shows any
' database error in a message box. The ledger table name comes from the shared NomeContabilità,
' set to Partitadoppia when IsNt holds for it. The Raggruppa flags and the filter parameters
' decide which key columns are real and which are constant placeholders.
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Builds MastriFornitoriAcces: one row per contact and grouping key, holding the summed
    ''' amounts of every ledger row dated up to and including DataFine, labelled as a carry-forward.
    ''' DataInizio only fills the constant DataInizio and DataTransazione columns; it does not limit
    ''' the rows. The HAVING clause drops contacts whose EuroDepositi and EuroPrelievi totals are
    ''' equal, so only open balances remain.
    ''' </summary>
    Public Sub CaricaSaldiFornitori(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double, Optional ByRef C_TipoAnagrafe As Double = 0)
        ' The drop fails when the view is absent; that error is ignored so the CREATE can follow.
        On Error Resume Next
        sql = "drop view MastriFornitoriAcces"
        ModuliUniversali.EseguiSqlComm(sql)

        sql = " CREATE VIEW [MastriFornitoriAcces] AS "
        Dim DataPrimaTransazione As Date = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)


        ' The default is stored back in the shared variable, so later calls and the other routines
        ' here see it too.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As Datafine,"


        sql = sql & vbCrLf & "  P.IdProgetto, "
        sql = sql & vbCrLf & "  P.IDContatto, "

        ' An optional key is selected as a real column only when the same condition adds it to
        ' GROUP BY below. Otherwise a constant stands in, because an ungrouped column outside an
        ' aggregate would be rejected. The view keeps the same columns whichever flags are set.
        If RaggruppaValuta Then
            sql = sql & vbCrLf & "  P.IdValuta,"
        Else
            sql = sql & vbCrLf & " 1001 as IdValuta,"
        End If

        ' A set C_Sede filter forces grouping by site, so the column shows the filtered value
        ' rather than 0.
        If RaggruppaSede Or Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  P.idsedecompetenza,"
        Else
            sql = sql & vbCrLf & " 0 as idsedecompetenza,"
        End If

        If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & "  P.idsedeamm,"
        Else
            sql = sql & vbCrLf & " 0 as idsedeamm,"
        End If

        If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  P.idprogettorendiconto,"
        Else
            sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
        End If

        ' Invoice number, reference and transaction number are blank or zero because they have no
        ' meaning for a sum.
        sql = sql & StringaData(DataInizio) & " AS DataTransazione,"
        sql = sql & StringaData(DataFine) & " As DataFattura, "
        sql = sql & vbCrLf & " '' as NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
        sql = sql & vbCrLf & " ' ' as Ref_Nr,"
        ' The cast to decimal(18, 2) gives amounts with two decimals.
        sql = sql & vbCrLf & " cast(Sum( P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
        sql = sql & vbCrLf & " cast(Sum( P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
        sql = sql & vbCrLf & " cast(Sum( P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
        sql = sql & vbCrLf & " cast(Sum( P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
        sql = sql & vbCrLf & " 0 as NumeroTransazione,"
        sql = sql & vbCrLf & " 0 as idsede"

        sql = sql & vbCrLf & " From " & NomeContabilità & " AS P  INNER  join contatti on contatti.idcontatto =  P.idcontatto"

        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " ( "
        ' A strict less-than against the following day includes every row on DataFine, even one
        ' stored with a time of day. DateSerial rolls over, so a DataFine of 31 December gives 1
        ' January of the next year.
        sql = sql & vbCrLf & "  P.DataTransazione < " & StringaData(DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1))
        sql = sql & vbCrLf & " ) "

        ' Each filter is added only when IsNt is false for its parameter, and is joined to the
        ' date condition with And.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
        End If

        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idsedecompetenza=" & C_Sede
            sql = sql & vbCrLf & ") "
        End If

        ' Only this view can be limited to one kind of contact; C_TipoAnagrafe defaults to 0.
        If Not IsNt(C_TipoAnagrafe) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If
        ' The name range applies only when both bounds are given, and BETWEEN includes both ends.
        ' Single quotes are doubled so a name containing an apostrophe stays one SQL string.
        If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If

        ' This list mirrors the optional SELECT columns; a column added there under a condition
        ' must be added here under the same condition.
        sql = sql & vbCrLf & " GROUP BY "

        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"

        sql = sql & vbCrLf & "  P.idprogetto, "


        If RaggruppaValuta Then
            sql = sql & vbCrLf & "  P.IdValuta,"
        End If

        If RaggruppaSede Or Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  P.idsedecompetenza,"
        End If

        If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & "  P.idsedeamm,"
        End If

        If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  P.idprogettorendiconto,"
        End If
        sql = sql & vbCrLf & "  P.IDContatto"
        ' The comparison uses the sums before the cast above.
        sql = sql & vbCrLf & " having not Sum( P.EuroDepositi) = Sum( P.EuroPrelievi)"
        ' A failing CREATE VIEW is shown, then the handler resumes at the next line.
        On Error GoTo errore
        cn.Execute(sql)
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Builds MastriAcces: every ledger row joined to its account group with DataTransazione
    ''' between DataInizio and DataFine. When the accounting year starts before DataInizio, it adds
    ''' one summed row per group and key, carrying movements from that start to the day before
    ''' DataInizio. DataBilancio is ByRef and is overwritten with that start date, so the caller
    ''' receives it; its incoming value is not read.
    ''' </summary>
    Public Sub CaricaMastri(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double, ByRef Excl As Boolean)

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        On Error Resume Next
        sql = "drop view MastriAcces"
        ModuliUniversali.EseguiSqlComm(sql)
        sql = ""
        sql = " CREATE VIEW [MastriAcces] AS "
        ' DateSerial with day minus one gives the previous calendar day across month and year
        ' ends: a DataInizio of 1 March yields the last day of February, 28 or 29 as the year
        ' requires.
        Dim DataPrimaTransazione As Date = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)


        ' From here on, any error shows its message and resumes at the following statement. This
        ' includes errors raised by the helper functions called while the text is built.
        On Error GoTo Errore
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " gruppicoge.idgruppo,"
        sql = sql & vbCrLf & " gruppicoge.budgetitem,"
        sql = sql & vbCrLf & " gruppicoge.Dettagli,"
        sql = sql & vbCrLf & " gruppicoge.IDMacro,"
        sql = sql & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As DataFine,"


        sql = sql & vbCrLf & "  P.IdProgetto, "
        sql = sql & vbCrLf & "  P.IDContatto, "
        If RaggruppaValuta Then
            sql = sql & vbCrLf & " P.IdValuta,"
        Else
            sql = sql & vbCrLf & " 1001 as IdValuta,"
        End If


        If RaggruppaSede Or Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " P.idsedecompetenza,"
        Else
            sql = sql & vbCrLf & " 0 as idsedecompetenza,"
        End If

        If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " P.idsedeamm,"
        Else
            sql = sql & vbCrLf & " 0 as idsedeamm,"
        End If

        If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " P.idprogettorendiconto,"
        Else
            sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
        End If

        sql = sql & vbCrLf & " DataTransazione,"
        sql = sql & vbCrLf & " DataFattura, "
        sql = sql & vbCrLf & " NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " NrPr as Ref_Nr,"
        sql = sql & vbCrLf & "  P.ImportoDepositi AS ImportoDepositi,"
        sql = sql & vbCrLf & "  P.ImportoPrelievi AS importoprelievi,"
        sql = sql & vbCrLf & "  P.EuroDepositi AS eurodepositi,"
        sql = sql & vbCrLf & "  P.EuroPrelievi AS EuroPrelievi,"
        sql = sql & vbCrLf & "  P.NumeroTransazione, "
        sql = sql & vbCrLf & "  P.Idtransazione"


        sql = sql & vbCrLf & " From " & NomeContabilità & " AS P  INNER  join gruppicoge on gruppicoge.idgruppo =  P.idgruppo"

        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & "  P.DataTransazione between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "


        ' The subquery looks for any row of the same transaction, matched on NumeroTransazione
        ' together with idsede, posted to the account returned by Id_contoChiusuraE or
        ' Id_contoChiusuraP. When one exists, every row of that transaction is left out, not only
        ' the closing line.
        If Excl Then
            'ESCLUDI TRANSAZIONE DI APERTURA DELL'ANNO AMMINISTRATIVO 
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "

            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"

            sql = sql & vbCrLf & " and B.idsede =  P.idsede"

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " )))"

        End If


        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
        End If

        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idsedecompetenza=" & C_Sede
            sql = sql & vbCrLf & ") "
        End If

        If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " gruppicoge.budgetitem between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If


        ' DataBilancio is set to F_DataEsercizio(). If that date lies after DataInizio, it is
        ' replaced by F_DataInizioContab(DataInizio). Only a start strictly before DataInizio adds
        ' the carry-forward part, so a period beginning on the start date gets no extra row.
        DataBilancio = F_DataEsercizio()
        If DataBilancio > DataInizio Then DataBilancio = F_DataInizioContab(DataInizio)


        ' Both SELECT lists of the UNION must have the same columns in the same order, which is
        ' why the placeholders and the zero transaction columns are repeated here. UNION also
        ' merges rows that are exactly equal.
        If DataBilancio < DataInizio Then
            sql = sql & vbCrLf & " UNION "
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " gruppicoge.idgruppo,"
            sql = sql & vbCrLf & " gruppicoge.budgetitem,"
            sql = sql & vbCrLf & " gruppicoge.Dettagli,"
            sql = sql & vbCrLf & " gruppicoge.IDMacro,"
            sql = sql & StringaData(DataInizio) & " As DataInizio,"
            sql = sql & StringaData(DataFine) & " As Datafine,"


            sql = sql & vbCrLf & "  P.IdProgetto, "
            sql = sql & vbCrLf & "  P.IDContatto, "
            If RaggruppaValuta Then
                sql = sql & vbCrLf & "  P.IdValuta,"
            Else
                sql = sql & vbCrLf & " 1001 as IdValuta,"
            End If


            If RaggruppaSede Or Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & "  P.idsedecompetenza,"
            Else
                sql = sql & vbCrLf & " 0 as idsedecompetenza,"
            End If

            If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & "  P.idsedeamm,"
            Else
                sql = sql & vbCrLf & " 0 as idsedeamm,"
            End If

            If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & "  P.idprogettorendiconto,"
            Else
                sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
            End If


            sql = sql & StringaData(DataInizio) & " AS DataTransazione,"
            sql = sql & StringaData(DataInizio) & " As DataFattura, "
            sql = sql & vbCrLf & " '' as NumeroFatturaAcquisto, "
            sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & " ' ' as Ref_Nr,"
            sql = sql & vbCrLf & " cast( Sum( P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            sql = sql & vbCrLf & " cast( Sum( P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            sql = sql & vbCrLf & " cast( Sum( P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
            sql = sql & vbCrLf & " cast( Sum( P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
            sql = sql & vbCrLf & " 0 as NumeroTransazione, 0 as IdTransazione"

            sql = sql & vbCrLf & " From " & NomeContabilità & " AS P  INNER  join gruppicoge on gruppicoge.idgruppo =  P.idgruppo"

            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " ( "
            ' The range runs from DataBilancio to DataPrimaTransazione, the day before DataInizio,
            ' so no row is counted both here and in the detail part. Excl is not applied to this
            ' part. Unlike the supplier view, groups whose sums are equal are kept.
            sql = sql & vbCrLf & "  P.DataTransazione between " & StringaData(DataBilancio)
            sql = sql & vbCrLf & " And "
            sql = sql & StringaData(DataPrimaTransazione)
            sql = sql & vbCrLf & " ) "

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
            End If



            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " ( P.idsedecompetenza=" & C_Sede
                sql = sql & vbCrLf & ") "
            End If


            If Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
            End If

            If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " gruppicoge.budgetitem between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "

            End If
            ' IDMacro is grouped too because it is selected as a plain column; the other keys
            ' follow the same conditions as the SELECT above.
            sql = sql & vbCrLf & " GROUP BY "

            sql = sql & vbCrLf & " gruppicoge.idgruppo,"
            sql = sql & vbCrLf & " gruppicoge.budgetitem,"
            sql = sql & vbCrLf & " gruppicoge.Dettagli,"

            sql = sql & vbCrLf & "  P.idprogetto, "
            sql = sql & vbCrLf & "  P.IDContatto,"


            If RaggruppaSede Or Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & "  P.idsedecompetenza,"
            End If

            If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & "  P.idsedeamm,"
            End If

            If RaggruppaValuta Then
                sql = sql & vbCrLf & "  P.IdValuta,"
            End If

            If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & "  P.idprogettorendiconto,"
            End If

            sql = sql & vbCrLf & " gruppicoge.IDMacro"

        End If
        On Error GoTo Errore

        ModuliUniversali.EseguiSqlComm(sql)

        Exit Sub

' After the message, Resume Next continues with the statement after the failing one. A failure
' while the text is built therefore still lets the remaining steps run, including execution of
' whatever text exists by then.
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Builds StampaRicevuta for the single purchase whose IdAcquisto equals NumeroAcquisto. The
    ''' view holds the supplier's address and country, the project title, the purchase currency and
    ''' amounts, and the purchase's payments.
    ''' </summary>
    Sub CreaStampa(ByRef NumeroAcquisto As Integer)

        ' This covers the drop and the building of the SQL; the CREATE has its own handler.
        On Error Resume Next

        sql = "drop view StampaRicevuta"
        ModuliUniversali.EseguiSqlComm(sql)
        sql = " CREATE VIEW [StampaRicevuta] AS "

        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " contatti.Indirizzo, "
        sql = sql & vbCrLf & " contatti.CAP, "
        sql = sql & vbCrLf & " contatti.Città, "
        sql = sql & vbCrLf & " contatti.StatoOProvincia, "
        sql = sql & vbCrLf & " stati.DescStato,"
        sql = sql & vbCrLf & " contatti.TelefonoUfficio,"
        sql = sql & vbCrLf & " contatti.NumeroFax, "
        sql = sql & vbCrLf & " contatti.IndirizzoPostaElettronica, "
        sql = sql & vbCrLf & " progetti.TitoloBreve AS Progetto,"
        sql = sql & vbCrLf & " Acquisti.DataReport, "
        sql = sql & vbCrLf & " Acquisti.NumeroTransazione, "
        sql = sql & vbCrLf & " Acquisti.IdSede, "
        sql = sql & vbCrLf & " valute.Descrizione AS CurrencyAcq, "
        sql = sql & vbCrLf & " Acquisti.ImportoAcquisto,"
        sql = sql & vbCrLf & " Acquisti.Description, "
        sql = sql & vbCrLf & " Acquisti.Ref_Nr, "
        sql = sql & vbCrLf & " valute_1.Descrizione AS CurrencyPaym, "
        sql = sql & vbCrLf & " AcquistiPagamenti.ImportoPrelievi,"
        sql = sql & vbCrLf & " AcquistiPagamenti.EuroPrelievi, "
        sql = sql & vbCrLf & " AcquistiPagamenti.Description AS descrizione, "
        sql = sql & vbCrLf & " AcquistiPagamenti.Ref_Nr AS NumeroRif,"
        sql = sql & vbCrLf & " AcquistiPagamenti.DataReport AS DataRendiconto, "
        sql = sql & vbCrLf & " AcquistiPagamenti.Datapagamento AS Datapagamento, "
        sql = sql & vbCrLf & " AcquistiPagamenti.idconto , "
        sql = sql & vbCrLf & " AcquistiPagamenti.NumeroTransazione AS NumeroRegPagamento, AcquistiPagamenti.idsede AS IdSedePagamento"
        sql = sql & vbCrLf & " FROM "
        ' The left join gives one row per payment, or one row with empty payment columns when
        ' there are none; the purchase columns repeat on every row.
        sql = sql & vbCrLf & " Acquisti left JOIN"
        sql = sql & vbCrLf & " AcquistiPagamenti ON Acquisti.IdAcquisto = AcquistiPagamenti.IdAcquisto"
        sql = sql & vbCrLf & " left JOIN"
        ' valute is joined twice, the second time as valute_1, because the purchase and each
        ' payment carry their own currency.
        sql = sql & vbCrLf & " valute ON Acquisti.IdValuta = valute.Id "
        sql = sql & vbCrLf & " left JOIN valute valute_1 ON AcquistiPagamenti.idValuta = valute_1.Id "
        ' These inner joins yield no row when the project or contact is missing, whereas a missing
        ' country only leaves DescStato empty.
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " progetti ON Acquisti.IdProgetto = progetti.ID "
        sql = sql & vbCrLf & " INNER JOIN contatti ON contatti.IdContatto = Acquisti.IDContatto"
        sql = sql & vbCrLf & " LEFT OUTER JOIN"
        sql = sql & vbCrLf & " stati ON stati.IdStato = contatti.IdStato"

        sql = sql & vbCrLf & " Where (Acquisti.IdAcquisto = " & NumeroAcquisto
        sql = sql & vbCrLf & " )"

        On Error GoTo Errore
        cn.Execute(sql)
        Exit Sub

' There is no Resume here, so after the message the routine ends.
Errore:
        MsgBox(Err.Description)
    End Sub

End Module
