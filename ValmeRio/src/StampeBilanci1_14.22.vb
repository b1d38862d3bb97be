' Builds SQL for ledger reports over a double-entry table whose name is held in NomeContabilità.
' The two Sub methods drop and recreate the MastriAcces view through the connection cn. The
' function returns a UNION fragment that another query appends. The view builders select different
' columns, so the columns MastriAcces ends up with depend on which builder ran last. All three
' methods read settings declared outside them (the Raggruppa* flags and Id_LinguaClient) and
' overwrite the shared strings sql and Ssql, so these calls must not overlap with other code that
' uses those strings.
Imports ADODB

Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Rebuilds MastriAcces with one row per ledger line dated from DataInizio to DataFine. When
    ''' DataBilancio falls before DataInizio, it also adds carried-forward totals for the revenue
    ''' and cost macro groups over the days before the period.
    ''' </summary>
    Public Sub CaricaMastriRep(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double, Optional ByRef SiNo As Boolean = False)
        ' An empty table name falls back to the default ledger table, and the new value stays in
        ' the shared variable for later calls.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        ' Dropping fails when the view does not exist yet, and Resume Next lets the CREATE go
        ' ahead anyway.
        On Error Resume Next
        sql = "drop view MastriAcces"
        ModuliUniversali.EseguiSqlComm(sql)
        'apro la vista
        sql = " CREATE VIEW [MastriAcces] AS "
        Dim DataInizioPRima As Date
        ' DateSerial rolls day 0 back into the previous month, so a start on day 1 of month 3
        ' gives the last day of month 2. This is the end of the carry-forward range.
        DataInizioPRima = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)
        ' From here on, L0 shows the error message and then resumes at the next statement.
        On Error GoTo L0
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " gruppicoge.idgruppo,"
        sql &= vbCrLf & " gruppicoge.budgetitem,"
        sql &= vbCrLf & " gruppicoge.Dettagli,"
        sql &= vbCrLf & " gruppicoge.IDMacro,"
        sql &= vbCrLf & "  P.IDConto,"
        ' The date literal follows the preceding comma directly, because a line break is not
        ' needed inside the select list.
        sql &= ModuliUniversali.StringaData(DataInizio) & " As DataInizio,"
        sql &= ModuliUniversali.StringaData(DataFine) & " As DataFine,"
        sql &= vbCrLf & "  P.IdProgetto, "
        sql &= vbCrLf & "  P.IDContatto, "
        sql &= vbCrLf & "  P.IdValuta,"
        sql &= vbCrLf & "  P.idsedecompetenza,"
        sql &= vbCrLf & "  P.idsedeamm,"
        sql &= vbCrLf & "  P.idprogettorendiconto,"
        sql &= vbCrLf & " DataTransazione,"
        sql &= vbCrLf & " DataFattura, "
        sql &= vbCrLf & " NumeroFatturaAcquisto, "
        sql &= vbCrLf & " Description,"
        sql &= vbCrLf & " Ref_Nr,"
        sql &= vbCrLf & "  P.ImportoDepositi,"
        sql &= vbCrLf & "  P.ImportoPrelievi,"
        sql &= vbCrLf & "  P.EuroDepositi,"
        sql &= vbCrLf & "  P.EuroPrelievi,"
        sql &= vbCrLf & "  P.DareRendiconto,"
        sql &= vbCrLf & "  P.AvereRendiconto,"
        sql &= vbCrLf & "  P.IsoValuta,"
        sql &= vbCrLf & "  P.TassoCambio,"
        sql &= vbCrLf & "  P.NumeroTransazione, "
        sql &= vbCrLf & "  P.Idtransazione"
        ' The inner join drops ledger rows whose idgruppo has no gruppicoge row.
        sql &= vbCrLf & " From " & NomeContabilità & " AS P  INNER  join gruppicoge on gruppicoge.idgruppo =  P.idgruppo"
        sql &= vbCrLf & " where "
        sql &= vbCrLf & " ( "
        ' BETWEEN includes both ends, so transactions dated exactly DataInizio or DataFine are
        ' included.
        sql &= vbCrLf & "  P.DataTransazione between " & ModuliUniversali.StringaData(DataInizio)
        sql &= vbCrLf & " And " & ModuliUniversali.StringaData(DataFine)
        sql &= vbCrLf & " ) "
        ' SiNo narrows the rows to macro group 4.
        If SiNo Then
            sql &= vbCrLf & " And gruppicoge.idmacro = 4"
        End If
        ' Each optional filter is added only when IsNothing.IsNt does not report the argument as
        ' empty. Numeric values are concatenated as text.
        If Not IsNothing.IsNt(C_Progetto) Then

            sql &= vbCrLf & " And "
            sql &= vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
        End If
        If Not IsNothing.IsNt(C_SedeAmm) Then

            sql &= vbCrLf & " And "
            sql &= vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
        End If
        If Not IsNothing.IsNt(C_Sede) Then

            sql &= vbCrLf & " And "
            sql &= vbCrLf & " ( P.idsedecompetenza=" & C_Sede
            sql &= vbCrLf & ") "
        End If
        ' The account range is applied only when both bounds are given. It compares budgetitem as
        ' strings, and doubling the single quotes keeps each bound a single SQL literal.
        If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
            sql &= vbCrLf & " And "
            sql &= vbCrLf & " gruppicoge.budgetitem between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If
        ' DataBilancio is ByRef, so moving it to F_DataInizioContab(DataInizio) also changes the
        ' caller's variable.
        If DataBilancio > DataInizio Then
            DataBilancio = F_DataInizioContab(DataInizio)
        End If
        ' Equal dates skip the carry-forward part completely, leaving only the detail rows.
        If DataBilancio < DataInizio Then
            sql &= vbCrLf & " UNION "
            sql &= vbCrLf & " SELECT "
            sql &= vbCrLf & " gruppicoge.idgruppo,"
            sql &= vbCrLf & " gruppicoge.budgetitem,"
            sql &= vbCrLf & " gruppicoge.Dettagli,"
            sql &= vbCrLf & " gruppicoge.IDMacro,"
            ' UNION matches columns by position, so this select must keep the same 28 columns in
            ' the same order as the detail select above. The names here do not matter.
            sql &= vbCrLf & " 0 as IDConto," & ModuliUniversali.StringaData(DataInizio) & " As DataInizio," & ModuliUniversali.StringaData(DataFine) & " As Datafine,"
            sql &= vbCrLf & "  P.IdProgetto, "
            sql &= vbCrLf & "  P.IDContatto, "
            ' Without currency grouping, every currency is summed into one row, and that row gets
            ' the constant IdValuta 1001.
            If RaggruppaValuta Then
                sql &= vbCrLf & "  P.IdValuta,"
            Else
                sql &= vbCrLf & " 1001 as IdValuta,"
            End If
            ' An ID column is kept only when its grouping flag is set or a filter already fixes
            ' its value. Otherwise it becomes 0 and is left out of GROUP BY, so for example the
            ' totals of all competence sites collapse into one row.
            If RaggruppaSede Or Not IsNothing.IsNt(C_Sede) Then
                sql &= vbCrLf & "  P.idsedecompetenza,"
            Else
                sql &= vbCrLf & " 0 as idsedecompetenza,"

            End If
            If RaggruppaSedeAmm Or Not IsNothing.IsNt(C_SedeAmm) Then
                sql &= vbCrLf & "  P.idsedeamm,"
            Else
                sql &= vbCrLf & " 0 as idsedeamm,"

            End If
            If RaggruppaProgetto Or Not IsNothing.IsNt(C_Progetto) Then
                sql &= vbCrLf & "  P.idprogettorendiconto,"
            Else
                sql &= vbCrLf & " 0 as idprogettorendiconto,"

            End If
            ' The totals are dated on the first day of the period, which places them at its start.
            sql &= ModuliUniversali.StringaData(DataInizio) & " AS DataTransazione,"
            sql &= ModuliUniversali.StringaData(DataInizio) & " As DataFattura, "
            sql &= vbCrLf & " '' as NumeroFatturaAcquisto, "
            sql &= vbCrLf & " 'Balance from previous period ' as Description,"
            sql &= vbCrLf & " ' ' as Ref_Nr,"

            ' Each sum is cast to decimal(18, 2) so the totals round to two places.
            sql &= vbCrLf & " cast( Sum( P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            sql &= vbCrLf & " cast( Sum( P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            sql &= vbCrLf & " cast( Sum( P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
            sql &= vbCrLf & " cast( Sum( P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
            sql &= vbCrLf & " cast( Sum( P.DareRendiconto)  AS decimal(18, 2)) AS DareRendiconto,"
            sql &= vbCrLf & " cast( Sum( P.AvereRendiconto)  AS decimal(18, 2)) AS AvereRendiconto,"
            sql &= vbCrLf & "  P.IsoValuta,"
            ' This constant 0 takes the place of the TassoCambio column.
            sql &= vbCrLf & " 0,"
            sql &= vbCrLf & " 0 as NumeroTransazione, 0 as IdTransazione"

            sql &= vbCrLf & " From " & NomeContabilità & " AS P  INNER  join gruppicoge on gruppicoge.idgruppo =  P.idgruppo"
            sql &= vbCrLf & " where "
            sql &= vbCrLf & " ( "
            ' The carry-forward range runs from DataBilancio through the day before DataInizio, so
            ' it does not overlap the detail rows.
            sql &= vbCrLf & "  P.DataTransazione between " & ModuliUniversali.StringaData(DataBilancio)
            sql &= vbCrLf & " And " & ModuliUniversali.StringaData(DataInizioPRima)
            sql &= vbCrLf & " ) "
            ' Only macro groups 2 and 3 are carried forward.
            sql &= vbCrLf & " And  gruppicoge.idmacro between 2 and 3" '		    si voleva qui stampare solo i conti ricavo e costo
            If SiNo Then
                sql &= vbCrLf & " And gruppicoge.idmacro = 4"
            End If
            If Not IsNothing.IsNt(C_Progetto) Then

                sql &= vbCrLf & " And "
                sql &= vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
            End If
            If Not IsNothing.IsNt(C_Sede) Then

                sql &= vbCrLf & " And "
                sql &= vbCrLf & " ( P.idsedecompetenza=" & C_Sede
                sql &= vbCrLf & ") "
            End If
            If Not IsNothing.IsNt(C_SedeAmm) Then

                sql &= vbCrLf & " And "
                sql &= vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
            End If

            If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
                sql &= vbCrLf & " And "
                sql &= vbCrLf & " gruppicoge.budgetitem between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
            End If
            ' GROUP BY must list every non-aggregated column that the select keeps from P. This is
            ' why each optional column is added under the same condition that selected it.
            sql &= vbCrLf & " GROUP BY "
            sql &= vbCrLf & " gruppicoge.idgruppo,"
            sql &= vbCrLf & " gruppicoge.budgetitem,"
            sql &= vbCrLf & " gruppicoge.Dettagli,"
            sql &= vbCrLf & "  P.idprogetto, "
            sql &= vbCrLf & "  P.IDContatto,"
            sql &= vbCrLf & "  P.IsoValuta,"
            If RaggruppaSede Or Not IsNothing.IsNt(C_Sede) Then
                sql &= vbCrLf & "  P.idsedecompetenza,"
            End If
            If RaggruppaSedeAmm Or Not IsNothing.IsNt(C_SedeAmm) Then
                sql &= vbCrLf & "  P.idsedeamm,"
            End If
            If RaggruppaValuta Then
                sql &= vbCrLf & "  P.IdValuta,"
            End If
            If RaggruppaProgetto Or Not IsNothing.IsNt(C_Progetto) Then
                sql &= vbCrLf & "  P.idprogettorendiconto,"
            End If
            sql &= vbCrLf & " gruppicoge.IDMacro"
        End If
        On Error GoTo L0

        ' Any failure here goes to L0. The message is shown and Resume Next then reaches Exit Sub,
        ' so the caller gets no error.
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds MastriAcces from EstrazioneDettaglioStampa, with Curr written into every row as
    ''' IsoValuta. In this version the view has TassoBil where the other has TassoCambio, and it has
    ''' no DareRendiconto or AvereRendiconto columns.
    ''' </summary>
    Public Sub CaricaMastriRepCurr(ByVal Curr As String, ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double, Optional ByRef SiNo As Boolean = False)
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        On Error Resume Next
        sql = "drop view MastriAcces"
        ModuliUniversali.EseguiSqlComm(sql)
        'apro la vista
        sql = " CREATE VIEW [MastriAcces] AS "
        Dim DataInizioPRima As Date
        DataInizioPRima = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)
        On Error GoTo L0
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " idgruppo,"
        sql &= vbCrLf & " budgetitem,"
        sql &= vbCrLf & " Dettagli,"
        sql &= vbCrLf & " IDMacro,"
        sql &= vbCrLf & " IDConto,"
        sql &= ModuliUniversali.StringaData(DataInizio) & " As DataInizio,"
        sql &= ModuliUniversali.StringaData(DataFine) & " As DataFine,"
        sql &= vbCrLf & " IdProgetto, "
        sql &= vbCrLf & " IDContatto, "
        sql &= vbCrLf & " IdValuta,"
        sql &= vbCrLf & " idsedecompetenza,"
        sql &= vbCrLf & " idsedeamm,"
        sql &= vbCrLf & " idprogettorendiconto,"
        sql &= vbCrLf & " DataTransazione,"
        sql &= vbCrLf & " DataFattura, "
        sql &= vbCrLf & " NumeroFatturaAcquisto, "
        sql &= vbCrLf & " Description,"
        sql &= vbCrLf & " Ref_Nr,"
        sql &= vbCrLf & " ImportoDepositi,"
        sql &= vbCrLf & " ImportoPrelievi,"
        ' The DareBLoco and AvereBLoco amounts fill the EuroDepositi and EuroPrelievi columns, so
        ' readers of the view get them under the usual names.
        sql &= vbCrLf & " (DareBLoco) as EuroDepositi,"
        sql &= vbCrLf & " (AvereBLoco) as EuroPrelievi,"
        sql &= vbCrLf & "'" & Replace(Curr, "'", "''") & "'  as IsoValuta,"
        sql &= vbCrLf & " TassoBil,"
        sql &= vbCrLf & " NumeroTransazione, "
        sql &= vbCrLf & " Idtransazione"

        sql &= vbCrLf & " From EstrazioneDettaglioStampa "
        ' NOT idcontatto > 0 keeps rows with idcontatto of 0 or less. Rows where idcontatto is
        ' NULL are dropped too, because the comparison is then unknown.
        sql &= vbCrLf & " where NOT idcontatto > 0"

        On Error GoTo L0

        cn.Execute(sql)
        Exit Sub
