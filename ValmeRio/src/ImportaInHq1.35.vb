' Copies double-entry rows of the partitadoppia table from a source database into an output
' database, and refreshes chosen columns of output rows from the source.
' Import_partitadoppiaBilancio bulk-inserts each source row dated before F_DataEsercizio() and
' then records the run through AggiornaSynchro. AggiornaLggReportLocked runs four correlated
' updates that pull ReportLocked, IsoValuta, DareRendiconto and AvereRendiconto back from the
' source for one project and a report-date range. Both build SQL text in the shared sql or sSql
' variables and run it on the shared connection cn, with database names bracket-quoted after
' doubling any ']'.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Overwrites four columns of output rows with the values held by their matching source rows.
    ''' Only rows whose idprogettorendiconto equals C_PrT and whose Datareport falls between C_DatT
    ''' and C_DatTR are touched. DbOut and DbSource are ByVal, so the escaping below does not reach
    ''' the caller.
    ''' </summary>
    Private Sub AggiornaLggReportLocked(ByVal C_PrT As Double, ByVal C_DatT As Date, ByVal C_DatTR As Date, ByVal DbOut As String, ByVal DbSource As String)

        ' A failing cn.Execute is skipped and the next update still runs, so one failing column
        ' does not stop the other three, and no error reaches the caller.
        On Error Resume Next

        ' Only a strictly increasing range goes ahead. Equal dates and a start after the end both
        ' return before any SQL is built, so C_DatT = C_DatTR gives no update even though BETWEEN
        ' would match that single day.
        If C_DatT = C_DatTR Then
            Exit Sub
        ElseIf C_DatT > C_DatTR Then
            Exit Sub
        ElseIf IsNt(C_PrT) Then
            Exit Sub
        End If

        ' Doubling ']' lets a name containing that character sit inside the [..] identifiers used
        ' below, so a name db]x is written as [db]]x].
        DbOut = Replace(DbOut, "]", "]]")
        DbSource = Replace(DbSource, "]", "]]")

        sql = "update  [" & DbOut & "].[dbo].[partitadoppia] "
        ' The scalar subquery matches each output row to source rows on the four key columns.
        ' GROUP BY collapses several matches that share one ReportLocked value into a single row.
        ' If they hold different values, the subquery yields more than one row and the statement
        ' fails. When no source row matches, the subquery gives NULL and ReportLocked becomes
        ' NULL.
        sql = sql & vbCrLf & " set ReportLocked = (Select ReportLocked "

        sql = sql & vbCrLf & " From [" & DbSource & "].[dbo].[partitadoppia] P "
        sql = sql & vbCrLf & " Where"
        sql = sql & vbCrLf & " P.ComodoAutonumbersede = [" & DbOut & "].[dbo].[partitadoppia].ComodoAutonumbersede "
        sql = sql & vbCrLf & " And P.idsedelocale = [" & DbOut & "].[dbo].[partitadoppia].idsedelocale "
        sql = sql & vbCrLf & " And P.numerotransazione = [" & DbOut & "].[dbo].[partitadoppia].numerotransazione "
        sql = sql & vbCrLf & " And P.idsede = [" & DbOut & "].[dbo].[partitadoppia].idsede "
        sql = sql & vbCrLf & " Group By "
        sql = sql & vbCrLf & " ReportLocked )"

        ' This outer filter applies to the output table. Rows lacking ComodoAutonumbersede or
        ' idsedelocale are left alone, since a NULL key can never equal a source key and would
        ' otherwise be overwritten with NULL.
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Not ComodoAutonumbersede Is null And Not idsedelocale Is null"
        ' C_PrT is a Double turned into text by concatenation, so a whole value such as 12 becomes
        ' the literal 12.
        sql = sql & vbCrLf & " and idprogettorendiconto = " & C_PrT
        ' BETWEEN is inclusive at both ends: with C_DatT of 1 January and C_DatTR of 31 March,
        ' rows reported on either boundary day are updated too. The date literals come from
        ' StringaData.
        sql = sql & vbCrLf & " and Datareport between  " & StringaData(C_DatT) & " AND " & StringaData(C_DatTR)

        cn.Execute(sql)

        sql = "update  [" & DbOut & "].[dbo].[partitadoppia] "
        ' Same statement shape as the ReportLocked update, copying IsoValuta with the same keys,
        ' project and date range.
        sql = sql & vbCrLf & " set IsoValuta = (Select IsoValuta "

        sql = sql & vbCrLf & " From [" & DbSource & "].[dbo].[partitadoppia] P "
        sql = sql & vbCrLf & " Where"
        sql = sql & vbCrLf & " P.ComodoAutonumbersede = [" & DbOut & "].[dbo].[partitadoppia].ComodoAutonumbersede "
        sql = sql & vbCrLf & " And P.idsedelocale = [" & DbOut & "].[dbo].[partitadoppia].idsedelocale "
        sql = sql & vbCrLf & " And P.numerotransazione = [" & DbOut & "].[dbo].[partitadoppia].numerotransazione "
        sql = sql & vbCrLf & " And P.idsede = [" & DbOut & "].[dbo].[partitadoppia].idsede "
        sql = sql & vbCrLf & " Group By "
        sql = sql & vbCrLf & " IsoValuta )"

        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Not ComodoAutonumbersede Is null And Not idsedelocale Is null"
        sql = sql & vbCrLf & " and idprogettorendiconto = " & C_PrT
        sql = sql & vbCrLf & " and Datareport between  " & StringaData(C_DatT) & " AND " & StringaData(C_DatTR)

        cn.Execute(sql)


        sql = "update  [" & DbOut & "].[dbo].[partitadoppia] "
        ' Matching here also requires equal Eurodepositi and EuroPrelievi. An output row whose
        ' amounts no longer equal those of any source row with the same keys therefore gets NULL.
        ' Grouping by the amounts as well does not split groups, since the correlation already
        ' fixes them.
        sql = sql & vbCrLf & " set DareRendiconto = (Select DareRendiconto "

        sql = sql & vbCrLf & " From [" & DbSource & "].[dbo].[partitadoppia] P "
        sql = sql & vbCrLf & " Where"
        sql = sql & vbCrLf & " P.ComodoAutonumbersede = [" & DbOut & "].[dbo].[partitadoppia].ComodoAutonumbersede "
        sql = sql & vbCrLf & " And P.idsedelocale = [" & DbOut & "].[dbo].[partitadoppia].idsedelocale "
        sql = sql & vbCrLf & " And P.numerotransazione = [" & DbOut & "].[dbo].[partitadoppia].numerotransazione "
        sql = sql & vbCrLf & " And P.idsede = [" & DbOut & "].[dbo].[partitadoppia].idsede "
        sql = sql & vbCrLf & " And P.Eurodepositi = [" & DbOut & "].[dbo].[partitadoppia].Eurodepositi "
        sql = sql & vbCrLf & " And P.EuroPrelievi = [" & DbOut & "].[dbo].[partitadoppia].EuroPrelievi "
        sql = sql & vbCrLf & " Group By "
        sql = sql & vbCrLf & " DareRendiconto ,P.Eurodepositi, P.EuroPrelievi )"

        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Not ComodoAutonumbersede Is null And Not idsedelocale Is null"
        sql = sql & vbCrLf & " and idprogettorendiconto = " & C_PrT
        sql = sql & vbCrLf & " and Datareport between  " & StringaData(C_DatT) & " AND " & StringaData(C_DatTR)

        cn.Execute(sql)

        sql = "update  [" & DbOut & "].[dbo].[partitadoppia] "
        ' Mirrors the DareRendiconto update for AvereRendiconto, with the same six-column match
        ' and the same NULL result when nothing matches.
        sql = sql & vbCrLf & " set AvereRendiconto = (Select AvereRendiconto "

        sql = sql & vbCrLf & " From [" & DbSource & "].[dbo].[partitadoppia] P "
        sql = sql & vbCrLf & " Where"
        sql = sql & vbCrLf & " P.ComodoAutonumbersede = [" & DbOut & "].[dbo].[partitadoppia].ComodoAutonumbersede "
        sql = sql & vbCrLf & " And P.idsedelocale = [" & DbOut & "].[dbo].[partitadoppia].idsedelocale "
        sql = sql & vbCrLf & " And P.numerotransazione = [" & DbOut & "].[dbo].[partitadoppia].numerotransazione "
        sql = sql & vbCrLf & " And P.idsede = [" & DbOut & "].[dbo].[partitadoppia].idsede "
        sql = sql & vbCrLf & " And P.Eurodepositi = [" & DbOut & "].[dbo].[partitadoppia].Eurodepositi "
        sql = sql & vbCrLf & " And P.EuroPrelievi = [" & DbOut & "].[dbo].[partitadoppia].EuroPrelievi "
        sql = sql & vbCrLf & " Group By "
        sql = sql & vbCrLf & " AvereRendiconto,P.Eurodepositi, P.EuroPrelievi )"

        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Not ComodoAutonumbersede Is null And Not idsedelocale Is null"
        sql = sql & vbCrLf & " and idprogettorendiconto = " & C_PrT
        sql = sql & vbCrLf & " and Datareport between  " & StringaData(C_DatT) & " AND " & StringaData(C_DatTR)

        cn.Execute(sql)


    End Sub
    ''' <summary>
    ''' Inserts into the output partitadoppia each source row whose dataTransazione is before
    ''' F_DataEsercizio(), then logs the run with AggiornaSynchro. DbOut and DbSource are ByRef but
    ''' only read. The ']' escaping is applied inline, so the caller's strings stay as given.
    ''' </summary>
    Public Sub Import_partitadoppiaBilancio(ByRef DbOut As String, ByRef DbSource As String)
        ' dt holds the cut-off date as text and det the log message; both are passed to
        ' AggiornaSynchro.
        Dim dt As String = ""
        Dim det As String = ""
        ';-----------------------------------
        ''Import solo partite del bilancio inizio primo anno esercizio sino alla data esercizio la data di importazione
        ';-----------------------------------

        On Error GoTo Errore_Handler

        '*************** inizio Partita Doppia********************************************************************************
        sSql = "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[partitadoppia] ("
        ' The target column list and the SELECT list below are matched by position, not by name. A
        ' column added or moved in one list must be added or moved at the same place in the other.
        sSql = sSql & vbCrLf & "NumeroTransazioneTemp"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDContatto"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,ImportoDepositi"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,Spunta"
        sSql = sSql & vbCrLf & " ,Correzione"
        sSql = sSql & vbCrLf & " ,Definito"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,idgruppo"
        sSql = sSql & vbCrLf & " ,SezIva"
        sSql = sSql & vbCrLf & " ,TipoIva"
        sSql = sSql & vbCrLf & " ,NumeroFattura"
        sSql = sSql & vbCrLf & " ,NumeroFatturaAcquisto"
        sSql = sSql & vbCrLf & " ,DataFattura"
        sSql = sSql & vbCrLf & " ,TraIva"
        sSql = sSql & vbCrLf & " ,Aliquota"
        sSql = sSql & vbCrLf & " ,QuotaDeduzione"
        sSql = sSql & vbCrLf & " ,IdSedeCompetenza"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " ,IdPrevidenza"
        sSql = sSql & vbCrLf & " ,IdImpegnoDettaglio"
        sSql = sSql & vbCrLf & " ,Seleziona"
        sSql = sSql & vbCrLf & " ,Badge"
        sSql = sSql & vbCrLf & " ,DareRendiconto"
        sSql = sSql & vbCrLf & " ,AvereRendiconto"
        sSql = sSql & vbCrLf & " ,Dividi"
        sSql = sSql & vbCrLf & " ,EuroDepositiInforEuro"
        sSql = sSql & vbCrLf & " ,EuroPrelieviInforEuro"
        sSql = sSql & vbCrLf & " ,EuroDepositiUic"
        sSql = sSql & vbCrLf & " ,EuroPrelieviUic"
        sSql = sSql & vbCrLf & " ,EuroCont"
        sSql = sSql & vbCrLf & " ,eurobilancio"
        sSql = sSql & vbCrLf & " ,EuroReport"
        sSql = sSql & vbCrLf & " ,DiffCambioInforEuro"
        sSql = sSql & vbCrLf & " ,DiffCambioUic"
        sSql = sSql & vbCrLf & " ,IsoValuta"
        sSql = sSql & vbCrLf & " ,DValuta"
        sSql = sSql & vbCrLf & " ,AValuta"
        sSql = sSql & vbCrLf & " ,DareBLoco"
        sSql = sSql & vbCrLf & " ,AvereBLoco"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " ,idPagamento"
        sSql = sSql & vbCrLf & " ,Loco"
        sSql = sSql & vbCrLf & " ,ReportLocked"
        sSql = sSql & vbCrLf & " , NrRes"
        sSql = sSql & vbCrLf & ", Quantita"
        sSql = sSql & vbCrLf & ", Prezzo "
        sSql = sSql & vbCrLf & " , NrPr "
        sSql = sSql & vbCrLf & " , IDMacroP  "
        sSql = sSql & vbCrLf & " , IDModuloP "
        sSql = sSql & vbCrLf & " , IDAreaBilP   "
        sSql = sSql & vbCrLf & " , IDQuadroP  "
        sSql = sSql & vbCrLf & " , IDBilETSP"
        sSql = sSql & vbCrLf & " , IDEconP "
        sSql = sSql & vbCrLf & " , IDGruppiP  "
        sSql = sSql & vbCrLf & " )"


        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & " NumeroTransazioneTemp"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDContatto"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,ImportoDepositi"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,Spunta"
        sSql = sSql & vbCrLf & " ,Correzione"
        sSql = sSql & vbCrLf & " ,Definito"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,idgruppo"
        sSql = sSql & vbCrLf & " ,SezIva"
        sSql = sSql & vbCrLf & " ,TipoIva"
        sSql = sSql & vbCrLf & " ,NumeroFattura"
        sSql = sSql & vbCrLf & " ,NumeroFatturaAcquisto"
        sSql = sSql & vbCrLf & " ,DataFattura"
        sSql = sSql & vbCrLf & " ,TraIva"
        sSql = sSql & vbCrLf & " ,Aliquota"
        sSql = sSql & vbCrLf & " ,QuotaDeduzione"
        sSql = sSql & vbCrLf & " ,IdSedeCompetenza"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " ,IdPrevidenza"
        sSql = sSql & vbCrLf & " ,IdImpegnoDettaglio"
        ' This literal sits in the 36th position, matching Seleziona in the target list, so
        ' imported rows start with Seleziona = 0 whatever the source holds.
        sSql = sSql & vbCrLf & " ,0" 'Ins. Veramente
        sSql = sSql & vbCrLf & " ,Badge"
        sSql = sSql & vbCrLf & " ,DareRendiconto"
        sSql = sSql & vbCrLf & " ,AvereRendiconto"
        sSql = sSql & vbCrLf & " ,Dividi"
        sSql = sSql & vbCrLf & " ,EuroDepositiInforEuro"
        sSql = sSql & vbCrLf & " ,EuroPrelieviInforEuro"
        sSql = sSql & vbCrLf & " ,EuroDepositiUic"
        sSql = sSql & vbCrLf & " ,EuroPrelieviUic"
        sSql = sSql & vbCrLf & " ,EuroCont"
        sSql = sSql & vbCrLf & " ,eurobilancio"
        sSql = sSql & vbCrLf & " ,EuroReport"
        sSql = sSql & vbCrLf & " ,DiffCambioInforEuro"
        sSql = sSql & vbCrLf & " ,DiffCambioUic"
        sSql = sSql & vbCrLf & " ,IsoValuta"
        sSql = sSql & vbCrLf & " ,DValuta"
        sSql = sSql & vbCrLf & " ,AValuta"
        sSql = sSql & vbCrLf & " ,DareBLoco"
        sSql = sSql & vbCrLf & " ,AvereBLoco"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " ,idPagamento"
        sSql = sSql & vbCrLf & " ,Loco"
        sSql = sSql & vbCrLf & " ,ReportLocked"
        sSql = sSql & vbCrLf & " , NrRes"
        sSql = sSql & vbCrLf & ", Quantita"
        sSql = sSql & vbCrLf & ", Prezzo "
        sSql = sSql & vbCrLf & " , NrPr "
        sSql = sSql & vbCrLf & " , IDMacroP  "
        sSql = sSql & vbCrLf & " , IDModuloP "
        sSql = sSql & vbCrLf & " , IDAreaBilP   "
        sSql = sSql & vbCrLf & " , IDQuadroP  "
        sSql = sSql & vbCrLf & " , IDBilETSP"
        sSql = sSql & vbCrLf & " , IDEconP "
        sSql = sSql & vbCrLf & " , IDGruppiP  "
        ' Only this FROM names the source database; every unqualified column above resolves
        ' against that table.
        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[partitadoppia]"
        sSql = sSql & vbCrLf & " where "

        ' The comparison is strict, so a row dated exactly on the F_DataEsercizio() date is not
        ' imported. The date written to the log comes from a second call below, not from this one.
        sSql = sSql & vbCrLf & " dataTransazione  < " & StringaData(F_DataEsercizio())

        ' Rows already present in DbOut are not checked for, so each call inserts every matching
        ' source row again. An insert error is shown to the user, and the sync is then not
        ' recorded.
        cn.Execute(sSql)

        ' CStr formats the date with the current culture, so the text passed to AggiornaSynchro
        ' follows the machine's regional settings.
        dt = CStr(F_DataEsercizio())
        det = " Imported Balance sheets before " & dt

        ' IdSource is read from module state rather than passed in, so it has to identify the
        ' source before this sub runs.
        AggiornaSynchro(IdSource, det, dt)

        Exit Sub
Errore_Handler:
        ' Reached from any failing statement after On Error GoTo, including F_DataEsercizio and
        ' AggiornaSynchro. After the message the sub returns normally, so the caller sees no
        ' error.
        MsgBox(Err.Description)
        Exit Sub

    End Sub


End Module
