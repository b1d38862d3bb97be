' Rebuilds the database view MastriAcces so that it lists ledger movements per account for the
' period DataInizio to DataFine. The rows come from the table named in
' VariabiliComuni.NomeContabilità, joined to conti. When DataBilancio falls before DataInizio, a
' block of summed carry-forward rows per account covering DataBilancio up to the day before
' DataInizio is joined on with UNION. Both parts apply the same project, site, administrative-site
' and report-account filters. The resulting SQL text is held in the shared sql variable and run
' through EseguiSqlComm, first to drop the view and then to create it again.
Partial Module StampeBilanci1_14


    Public Sub CaricaBitems(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double)
        Dim DatafineR As Date
        If IsNothing.IsNt(VariabiliComuni.NomeContabilità) Then
            ' An empty table name falls back to Partitadoppia, so the FROM clauses always name a
            ' table.
            VariabiliComuni.NomeContabilità = "Partitadoppia"
        End If
        ' Dropping a view that does not exist raises an error, and Resume Next lets the sub carry
        ' on to the CREATE.
        On Error Resume Next
        sql = "drop view MastriAcces"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [MastriAcces] AS "
        ' DateSerial accepts day 0 and rolls back a month, so a DataInizio on the first of a month
        ' gives the last day of the previous month as the end of the carry-forward range.
        DatafineR = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)
        On Error GoTo L0
        ' The carry-forward rows are built only when DataBilancio is earlier than DataInizio;
        ' otherwise the view holds the period rows alone.
        If DataBilancio < DataInizio Then
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " conti.idconto as idgruppo,"
            sql = sql & vbCrLf & " conti.contoreport as budgetitem,"
            sql = sql & vbCrLf & " conti.nomeconto as dettagli,"
            sql = sql & vbCrLf & " conti.idmastro as idmacro,"
            sql = sql & StringaData(DataInizio) & " As DataInizio,"
            sql = sql & StringaData(DataFine) & " As Datafine,"
            sql = sql & vbCrLf & "  P.IdProgetto, "
            sql = sql & vbCrLf & "  P.IDContatto, "
            ' Each optional column is selected from P only when its flag is set or a filter value
            ' is given. Otherwise it becomes a constant, so the sums collapse across that
            ' dimension. These conditions must match the GROUP BY lines below.
            If VariabiliComuni.RaggruppaValuta Then sql = sql & vbCrLf & "  P.IdValuta," Else sql = sql & vbCrLf & " 1001 as IdValuta,"
            If VariabiliComuni.RaggruppaSede Or Not IsNothing.IsNt(C_Sede) Then sql = sql & vbCrLf & "  P.idsedecompetenza," Else sql = sql & vbCrLf & " 0 as idsedecompetenza,"
            If VariabiliComuni.RaggruppaSedeAmm Or Not IsNothing.IsNt(C_SedeAmm) Then sql = sql & vbCrLf & "  P.idsedeamm," Else sql = sql & vbCrLf & " 0 as idsedeamm,"
            If VariabiliComuni.RaggruppaProgetto Or Not IsNothing.IsNt(C_Progetto) Then sql = sql & vbCrLf & "  P.idprogettorendiconto," Else sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
            sql = sql & StringaData(DataInizio) & " AS DataTransazione,"
            sql = sql & StringaData(DataInizio) & " As DataFattura, "
            sql = sql & vbCrLf & " '' as NumeroFatturaAcquisto, "
            sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & " ' ' as Ref_Nr,"
            ' The summed amounts are cast to decimal(18, 2), so these columns line up with the
            ' plain amounts selected in the second part.
            sql = sql & vbCrLf & " cast( Sum( P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            sql = sql & vbCrLf & " cast( Sum( P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            sql = sql & vbCrLf & " cast( Sum( P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
            sql = sql & vbCrLf & " cast( Sum( P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
            ' The carry-forward rows have no single transaction, so zeros fill the last two
            ' columns. This keeps the column count at 23, the same as the period SELECT that UNION
            ' requires.
            sql = sql & vbCrLf & " 0 as NumeroTransazione, 0 as idtransazione"
            sql = sql & vbCrLf & " From " & VariabiliComuni.NomeContabilità & " AS P  INNER  join conti on conti.idconto =  P.idconto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  P.DataTransazione between "
            ' The carry-forward rows take the date range from DataBilancio to DatafineR, while the
            ' rows themselves are stamped with DataInizio.
            sql = sql & StringaData(DataBilancio)
            sql = sql & vbCrLf & " And "
            sql = sql & StringaData(DatafineR)
            sql = sql & vbCrLf & " ) "
            If Not IsNothing.IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " And "
                ' Numeric filter values are concatenated into the SQL directly, without quotes.
                sql = sql & vbCrLf & "  P.idprogettorendiconto= " & C_Progetto
            End If
            If Not IsNothing.IsNt(C_Sede) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " ( P.idsedecompetenza=" & C_Sede
                sql = sql & vbCrLf & ") "
            End If
            If Not IsNothing.IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & "  P.idsedeAmm=" & C_SedeAmm
            End If
            ' The account range applies only when both bounds are non-empty. Quotes inside the
            ' bounds are doubled so they stay inside the SQL string literals.
            If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " conti.contoreport between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
            End If
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " conti.idconto,"
            sql = sql & vbCrLf & " conti.contoreport,"
            sql = sql & vbCrLf & " conti.nomeconto,"
            sql = sql & vbCrLf & "  P.idprogetto, "
            sql = sql & vbCrLf & "  P.IDContatto,"
            ' These lines mirror the SELECT conditions above. Every column taken from P without
            ' aggregation must also appear in the GROUP BY.
            If VariabiliComuni.RaggruppaSede Or Not IsNothing.IsNt(C_Sede) Then sql = sql & vbCrLf & "  P.idsedecompetenza,"
            If VariabiliComuni.RaggruppaSedeAmm Or Not IsNothing.IsNt(C_SedeAmm) Then sql = sql & vbCrLf & "  P.idsedeamm,"
            If VariabiliComuni.RaggruppaValuta Then sql = sql & vbCrLf & "  P.IdValuta,"
            If VariabiliComuni.RaggruppaProgetto Or Not IsNothing.IsNt(C_Progetto) Then sql = sql & vbCrLf & "  P.idprogettorendiconto,"
            sql = sql & vbCrLf & " conti.idmastro"
            ' UNION, rather than UNION ALL, also drops identical rows across both parts.
            sql = sql & vbCrLf & " UNION "
        End If
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " conti.idconto as idgruppo,"
        sql = sql & vbCrLf & " conti.contoreport as budgetitem,"
        sql = sql & vbCrLf & " conti.nomeconto as dettagli ,"
        sql = sql & vbCrLf & " conti.idmastro as idmacro,"
        sql = sql & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & "  P.IdProgetto, "
        sql = sql & vbCrLf & "  P.IDContatto, "
        ' The period rows always carry the real values for valuta, site, admin site and project,
        ' whatever the grouping flags say.
        sql = sql & vbCrLf & "  P.IdValuta,"
        sql = sql & vbCrLf & "  P.idsedecompetenza,"
        sql = sql & vbCrLf & "  P.idsedeamm,"
        sql = sql & vbCrLf & "  P.idprogettorendiconto,"
        sql = sql & vbCrLf & " DataTransazione,"

        sql = sql & vbCrLf & " DataFattura, "
        sql = sql & vbCrLf & " NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " Ref_Nr,"
        sql = sql & vbCrLf & "  P.ImportoDepositi AS ImportoDepositi,"
        sql = sql & vbCrLf & "  P.ImportoPrelievi AS importoprelievi,"
        sql = sql & vbCrLf & "  P.EuroDepositi AS eurodepositi,"
        sql = sql & vbCrLf & "  P.EuroPrelievi AS EuroPrelievi,"
        sql = sql & vbCrLf & "  P.NumeroTransazione, "
        sql = sql & vbCrLf & "  P.IdTransazione"
        sql = sql & vbCrLf & " From " & VariabiliComuni.NomeContabilità & " AS P  INNER  join conti on conti.idconto =  P.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & "  P.DataTransazione between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & "  P.idprogettorendiconto= " & C_Progetto
        End If
        If Not IsNothing.IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & "  P.idsedeAmm=" & C_SedeAmm
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idsedecompetenza=" & C_Sede
            sql = sql & vbCrLf & ") "
        End If
        If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " conti.contoreport between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If

        ' From this point any error jumps to L0, which resumes at the next statement, so a failed
        ' CREATE does not stop the sub.
        On Error GoTo L0
        EseguiSqlComm(sql)
        Exit Sub
L0:
        Resume Next
    End Sub


End Module
