' Builds and recreates the database view MastriFornitoriAccesValute, which feeds a per-currency
' ledger report of contacts. It first drops the old view, then assembles one CREATE VIEW statement
' in the shared sql string and runs it on the shared connection cn. The view lists detail rows
' between DataInizio and DataFine. When DataBilancio is earlier than DataInizio, it also unions a
' carry-forward row per group that sums everything from DataBilancio up to the day before
' DataInizio. Optional project, site, administrative site and name-range filters are added only
' when IsNt returns False for them, and errors are swallowed rather than raised.
Partial Module StampaRicevutaValuta

    Public Sub CaricaValutaFornitoriParziale(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Integer, ByRef C_Importo As Decimal)
        'Creo la view

        On Error Resume Next

        'Creo tutte le view che mi serviranno a costruire il report

        sql = "drop view MastriFornitoriAccesValute"
        ' The view must be dropped before CREATE VIEW, which fails if the name already exists;
        ' under On Error Resume Next a failed drop, such as when the view does not exist yet, is
        ' ignored.
        cn.Execute(sql)


        sql = " CREATE VIEW [MastriFornitoriAccesValute] AS "

        Dim dg As Date
        ' DateSerial normalises a day of zero, so for DataInizio 1 March dg becomes the last day
        ' of February; dg is the inclusive end of the carry-forward range.
        dg = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)
        'se non devo estrapolare tutte le transazioni dopo il bilancio
        'vuol dire che non voglio il cliente con il bilancio .
        'quindi lo piazzo nel periodo soglia

        If DataBilancio < DataInizio Then


            'creo i depositi ed i prelievi per anno

            sql = sql & vbCrLf & " SELECT "
            ' Carry-forward part: it has the same 22 columns in the same order as the detail
            ' SELECT below, because UNION matches columns by position.
            sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & StringaData(DataInizio) & " As DataInizio,"
            sql = sql & StringaData(DataFine) & " As Datafine,"
            sql = sql & vbCrLf & " PartitadoppiaValuta.IdProgetto, "
            sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto, "
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
            Else
                ' Without currency grouping every currency collapses into one row, and the
                ' constant 1001 fills IdValuta in place of the real value.
                sql = sql & vbCrLf & " 1001 as IdValuta,"
            End If
            ' Each of these conditions must match the one in GROUP BY below: a real column
            ' selected here but not grouped there makes the statement invalid, and a constant 0
            ' stands in when the column is not grouped.
            If RaggruppaSede = True Or IsNt(C_Sede) = False Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
            Else
                sql = sql & vbCrLf & " 0 as idsedecompetenza,"
            End If
            If RaggruppaSedeAmm = True Or IsNt(C_SedeAmm) = False Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
            Else
                sql = sql & vbCrLf & " 0 as idsedeamm,"
            End If
            If RaggruppaProgetto = True Or IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
            Else
                sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
            End If


            ' The summed row is dated DataInizio with a fixed description, so it carries the total
            ' into the first day of the period. Example: DataBilancio 1 Jan and DataInizio 1 Apr
            ' sum 1 Jan to 31 Mar into a row dated 1 Apr.
            sql = sql & StringaData(DataInizio) & " AS DataTransazione,"
            sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & " ' ' as Ref_Nr,"

            ' The summed amounts are cast to decimal(18,2) so they keep two decimals.
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
            sql = sql & vbCrLf & " cast(Sum(PartitadoppiaValuta.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
            sql = sql & vbCrLf & " 0 as NumeroTransazione,"
            sql = sql & vbCrLf & " 0 as idsede, 0 as Totale"

            'unisco il conto cliente
            sql = sql & vbCrLf & " From PartitadoppiaValuta inner join contatti on contatti.idcontatto = PartitadoppiaValuta.idcontatto"
            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " ( "
            ' Both ends of BETWEEN are inclusive, so the balance date itself is counted.
            sql = sql & vbCrLf & " PartitadoppiaValuta.DataTransazione between " & StringaData(DataBilancio)
            sql = sql & vbCrLf & " And " & StringaData(dg)
            sql = sql & vbCrLf & " ) "
            ' An optional filter is appended only when IsNt returns False for it, and each filter
            ' is repeated in the detail part so both halves cover the same subset.
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
            End If
            If IsNt(C_SedeAmm) = False Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
            End If
            If IsNt(C_Sede) = False Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede
            End If
            ' The name range applies only when both bounds are set. Doubling single quotes keeps a
            ' name such as D'Amico a valid literal ('D''Amico').
            If IsNt(MastroInizio) = False And IsNt(MastroFine) = False Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " contatti.NomeSocietà between '"
                sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
                sql = sql & Replace(MastroFine, "'", "''") & "' "
            End If
            ' A row is excluded if any line of the same transaction, identified by
            ' numerotransazione together with idsede, posts to the opening account or to either
            ' closing account, so those entries never enter the sums.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.numerotransazione = PartitadoppiaValuta.numerotransazione"
            sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & "))) "


            ' The grouping columns mirror the non-constant columns of the SELECT above, giving one
            ' carry-forward row per contact, project and any enabled grouping.
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " PartitadoppiaValuta.isoValuta, partitadoppiaValuta.idstato,contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            'raggruppo sulla distinta base - progetto denaro, valuta, sede, contatto
            sql = sql & vbCrLf & " PartitadoppiaValuta.idprogetto, "
            'raggruppo per valuta
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.IdValuta,"
            End If
            If RaggruppaSede = True Or IsNt(C_Sede) = False Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza,"
            End If
            If RaggruppaSedeAmm = True Or IsNt(C_SedeAmm) = False Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeamm,"
            End If
            If RaggruppaProgetto = True Or IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto,"
            End If

            sql = sql & vbCrLf & " PartitadoppiaValuta.IDContatto"
            sql = sql & vbCrLf & " UNION "

        End If

        'creo i depositi ed i prelievi per anno

        sql = sql & vbCrLf & " SELECT "
        ' Detail part: one row per movement in the requested period, without aggregation.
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
        'aggiungo una colonna totale che mi somma gli importi dei prelievi
        sql = sql & vbCrLf & ", (select sum (C.EuroPrelievi)"
        sql = sql & vbCrLf & "   from PartitadoppiaValuta as C "
        sql = sql & vbCrLf & "   where c.idcontatto = PartitadoppiaValuta.idcontatto"
        sql = sql & vbCrLf & "   AND C.idprogettorendiconto=PartitadoppiaValuta.idprogettorendiconto "
        sql = sql & vbCrLf & "   AND C.DataTransazione Between " & StringaData(DataInizio)
        sql = sql & vbCrLf & "   And " & StringaData(DataFine)
        ' Totale excludes opening and closing transactions with the same rule as the outer query,
        ' so it matches the movements actually listed.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = C.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = C.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "))) "
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " AS Totale "

        'unisco il conto cliente
        sql = sql & vbCrLf & " From PartitadoppiaValuta inner join contatti on contatti.idcontatto = PartitadoppiaValuta.idcontatto"

        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " PartitadoppiaValuta.DataTransazione between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And " & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idprogettorendiconto= " & C_Progetto
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idsedeAmm=" & C_SedeAmm
        End If
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " PartitadoppiaValuta.idsedecompetenza=" & C_Sede
        End If
        If IsNt(MastroInizio) = False And IsNt(MastroFine) = False Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = PartitadoppiaValuta.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "))) "
        ' Only contacts whose IdTipoAnagrafica is 2, 3 or 8 are listed in the detail part.
        sql = sql & vbCrLf & " and (contatti.IdTipoAnagrafica=2 or contatti.IdTipoAnagrafica=3 or contatti.IdTipoAnagrafica=8)"
        'se ha fatto almeno una transazione rientrante nel totale
        sql = sql & vbCrLf & " and   (select sum (C.EuroPrelievi)"
        sql = sql & vbCrLf & "   from PartitadoppiaValuta as C "
        sql = sql & vbCrLf & "   where c.idcontatto = PartitadoppiaValuta.idcontatto"
        sql = sql & vbCrLf & "   AND C.idprogettorendiconto=PartitadoppiaValuta.idprogettorendiconto "
        sql = sql & vbCrLf & "   AND C.DataTransazione Between " & StringaData(DataInizio)
        sql = sql & vbCrLf & "   And " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = C.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = C.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "))) "
        ' The invariant culture always writes the decimal separator as a dot, for example 1500.5,
        ' so the SQL literal stays valid under an Italian locale.
        sql = sql & vbCrLf & "   )>" & C_Importo.ToString(System.Globalization.CultureInfo.InvariantCulture)

        ' From here an error jumps to ET instead of silently continuing on the next line.
        On Error GoTo ET
        Call cn.Execute(sql)
        Exit Sub
ET:
        ' Resume Next returns to the statement after the failing Execute, which is Exit Sub. A
        ' failed CREATE VIEW therefore ends the routine with no error raised, and because the drop
        ' has already run, no view is left.
        Resume Next

    End Sub

End Module
