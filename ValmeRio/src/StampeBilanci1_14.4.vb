' Builds the temporary balance table TmpBilancio for a date range, optionally limited to one
' project, one sede or one stato. Calcola_Bil_Msc first empties the work tables. It then recreates
' the view EstrazioneBilancioMastri as a union of per-account sums, where conti outside IdMastro 1
' take their area from AreaBilOng and conti in IdMastro 1 take it through the project from
' AreaBilProgetti, and appends each grouped row to TmpBilancio with signed partial and balance
' amounts. After calling Carica_AnnoPrecedente it sets null numeric columns to zero, fills missing
' areas, and merges opening balances from EstraiAperture, moving each opening amount out of the
' period movements. It finishes by remapping order and area codes and re-reading idmastro and
' ordine from OrdineBilancio, while progress goes to preparabilancioMSC.ProgressBar1.
Partial Module StampeBilanci1_14
    
    ''' <summary>
    ''' Only one of the three filters is applied, by priority: a C_Progetto value wins, else C_Sede,
    ''' else C_Stato. When IsNothing.IsNt is true for all three, both halves of the query take every
    ''' project and sede in the period. ApriDbSede.Errore is set to True only on the empty-result
    ''' path.
    ''' </summary>
    Sub Calcola_Bil_Msc(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Stato As Double)

        Dim appV As Decimal

        ' Reset at the start, so that callers see True only when the extraction below returns no
        ' rows.
        ApriDbSede.Errore = False
        


        ' Every progress-bar access in this method is guarded by IsLd("preparabilancioMSC"), so
        ' the calculation runs the same way whether or not that check passes.
        If IsLd("preparabilancioMSC") Then
            preparabilancioMSC.ProgressBar1.Visible = True
        End If

        If IsLd("preparabilancioMSC") Then
            appV = preparabilancioMSC.ProgressBar1.Maximum / 4
        End If
        ' Empties the work tables before they are filled. TmpBilancio is appended to with AddNew,
        ' and the opening merge looks rows up by key, so rows left over from an earlier run would
        ' be counted again.
        TblInput = "Delete  from  TmpBilancio"
        cn.Execute(TblInput)

        sql = "delete from ErroriBilancio"
        EseguiSqlComm(sql)

        TblInput = "delete from  TmpToTaliBilancio"
        cn.Execute(TblInput)

        TblInput = "delete from  TmpBilancio"
        cn.Execute(TblInput)

        TblInput = "delete from  TmpBilancioRiassunto"
        cn.Execute(TblInput)


        TblInput = "delete from  TmpBilancio"
        cn.Execute(TblInput)


        ' From here on, errors are skipped silently. This lets the drop of a view that does not
        ' exist yet pass; ErrHandler1 takes over inside the loops.
        On Error Resume Next

        ' First half of the union: conti whose IdMastro is not 1, with their area taken from
        ' AreaBilOng by account. Amounts are summed per area, order, group, account, contact,
        ' currency, project and sede, and cast to two decimals. Dare and Avere are euro totals;
        ' DareValuta and AvereValuta are totals in the entry's own currency.
        sql = "SELECT     "
        sql = sql & vbCrLf & " AreaBilOng.IdAreaBil,"

        sql = sql & vbCrLf & " OrdineBilancio.Ordine,"
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro,"
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IDGruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " gruppicoge.IDMacro as idMastro,"
        sql = sql & vbCrLf & " gruppicoge.IdGruppi,"

        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.gruppi, "
        sql = sql & vbCrLf & " gruppicoge.sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "

        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto,"
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, "
        sql = sql & vbCrLf & " cast(SUM(partitadoppia.EuroDepositi) AS decimal(18, 2)) AS Dare,"
        sql = sql & vbCrLf & " cast(SUM(partitadoppia.EuroPrelievi) AS decimal(18, 2)) AS Avere, "
        sql = sql & vbCrLf & " cast(SUM(partitadoppia.ImportoDepositi) AS decimal(18, 2)) AS DareValuta, "
        sql = sql & vbCrLf & " cast(  SUM(partitadoppia.ImportoPrelievi) AS decimal(18, 2)) AS AvereValuta"
        sql = sql & vbCrLf & " FROM         "

        sql = sql & vbCrLf & " AreaBilOng "

        sql = sql & vbCrLf & " INNER JOIN conti ON AreaBilOng.IdConto = conti.IdConto "
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON conti.IdConto = partitadoppia.IDConto "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON partitadoppia.idgruppo = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON gruppicoge.IDMacro = OrdineBilancio.IDMacroContiCoge"
        sql = sql & vbCrLf & " WHERE     ("

        ' StringaData formats both bounds for the SQL text. BETWEEN includes DataInizio and
        ' DataFine themselves.
        sql = sql & vbCrLf & " partitadoppia.DataTransazione BETWEEN " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " AND (NOT (conti.IdMastro = 1))"

        ' A project filter makes the sede and stato values irrelevant, and a sede filter does the
        ' same for the stato.
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =" & C_Progetto
        Else

            If Not IsNothing.IsNt(C_Sede) Then
                sql = sql & vbCrLf & " and partitadoppia.idsedecompetenza =" & C_Sede
            Else
                ' The stato filter keeps rows whose project is in progettitermine with that
                ' idstato, or rows of project 10000001 whose sede has that idstato in elencosedi.
                ' AND binds tighter than OR, so the second branch repeats the date and mastro
                ' conditions to keep its rows inside the period and inside this half's mastro
                ' class.
                If Not IsNothing.IsNt(C_Stato) Then
                    sql = sql & vbCrLf & " and exists ( SELECT      ID"
                    sql = sql & vbCrLf & " FROM         "
                    sql = sql & vbCrLf & " progettitermine "
                    sql = sql & vbCrLf & " where progettitermine.id = partitadoppia.idprogettorendiconto "
                    sql = sql & vbCrLf & " and progettitermine.idstato=" & C_Stato
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " OR     ("

                    sql = sql & vbCrLf & " partitadoppia.DataTransazione BETWEEN " & StringaData(DataInizio)
                    sql = sql & vbCrLf & " AND " & StringaData(DataFine)
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " AND (NOT (conti.IdMastro = 1))"
                    sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =10000001"
                    sql = sql & vbCrLf & " AND EXISTS"
                    sql = sql & vbCrLf & " (SELECT     idsede"
                    sql = sql & vbCrLf & "  From elencosedi"
                    sql = sql & vbCrLf & "  WHERE      elencosedi.idsede = partitadoppia.idsedecompetenza AND elencosedi.idstato = " & C_Stato & ")"
                End If
            End If
        End If
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " AreaBilOng.IdAreaBil,"
        sql = sql & vbCrLf & " OrdineBilancio.Ordine,"
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro,"
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IDGruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " gruppicoge.IDMacro,"
        sql = sql & vbCrLf & " gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.gruppi, "
        sql = sql & vbCrLf & " gruppicoge.sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "

        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto,"
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza "

        ' Second half: only conti with IdMastro = 1. Their area comes from AreaBilProgetti matched
        ' on the project, so an entry whose project has no row in that table does not appear in
        ' this half.
        sql = sql & vbCrLf & " UNION "
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil,"

        sql = sql & vbCrLf & " OrdineBilancio.Ordine,"
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro,"
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IDGruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " gruppicoge.IDMacro as idMastro,"

        sql = sql & vbCrLf & " gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.gruppi, "
        sql = sql & vbCrLf & " gruppicoge.sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "

        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto,"
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, "
        sql = sql & vbCrLf & " cast(SUM(partitadoppia.EuroDepositi) AS decimal(18, 2)) AS Dare,"
        sql = sql & vbCrLf & " cast(SUM(partitadoppia.EuroPrelievi) AS decimal(18, 2)) AS Avere, "
        sql = sql & vbCrLf & " cast(SUM(partitadoppia.ImportoDepositi) AS decimal(18, 2)) AS DareValuta, "
        sql = sql & vbCrLf & " cast(  SUM(partitadoppia.ImportoPrelievi) AS decimal(18, 2)) AS AvereValuta"
        sql = sql & vbCrLf & " FROM        "
        sql = sql & vbCrLf & " conti INNER JOIN partitadoppia ON conti.IdConto = partitadoppia.IDConto "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON partitadoppia.idgruppo = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio ON gruppicoge.IDMacro = OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & " INNER JOIN AreaBilProgetti ON partitadoppia.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        sql = sql & vbCrLf & " WHERE     (("
        sql = sql & vbCrLf & " partitadoppia.DataTransazione BETWEEN " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " AND ((conti.IdMastro = 1)))"
        ' Same filter choice as in the first half, so both halves are restricted to the same
        ' project, sede or stato.
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =" & C_Progetto
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                sql = sql & vbCrLf & " and partitadoppia.idsedecompetenza =" & C_Sede
            Else
                If Not IsNothing.IsNt(C_Stato) Then
                    sql = sql & vbCrLf & " and exists ( SELECT      ID"
                    sql = sql & vbCrLf & " FROM         "
                    sql = sql & vbCrLf & " progettitermine "
                    sql = sql & vbCrLf & " where progettitermine.id = partitadoppia.idprogettorendiconto "
                    sql = sql & vbCrLf & " and progettitermine.idstato=" & C_Stato
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " OR     ("

                    sql = sql & vbCrLf & " partitadoppia.DataTransazione BETWEEN " & StringaData(DataInizio)
                    sql = sql & vbCrLf & " AND " & StringaData(DataFine)
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " AND ((conti.IdMastro = 1))"
                    sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto =10000001"
                    sql = sql & vbCrLf & " AND EXISTS"
                    sql = sql & vbCrLf & " (SELECT     idsede"
                    sql = sql & vbCrLf & "  From elencosedi"
                    sql = sql & vbCrLf & "  WHERE      elencosedi.idsede = partitadoppia.idsedecompetenza AND elencosedi.idstato = " & C_Stato & ")"
                End If
            End If
        End If
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil,"
        sql = sql & vbCrLf & " OrdineBilancio.Ordine,"
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro,"
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IDGruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " gruppicoge.IDMacro,"
        sql = sql & vbCrLf & " gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.gruppi, "
        sql = sql & vbCrLf & " gruppicoge.sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto,"
        sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza "

        ' The view is dropped and recreated on every run so that it holds this query. With errors
        ' resumed, a missing view on the first run does not stop the method.
        cn.Execute("drop View EstrazioneBilancioMastri")
        cn.Execute("create View EstrazioneBilancioMastri as (" & sql & vbCrLf & ")")
        ' A keyset cursor is used so that RecordCount is filled after MoveLast and the cursor can
        ' then go back to the first row.
        rrcd10.Open("select * from EstrazioneBilancioMastri", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' When the filters match no rows, the method flags ApriDbSede.Errore and jumps to
        ' NO_BILANCIO. That path still ends at Uscita, which runs the final TmpBilancio updates on
        ' the now empty table.
        If rrcd10.EOF Then

            Call Close_rrcd()

            ApriDbSede.Errore = True

            GoTo NO_BILANCIO

        End If
        rrcd10.MoveLast()
        Dim count22 As Decimal
        count22 = 0

        ' The progress step per record is Maximum divided by the row count. For example, Maximum
        ' 100 with 40 rows gives 2.5 per row; a single row uses half the bar.
        appV = rrcd10.RecordCount
        If IsLd("preparabilancioMSC") Then
            If appV = 1 Then
                appV = preparabilancioMSC.ProgressBar1.Maximum / 2
            Else

                appV = preparabilancioMSC.ProgressBar1.Maximum / appV
            End If
        End If
        rrcd10.MoveFirst()

        If IsLd("preparabilancioMSC") Then
            preparabilancioMSC.ProgressBar1.Value = 0
        End If

        TblOutput = "ErroriBilancio"
        rrcd13.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Stringa = DataInizio

        sql = "select * from"
        sql = sql & vbCrLf & " TmpBilancio"

        ' TmpBilancio is opened once here, and each extracted row is appended through this
        ' recordset.
        rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        While rrcd10.EOF = False

            ' Rows without a group are not copied, but they still advance the progress bar through
            ' continua.
            If IsNothing.IsNt(rrcd10.Fields("IdGruppo").Value) Then

                GoTo continua

            End If


            ' Inside the loop, an error shows its description, and Resume Next skips the failing
            ' statement, so the remaining rows are still processed.
            On Error GoTo ErrHandler1
            rrcd3.AddNew()


            rrcd3.Fields("IdAreaBil").Value = rrcd10.Fields("IdAreaBil").Value

            ' Idmastro takes OrdineBilancio.IDMacro and falls back to the group's macro only when
            ' that is empty. IdMacro always keeps the group's macro, which is aliased idMastro in
            ' the view.
            If Not IsNothing.IsNt(rrcd10.Fields("IdMacro").Value) Then
                rrcd3.Fields("Idmastro").Value = rrcd10.Fields("IdMacro").Value
            Else

                rrcd3.Fields("Idmastro").Value = rrcd10.Fields("Idmastro").Value
            End If
            rrcd3.Fields("IdMacro").Value = rrcd10.Fields("Idmastro").Value

            rrcd3.Fields("idconto").Value = rrcd10.Fields("idconto").Value
            rrcd3.Fields("IdGruppoCoge").Value = rrcd10.Fields("IdGruppo").Value

            rrcd3.Fields("IdSedeCompetenza").Value = rrcd10.Fields("IdSedeCompetenza").Value
            rrcd3.Fields("IdValuta").Value = rrcd10.Fields("IdValuta").Value

            rrcd3.Fields("idprogettorendiconto").Value = rrcd10.Fields("idprogettorendiconto").Value

            rrcd3.Fields("ParzialeConto").Value = 0
            rrcd3.Fields("Apertura").Value = 0

            rrcd3.Fields("MovDare").Value = 0
            rrcd3.Fields("MovAvere").Value = 0

            rrcd3.Fields("saldo").Value = 0
            rrcd3.Fields("parzialeeuroConto").Value = 0


            ' Group macros 1 and 2 are stored as credit minus debit, all others as debit minus
            ' credit. For example, Dare 100 and Avere 30 give -70 for macro 2 and 70 for macro 5.
            ' ParzialeConto uses the currency totals; parzialeeuroConto and saldo use the euro
            ' totals.
            If rrcd10.Fields("Idmastro").Value = 2 Or rrcd10.Fields("Idmastro").Value = 1 Then

                rrcd3.Fields("ParzialeConto").Value = (rrcd10.Fields("AvereValuta").Value - rrcd10.Fields("dareValuta").Value)

                rrcd3.Fields("parzialeeuroConto").Value = (rrcd10.Fields("avere").Value - rrcd10.Fields("dare").Value)

            Else


                rrcd3.Fields("ParzialeConto").Value = (rrcd10.Fields("dareValuta").Value - rrcd10.Fields("AvereValuta").Value)

                rrcd3.Fields("parzialeeuroConto").Value = (rrcd10.Fields("dare").Value - rrcd10.Fields("avere").Value)

            End If


            ' The raw period totals are kept as movements. The opening merge further down
            ' subtracts opening amounts from them.
            rrcd3.Fields("MovDare").Value = rrcd10.Fields("dare").Value

            rrcd3.Fields("MovAvere").Value = rrcd10.Fields("avere").Value

            If rrcd10.Fields("Idmastro").Value = 2 Or rrcd10.Fields("Idmastro").Value = 1 Then

                rrcd3.Fields("saldo").Value = (rrcd10.Fields("avere").Value - rrcd10.Fields("dare").Value)

            Else


                rrcd3.Fields("saldo").Value = (rrcd10.Fields("dare").Value - rrcd10.Fields("avere").Value)

            End If

            rrcd3.Fields("ordine").Value = rrcd10.Fields("ordine").Value
            rrcd3.Fields("Natura").Value = rrcd10.Fields("Natura").Value


            rrcd3.Fields("gruppi").Value = rrcd10.Fields("gruppi").Value
            rrcd3.Fields("sottogruppi").Value = rrcd10.Fields("sottogruppi").Value
            rrcd3.Fields("dettagli").Value = rrcd10.Fields("dettagli").Value

            rrcd3.Fields("BudgetItem").Value = rrcd10.Fields("BudgetItem").Value


            rrcd3.Fields("IdCodice").Value = rrcd10.Fields("IdGruppi").Value


            ' conto is derived from the IdMacro and IdCodice already written on this row, so those
            ' two must be assigned first.
            rrcd3.Fields("conto").Value = F_ContoBilancio(rrcd3.Fields("IdMacro").Value, rrcd3.Fields("IdCodice").Value)

            ' A null contact is stored as 0, because the opening merge looks for idcontatto = 0
            ' when the opening row has no contact.
            If Not IsNothing.IsNt(rrcd10.Fields("idContatto").Value) Then
                rrcd3.Fields("idContatto").Value = rrcd10.Fields("idContatto").Value
            Else
                rrcd3.Fields("idContatto").Value = 0

            End If
            Cn_rcd1Update(rrcd3)

continua:
            ' count22 wraps back to 0 once it passes Maximum, so the Value assignment stays within
            ' the bar's range.
            count22 = count22 + appV
            If IsLd("preparabilancioMSC") Then
                If count22 > preparabilancioMSC.ProgressBar1.Maximum Then count22 = 0

                preparabilancioMSC.ProgressBar1.Value = count22
            End If

            rrcd10.MoveNext()
        End While

        Close_rrcd()
        'INIZIALIZZA I CAMPI NULLI

        cn.Execute("update tmpbilancio set idcontatto =0 where idcontatto is null")

        ' Null contacts are set to 0 both before and after Carica_AnnoPrecedente, so any null left
        ' after it also matches the opening lookup.
        Carica_AnnoPrecedente()

        cn.Execute("update tmpbilancio set idcontatto =0 where idcontatto is null")
        ' These updates turn NULL into 0 in each numeric column, so later arithmetic on those
        ' columns does not produce NULL.
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ParzialeConto = 0"
        sql = sql & vbCrLf & " where ParzialeConto is null"

        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ProgressivoConto = 0"
        sql = sql & vbCrLf & " where ProgressivoConto is null"

        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ProgressivoMastro = 0"
        sql = sql & vbCrLf & " where ProgressivoMastro is null"

        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ParzialeEuroConto = 0"
        sql = sql & vbCrLf & " where ParzialeEuroConto is null"

        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ProgressivoEuroConto = 0"
        sql = sql & vbCrLf & " where ProgressivoEuroConto is null"

        EseguiSqlComm(sql)
        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " ProgressivoEuroMastro = 0"
        sql = sql & vbCrLf & " where ProgressivoEuroMastro is null"

        EseguiSqlComm(sql)

        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " Apertura = 0"
        sql = sql & vbCrLf & " where Apertura is null"

        EseguiSqlComm(sql)

        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " MovDare = 0"
        sql = sql & vbCrLf & " where MovDare is null"

        EseguiSqlComm(sql)

        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " MovAvere = 0"
        sql = sql & vbCrLf & " where MovAvere is null"

        EseguiSqlComm(sql)

        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " Saldo = 0"
        sql = sql & vbCrLf & " where Saldo is null"

        EseguiSqlComm(sql)


        sql = "update tmpbilancio set "
        sql = sql & vbCrLf & " AnnoPrecedente = 0"
        sql = sql & vbCrLf & " where AnnoPrecedente is null"

        EseguiSqlComm(sql)

        ' Rows still without an area get one from AreaBilOng by account. The second update then
        ' fills, by project from AreaBilProgetti, only the rows the first one left null.
        sql = "update tmpbilancio set idareabil = (select idareabil from AreaBilOng A where a.idconto=tmpbilancio.idconto) where  idareabil is null"
        EseguiSqlComm(sql)

        sql = "update tmpbilancio set idareabil = (select idareabil from AreaBilprogetti A where a.idprogetto=tmpbilancio.idprogettorendiconto ) where  idareabil is null"
        EseguiSqlComm(sql)


        ' Opening balances are read below from the source named EstraiAperture, which is opened
        ' right after this call.
        Call EstraiAperture(DataFine, DataInizio)

        cn.Execute("update tmpbilancio set idcontatto =0 where idcontatto is null")
        rrcd10.Open("EstraiAperture", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        count22 = 0
        count22 = 0
        appV = 0

        If IsLd("preparabilancioMSC") Then
            preparabilancioMSC.ProgressBar1.Value = 0
        End If
        ' appV stays 0 when there are no opening rows, so the bar does not move.
        If rrcd10.EOF = False Then
            rrcd10.MoveLast()

            If IsLd("preparabilancioMSC") Then
                preparabilancioMSC.ProgressBar1.Value = 0
            End If
            If IsLd("preparabilancioMSC") Then
                appV = (preparabilancioMSC.ProgressBar1.Maximum) / rrcd10.RecordCount
            End If
            rrcd10.MoveFirst()
        End If


        While rrcd10.EOF = False

            ' Looks for the TmpBilancio row with the same group, account, sede, currency, project
            ' and contact, and with area 0. A null contact is matched as 0, as in the first pass.
            sql = "select * from "
            sql = sql & vbCrLf & " TmpBilancio"
            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " idgruppocoge = " & rrcd10.Fields("IdGruppo").Value
            sql = sql & vbCrLf & " and idconto = " & rrcd10.Fields("idconto").Value
            sql = sql & vbCrLf & " and idareabil = 0 "

            sql = sql & vbCrLf & " and idsedecompetenza = " & rrcd10.Fields("IdSedeCompetenza").Value
            sql = sql & vbCrLf & " and IdValuta = " & rrcd10.Fields("IdValuta").Value
            sql = sql & vbCrLf & " and idprogettorendiconto = " & rrcd10.Fields("idprogettorendiconto").Value
            If Not IsNothing.IsNt(rrcd10.Fields("idContatto").Value) Then
                sql = sql & vbCrLf & " and  idcontatto = " & rrcd10.Fields("idContatto").Value
            Else
                sql = sql & vbCrLf & " and  idcontatto = 0"
            End If

            On Error GoTo ErrHandler1
            ' The recordset is reopened for each opening row and closed after saving, because its
            ' filter changes every time.
            rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd3.EOF = False Then

                rrcd3.MoveFirst()

                If IsNothing.IsNt(rrcd3.Fields("Apertura").Value) Then
                    rrcd3.Fields("Apertura").Value = 0
                End If

                ' A matching row takes the opening amount into Apertura and has it removed from
                ' the period movements. For example, a Euro of 500 lowers MovDare from 1200 to
                ' 700, and a Euro of -200 lowers MovAvere from 900 to 700. A Euro of 0 changes
                ' neither movement.
                rrcd3.Fields("Apertura").Value = rrcd3.Fields("Apertura").Value + rrcd10.Fields("Euro").Value

                If rrcd10.Fields("Euro").Value > 0 Then
                    rrcd3.Fields("MovDare").Value = rrcd3.Fields("MovDare").Value - rrcd10.Fields("Euro").Value

                End If
                If rrcd10.Fields("Euro").Value < 0 Then
                    rrcd3.Fields("MovAvere").Value = rrcd3.Fields("MovAvere").Value - (rrcd10.Fields("Euro").Value * -1)

                End If

            Else
                ' With no matching row, a new row is added with area 0, holding only the opening
                ' amount and zero movements.
                rrcd3.AddNew()

                rrcd3.Fields("IdAreaBil").Value = 0

                rrcd3.Fields("idconto").Value = rrcd10.Fields("idconto").Value

                rrcd3.Fields("IdGruppoCoge").Value = rrcd10.Fields("IdGruppo").Value

                rrcd3.Fields("IdSedeCompetenza").Value = rrcd10.Fields("IdSedeCompetenza").Value
                rrcd3.Fields("IdValuta").Value = rrcd10.Fields("IdValuta").Value

                rrcd3.Fields("idprogettorendiconto").Value = rrcd10.Fields("idprogettorendiconto").Value
                If Not IsNothing.IsNt(rrcd10.Fields("idContatto").Value) Then
                    rrcd3.Fields("idContatto").Value = rrcd10.Fields("idContatto").Value
                Else
                    rrcd3.Fields("idContatto").Value = 0
                End If
                rrcd3.Fields("Apertura").Value = rrcd10.Fields("Euro").Value
                rrcd3.Fields("MovDare").Value = 0
                rrcd3.Fields("MovAvere").Value = 0

                ' For these rows, Idmastro comes from F_OrdineBilancio applied to the opening
                ' row's mastro, while IdMacro keeps that mastro unchanged.
                rrcd3.Fields("Idmastro").Value = F_OrdineBilancio(rrcd10.Fields("Idmastro").Value)
                rrcd3.Fields("IdMacro").Value = rrcd10.Fields("Idmastro").Value
                rrcd3.Fields("ordine").Value = rrcd10.Fields("ordine").Value
                rrcd3.Fields("Natura").Value = rrcd10.Fields("Natura").Value


                rrcd3.Fields("gruppi").Value = rrcd10.Fields("gruppi").Value
                rrcd3.Fields("sottogruppi").Value = rrcd10.Fields("sottogruppi").Value
                rrcd3.Fields("dettagli").Value = rrcd10.Fields("dettagli").Value

                rrcd3.Fields("BudgetItem").Value = rrcd10.Fields("BudgetItem").Value


                rrcd3.Fields("IdCodice").Value = rrcd10.Fields("IdGruppi").Value


                rrcd3.Fields("conto").Value = F_ContoBilancio(rrcd3.Fields("IdMacro").Value, rrcd3.Fields("IdCodice").Value)

            End If
            Cn_rcd1Update(rrcd3)
            rrcd3.Close()
            count22 = count22 + appV
            If IsLd("preparabilancioMSC") Then
                If count22 > preparabilancioMSC.ProgressBar1.Maximum Then count22 = 0

                preparabilancioMSC.ProgressBar1.Value = count22
            End If

            rrcd10.MoveNext()
        End While

' Uscita is reached both after normal completion and from NO_BILANCIO. From here on, errors are
' ignored so that every final update is attempted.
Uscita:
        Close_rrcd()

        On Error Resume Next
        If IsLd("preparabilancioMSC") Then
            preparabilancioMSC.ProgressBar1.Value = 0
        End If

        If IsLd("preparabilancioMSC") Then
            preparabilancioMSC.ProgressBar1.Value = 0
        End If
        ' Order is first grouped by idmastro: 1 and 2 become 1, 3 and 4 become 2, and 5 and 6
        ' become 3. Mastri above 4 get area 6, and mastro 1 rows still in area 0 get area 1.
        cn.Execute("update TmpBilancio set ordine= 1 where idmastro= 1")
        cn.Execute("update TmpBilancio set ordine= 1 where idmastro= 2")
        cn.Execute("update TmpBilancio set ordine= 2 where idmastro= 3")
        cn.Execute("update TmpBilancio set ordine= 2 where idmastro= 4")
        cn.Execute("update TmpBilancio set ordine= 3 where idmastro= 5")
        cn.Execute("update TmpBilancio set ordine= 3 where idmastro= 6")
        cn.Execute("update TmpBilancio set idareabil= 6 where idmastro>4")
        cn.Execute("update TmpBilancio set idareabil= 1 where idmastro=1 and idareabil=0")


        ' Then by idmacro: macros 2 and 3 get order 1 and area 0, and macros 1 and 4 get order 2.
        cn.Execute("update TmpBilancio set ordine= 2 where idmacro=1 or idmacro=4")
        cn.Execute("update TmpBilancio set ordine= 1 where idmacro=3 or idmacro=2")
        cn.Execute("update TmpBilancio set idareabil=0 where idmacro=3 or idmacro=2")

        ' idmastro and ordine are finally read from OrdineBilancio by IDMacroContiCoge = idmacro.
        ' This runs last because the area updates above test the earlier idmastro. A row with no
        ' match in OrdineBilancio gets NULL.
        cn.Execute("update TmpBilancio set idmastro=(select idmacro from ordinebilancio where IDMacroContiCoge = tmpbilancio.idmacro)")
        cn.Execute("update TmpBilancio set ordine=(select ordine from ordinebilancio where IDMacroContiCoge = tmpbilancio.idmacro)")


        Call Close_rrcd()

        Exit Sub

' Reached only when the extraction is empty. It shows S_NoRcd and then still runs the Uscita
' updates.
NO_BILANCIO:

        MsgBox(S_NoRcd)

        GoTo Uscita


' Used by both loops: it shows the error and resumes at the statement after the one that failed.
ErrHandler1:
        MsgBox(Err.Description)
        Resume Next
ErrHandler:

        MsgBox(Err.Description)

        GoTo Uscita
    End Sub

End Module