L0:
        ' As in CaricaMastriRep, errors here are shown to the user, and execution then continues
        ' with the next statement.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns a fragment that starts with UNION, to be appended to a query with the same 22
    ''' columns. It totals each contact's opening-balance entries dated DataBilancio, grouped by
    ''' contact type and company name.
    ''' </summary>
    Private Function F_StrAperturaMastriDebCr(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer,
                                         ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double, Optional ByRef SiNo As Boolean = False,
                                         Optional ByRef C_TipoAnagrafe As Double = Nothing) As String
        Dim StrSQL As String = ""
        ' Ssql is shared outside this function, so it is cleared first to stop earlier text from
        ' ending up in the result.
        Ssql = ""

        Ssql &= vbCrLf & "  UNION "
        Ssql &= vbCrLf & "  SELECT "
        Ssql &= vbCrLf & "  contatti.IdTipoAnagrafica,"
        Ssql &= vbCrLf & "  contatti.NomeSocietà,"
        Ssql &= vbCrLf & ModuliUniversali.StringaData(DataInizio) & " As DataInizio,"
        Ssql &= vbCrLf & ModuliUniversali.StringaData(DataFine) & " As Datafine,"

        Ssql &= vbCrLf & "   P.IdProgetto, "
        Ssql &= vbCrLf & "   P.IDContatto, "
        ' Without currency grouping, the currency becomes the constant 1001, the same as in the
        ' carry-forward select of CaricaMastriRep.
        If RaggruppaValuta Then
            Ssql &= vbCrLf & "   P.IdValuta,"
        Else
            Ssql &= vbCrLf & "  1001 as IdValuta,"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Ssql &= vbCrLf & "   P.idsedecompetenza,"
        Else
            Ssql &= vbCrLf & "  0 as idsedecompetenza,"
        End If
        If Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql &= vbCrLf & "   P.idsedeamm,"
        Else
            Ssql &= vbCrLf & "  0 as idsedeamm,"
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            Ssql &= vbCrLf & "   P.idprogettorendiconto,"
        Else
            Ssql &= vbCrLf & "  0 as idprogettorendiconto,"
        End If
        Ssql &= vbCrLf & ModuliUniversali.StringaData(DataInizio) & " AS DataTransazione,"
        Ssql &= vbCrLf & ModuliUniversali.StringaData(DataInizio) & " As DataFattura, "
        Ssql &= vbCrLf & "  '' as NumeroFatturaAcquisto, "

        ' The description text follows the client language: IT gives Italian, and any other value
        ' gives English.
        Select Case Id_LinguaClient
            Case "IT"

                Ssql &= vbCrLf & "  'Bilancio di Apertura periodo contabile' as Description,"
            Case Else
                Ssql &= vbCrLf & " 'Opening Balance'    as Description,"
        End Select
        Ssql &= vbCrLf & "  '   ' as Ref_Nr,"

        Ssql &= vbCrLf & "  cast(Sum( P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
        Ssql &= vbCrLf & "  cast(Sum( P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
        Ssql &= vbCrLf & "  cast(Sum( P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
        Ssql &= vbCrLf & "  cast(Sum( P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
        ' Min picks one transaction number for each grouped row. Ordering by NumeroTransazione
        ' then places the opening balance at its earliest entry.
        Ssql &= vbCrLf & "  Min(numeroTransazione)  as NumeroTransazione,"
        Ssql &= vbCrLf & "  0 as idsede,"
        Ssql &= vbCrLf & "  0 as idtransazione"

        Ssql &= vbCrLf & "  From " & NomeContabilità & " AS P  INNER  join contatti on contatti.idcontatto =  P.idcontatto"
        Ssql &= vbCrLf & " WHERE"
        ' Only entries dated exactly DataBilancio qualify, not a range of dates.
        Ssql &= vbCrLf & " ( P.DataTransazione = " & ModuliUniversali.StringaData(DataBilancio) & ")"
        ' A line counts only when its transaction, matched by NumeroTransazione and idsede, has a
        ' line on the account returned by Id_contoApertura().
        Ssql &= vbCrLf & " and ( EXISTS"
        Ssql &= vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        Ssql &= vbCrLf & "  WHERE"
        Ssql &= vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        Ssql &= vbCrLf & " and B.idsede =  P.idsede"
        Ssql &= vbCrLf & " and ("
        Ssql &= vbCrLf & " b.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " )))"

        If Not IsNothing.IsNt(C_Progetto) Then

            Ssql &= vbCrLf & "  And "
            Ssql &= vbCrLf & "  ( P.idprogettorendiconto= " & C_Progetto & ")"
        End If
        If Not IsNothing.IsNt(C_SedeAmm) Then

            Ssql &= vbCrLf & "  And "
            Ssql &= vbCrLf & "  ( P.idsedeAmm=" & C_SedeAmm & ")"
        End If
        If Not IsNothing.IsNt(C_Sede) Then

            Ssql &= vbCrLf & "  And "
            Ssql &= vbCrLf & "  ( P.idsedecompetenza=" & C_Sede
            Ssql &= vbCrLf & " ) "
        End If
        ' C_TipoAnagrafe defaults to Nothing, which is 0 for a Double. It filters only when IsNt
        ' does not report it as empty.
        If Not IsNothing.IsNt(C_TipoAnagrafe) Then

            Ssql &= vbCrLf & "  And "
            Ssql &= vbCrLf & "  contatti.idtipoanagrafica=" & C_TipoAnagrafe

        End If
        ' Here the range bounds apply to the contact's company name, not to an account item.
        If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
            Ssql &= vbCrLf & "  And "
            Ssql &= vbCrLf & "  contatti.NomeSocietà between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If
        ' IsoValuta is not selected in this fragment, so unlike the carry-forward query it is not
        ' grouped on. IDContatto is always grouped on and goes last, so no trailing comma is left.
        Ssql &= vbCrLf & "  GROUP BY "
        Ssql &= vbCrLf & "  contatti.IdTipoAnagrafica,"
        Ssql &= vbCrLf & "  contatti.NomeSocietà,"
        Ssql &= vbCrLf & "   P.idprogetto, "
        If RaggruppaValuta Then
            Ssql &= vbCrLf & "  P.IdValuta,"
        End If
        If RaggruppaSede Or Not IsNothing.IsNt(C_Sede) Then
            Ssql &= vbCrLf & "  P.idsedecompetenza,"
        End If
        If RaggruppaSedeAmm Or Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql &= vbCrLf & "  P.idsedeamm,"
        End If

        If RaggruppaProgetto Or Not IsNothing.IsNt(C_Progetto) Then
            Ssql &= vbCrLf & "  P.idprogettorendiconto,"
        End If
        Ssql &= vbCrLf & "   P.IDContatto"
        ' The result is copied out of the shared Ssql before it is returned, so the caller
        ' receives this fragment.
        StrSQL = Ssql
        Return StrSQL
    End Function


End Module
