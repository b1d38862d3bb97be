' Builds a database view of supplier ledger rows in currency for a chosen period, so that a report
' can read from a stable view name. Each method first drops and then recreates the view
' MastriFornitoriAccesValute from SQL text built up step by step in the shared sql variable, and
' runs it through cn. When the balance date is earlier than the start of the period, an
' opening-balance block of summed rows is joined by UNION to the detail rows of the period. Both
' methods produce the same columns in the same order. CaricaValutaFornitoriDonor selects and dates
' rows by DataReport, while CaricaValutaFornitori uses DataTransazione. Whichever method ran last
' decides what the view contains.
Partial Module StampaRicevutaValuta


    ''' <summary>
    ''' Rebuilds the view using the transaction date. The project, sede, administrative sede and
    ''' supplier-name filters go into both SELECT blocks, so the carried-over totals and the detail
    ''' rows always cover the same subset. Because On Error Resume Next is in effect, a failed
    ''' CREATE VIEW is silently skipped, and callers cannot tell whether the view was rebuilt.
    ''' </summary>
    Public Sub CaricaValutaFornitori(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Integer)
        'creo la vista con le somme dei movimenti relative ai fornitori raggruppate per fornitore

        On Error Resume Next
        ' The drop fails when the view does not exist yet, for example on the first run; On Error
        ' Resume Next lets execution go on to the create.
        sql = "drop view MastriFornitoriAccesValute"
        cn.Execute(sql)
        ' The text from here onward is a single CREATE VIEW statement, sent in one Execute call at
        ' the end of the method.
        sql = " CREATE VIEW [MastriFornitoriAccesValute] AS "

        Dim C_Data As Date
        ' DateSerial normalises day 0 to the last day of the previous month. With DataInizio on 1
        ' March, C_Data becomes the last day of February, so the carried-over block stops exactly
        ' one day before the detail block begins.
        C_Data = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)
        'carico transazioni
        If DataBilancio < DataInizio Then
            ' Opening-balance block: one summed row per grouping key, covering every movement from
            ' DataBilancio up to the day before the period starts.
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            ' StringaData output is placed as a literal, so every row carries the same DataInizio
            ' and DataFine values for the report to show.
            sql = sql & StringaData(DataInizio) & " As DataInizio,"
            sql = sql & StringaData(DataFine) & " As Datafine,"
            sql = sql & vbCrLf & " PartitadoppiaValuta.IdProgetto, "
            sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto, "
            ' When currencies are not grouped, IdValuta is a fixed literal and is left out of
            ' GROUP BY, so the sums combine all currencies for each contact.
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
            Else
                sql = sql & vbCrLf & " 1001 as IdValuta,"
            End If
            ' A sede column is kept as real data either when grouping by sede is requested or when
            ' a sede filter is active. Otherwise it collapses to 0 and drops out of GROUP BY,
            ' which merges the totals across sedi.
            If RaggruppaSede Or Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
            Else
                sql = sql & vbCrLf & " 0 as idsedecompetenza,"
            End If
            If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
            Else
                sql = sql & vbCrLf & " 0 as idsedeamm,"
            End If
            If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
            Else
                sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
            End If
            ' The carried-over row is dated on the first day of the period, so in date order it
            ' comes before the detail rows of that period.
            sql = sql & StringaData(DataInizio) & " AS DataTransazione,"
            sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & " ' ' as Ref_Nr,"
            ' Each sum is cast to decimal(18, 2) so the aggregated rows have a fixed precision
            ' next to the raw amounts of the detail block.
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
            ' Zero transaction number and zero sede mark these rows as synthetic totals, not real
            ' movements.
            sql = sql & vbCrLf & " 0 as NumeroTransazione,"
            sql = sql & vbCrLf & " 0 as idsede"
            sql = sql & vbCrLf & " From PartitadoppiaValuta inner join contatti on contatti.idcontatto = PartitadoppiaValuta.idcontatto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( "
            ' BETWEEN includes both ends, so movements on DataBilancio and on C_Data are both
            ' counted.
            sql = sql & vbCrLf & " PartitadoppiaValuta.DataTransazione between " & StringaData(DataBilancio)
            sql = sql & vbCrLf & " And "
            sql = sql & StringaData(C_Data)
            sql = sql & vbCrLf & " ) "
            ' Each optional filter adds its own AND clause. The numeric IDs are concatenated
            ' straight into the text.
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
            End If
            ''''''''''''' SEDE AMMINISTRATIVA
            If Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
            End If
            ''''''''''''' SEDE COMPETENZA
            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede
            End If

            ' The supplier-name range is applied only when both bounds are given. Single quotes
            ' are doubled so that names containing an apostrophe stay valid SQL literals.
            If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " contatti.NomeSocietà between '"
                sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
                sql = sql & Replace(MastroFine, "'", "''") & "' "
            End If

            ' The GROUP BY list has to match the non-aggregated columns chosen above. A column is
            ' added here under exactly the same condition that selected the real column, instead
            ' of the 0 or 1001 literal.
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & vbCrLf & " PartitadoppiaValuta.idprogetto, "
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
            End If
            If RaggruppaSede Or Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
            End If
            If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
            End If
            If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
            End If
            sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto"
            ' UNION requires the second SELECT to give the same number of columns in the same
            ' order. UNION also removes duplicate rows across the combined result.
            sql = sql & vbCrLf & " UNION "
        End If


        ' Detail block: each movement in the period is one row, with no grouping, and carries its
        ' real currency, sede and project values whatever the grouping flags are.
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.IdProgetto, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
        sql = sql & vbCrLf & " DataTransazione,"
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " Ref_Nr,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.ImportoDepositi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.ImportoPrelievi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.EuroDepositi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.EuroPrelievi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.NumeroTransazione, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.Idsede"
        sql = sql & vbCrLf & " From PartitadoppiaValuta inner join contatti on contatti.idcontatto = PartitadoppiaValuta.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        ' The detail range starts at DataInizio, the day after C_Data, so no movement falls into
        ' both blocks.
        sql = sql & vbCrLf & " PartitadoppiaValuta.DataTransazione between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
        End If
        ''''''''''''' SEDE AMMINISTRATIVA
        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
        End If
        ''''''''''''' SEDE COMPETENZA
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede
        End If

        If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If
        ' The whole statement runs once. If it fails, the view stays dropped, and the error is
        ' suppressed.
        cn.Execute(sql)

    End Sub

    ''' <summary>
    ''' Same construction as CaricaValutaFornitori, but both the date filters and the date shown on
    ''' detail rows use DataReport in place of DataTransazione. It writes to the same view name, so
    ''' it replaces whatever the other method built.
    ''' </summary>
    Public Sub CaricaValutaFornitoriDonor(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Integer)
        'creo la vista con le somme dei movimenti relative ai fornitori raggruppate per fornitore

        On Error Resume Next
        ' Dropping first lets the create below reuse the same view name. A missing view is ignored
        ' through On Error Resume Next.
        sql = "drop view MastriFornitoriAccesValute"
        cn.Execute(sql)
        sql = " CREATE VIEW [MastriFornitoriAccesValute] AS "

        Dim C_Data As Date
        ' Day before DataInizio, computed the same way as in CaricaValutaFornitori; it is the
        ' upper bound of the carried-over block.
        C_Data = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)
        'carico transazioni
        If DataBilancio < DataInizio Then
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & StringaData(DataInizio) & " As DataInizio,"
            sql = sql & StringaData(DataFine) & " As Datafine,"
            sql = sql & vbCrLf & " PartitadoppiaValuta.IdProgetto, "
            sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto, "
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
            Else
                sql = sql & vbCrLf & " 1001 as IdValuta,"
            End If
            If RaggruppaSede Or Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
            Else
                sql = sql & vbCrLf & " 0 as idsedecompetenza,"
            End If
            If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
            Else
                sql = sql & vbCrLf & " 0 as idsedeamm,"
            End If
            If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
            Else
                sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
            End If
            sql = sql & StringaData(DataInizio) & " AS DataTransazione,"
            sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & " ' ' as Ref_Nr,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
            sql = sql & vbCrLf & " 0 as NumeroTransazione,"
            sql = sql & vbCrLf & " 0 as idsede"
            sql = sql & vbCrLf & " From PartitadoppiaValuta inner join contatti on contatti.idcontatto = PartitadoppiaValuta.idcontatto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( "
            ' The carried-over totals are chosen by DataReport, so a movement counts as earlier by
            ' its report date even when its transaction date is different.
            sql = sql & vbCrLf & " PartitadoppiaValuta.DataReport between " & StringaData(DataBilancio)
            sql = sql & vbCrLf & " And "
            sql = sql & StringaData(C_Data)
            sql = sql & vbCrLf & " ) "
            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
            End If
            ''''''''''''' SEDE AMMINISTRATIVA
            If Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
            End If
            ''''''''''''' SEDE COMPETENZA
            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede
            End If

            If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " contatti.NomeSocietà between '"
                sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
                sql = sql & Replace(MastroFine, "'", "''") & "' "
            End If

            ' Grouping must follow the same flags and filters as the selected columns above, or
            ' the database will reject the view.
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & vbCrLf & " PartitadoppiaValuta.idprogetto, "
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
            End If
            If RaggruppaSede Or Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
            End If
            If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
            End If
            If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
            End If
            sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto"
            ' The UNION links the totals to the detail rows below, which must keep the same column
            ' order.
            sql = sql & vbCrLf & " UNION "
        End If


        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.IdProgetto, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
        ' Aliasing DataReport as DataTransazione keeps the view's column names the same as in
        ' CaricaValutaFornitori, so one report can read either version.
        sql = sql & vbCrLf & " DataReport as DataTransazione,"
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " Ref_Nr,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.ImportoDepositi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.ImportoPrelievi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.EuroDepositi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.EuroPrelievi,"
        sql = sql & vbCrLf & " PartitadoppiaValuta.NumeroTransazione, "
        sql = sql & vbCrLf & " PartitadoppiaValuta.Idsede"
        sql = sql & vbCrLf & " From PartitadoppiaValuta inner join contatti on contatti.idcontatto = PartitadoppiaValuta.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        ' The detail rows are filtered by DataReport as well, which matches the upper bound of the
        ' carried-over block at C_Data.
        sql = sql & vbCrLf & " PartitadoppiaValuta.DataReport between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
        End If
        ''''''''''''' SEDE AMMINISTRATIVA
        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
        End If
        ''''''''''''' SEDE COMPETENZA
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede
        End If

        ' Both bounds are needed here too, and the quote doubling matches the opening-balance
        ' block so that both parts choose the same suppliers.
        If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If
        ' Creates the view. Any SQL error is swallowed, so the view may be missing when the report
        ' later queries it.
        cn.Execute(sql)

    End Sub

End Module
