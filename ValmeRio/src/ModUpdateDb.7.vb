' Renumbers the accounts of local office 1 whose codes lie between 1180000000 and 1189999999, then
' rewrites every reference to them. It first adds IdContoSalvato and IdDiff to Conti, saves each
' current code in IdContoSalvato, and then subtracts IdDiff from the codes in range. The shared
' tables, and after them each affected project's own table, are remapped by looking up the stored
' old code in IdContoSalvato and taking the IdConto beside it, so the remapping has to follow the
' renumbering. The shared sql string, the connection cn and the recordsets rrcd1 and rrcd0 are
' reused, and each recordset is closed again before the normal exit. Sostituisci118Irak reads the
' same IdContoSalvato column for its own range lookup.
Partial Module ModUpdateDb
    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads the database name from ApriDbSede and the
    ''' office id from Identificasede, and every result is a change made through cn.
    ''' </summary>
    Public Sub Sostituisci118()
        ' Databases whose name ends in 2014 or 2016 are left unchanged.
        If ApriDbSede.Nome_Db Like "*2014" Then Exit Sub
        ' A leading * matches any text before the year, so a name such as X2016 is skipped while
        ' X2016b is not.
        If ApriDbSede.Nome_Db Like "*2016" Then Exit Sub

        ' Any office whose global id is 1 or less, including 0 or a negative value, returns before
        ' any change is made; only larger ids go on.
        If Identificasede.Id_SedeGlobale <= 1 Then Exit Sub
        ' Any statement that fails is skipped and the next one runs (see uscita). On a second run
        ' the ALTER TABLE steps fail without stopping the procedure.
        On Error GoTo uscita
        ' Chr(9) is a tab, so the statement reads ALTER TABLE Conti ADD IdContoSalvato int NULL.
        ' The column keeps each account's code from before the renumbering.
        sql = "ALTER TABLE Conti ADD IdContoSalvato" & Chr(9) & "int" & Chr(9) & "NULL"
        cn.Execute(sql)
        ' IdDiff holds, for each row, the amount that the renumbering subtracts from IdConto.
        sql = "ALTER TABLE Conti ADD IdDiff" & Chr(9) & "int" & Chr(9) & "NULL"
        cn.Execute(sql)
        ' BETWEEN includes both ends, so accounts coded exactly 1180000000 or 1189999999 count as
        ' well.
        sql = " SELECT  IdConto"
        sql = sql & vbNewLine & " FROM   conti"
        sql = sql & vbNewLine & " WHERE        (IdConto BETWEEN 1180000000 AND 1189999999)"
        sql = sql & vbNewLine & " AND idSedeLocale = 1"
        ' rrcd1 is not declared in this procedure. The keyset cursor with pessimistic locking is
        ' used here only to read EOF.
        With rrcd1
            ' Opened only to test whether at least one matching account exists.
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' When there is nothing to renumber, the procedure leaves without changing any data.
            ' The two columns added above stay in place.
            If .EOF Then
                ' The recordset is closed before leaving, so the shared rrcd1 can be opened again
                ' later; ADO raises an error when Open is called on a Recordset that is already
                ' open.
                .Close()
                Exit Sub
            Else
                ' None of the query's rows are read; only whether the result was empty matters.
                .Close()
            End If
        End With

        ' Every row is copied, not only the ones that move. The lookups below therefore map an
        ' unmoved identifier to itself and a moved one to its new number.
        sql = "UPDATE Conti Set IdContoSalvato =IdConto"
        ' On a repeat run the range query normally finds no accounts left, because moved codes now
        ' fall between 10136193 and 20136192, so the procedure exits before this line and the
        ' codes saved by the first run stay as they are.
        cn.Execute(sql)
        ' Moved identifiers drop by this amount, so 1180000000 becomes 10136193 and 1189999999
        ' becomes 20136192.
        Dim diff As Double = 1169863807
        ' The Double converts to the text 1169863807 with no decimal part. Every Conti row,
        ' whatever its office, receives this value.
        sql = "UPDATE Conti Set IdDiff =" & diff
        cn.Execute(sql)

        ' Only accounts with idSedeLocale = 1 in the range move. IdDiff is read per row, so a row
        ' holding a different IdDiff would move by that amount instead.
        sql = "UPDATE Conti Set IdConto = IdContoSalvato-IdDiff  "
        ' Example: 1181234567 − 1169863807 = 11370760.
        sql = sql & vbNewLine & " WHERE        (IdConto BETWEEN 1180000000 AND 1189999999)"
        ' This is the same office and range filter as the existence test, so the rows found there
        ' are the ones that move.
        sql = sql & vbNewLine & " AND idSedeLocale = 1"
        cn.Execute(sql)

        ' 0 is still not NULL, so these rows keep passing the IdDiff test in the project query;
        ' that query also requires office 1.
        sql = "UPDATE Conti Set IdDiff = 0 where IdSedelocale = 118"
        cn.Execute(sql)

        ' Each reference still in the old range is replaced by the IdConto of the Conti row whose
        ' saved identifier equals it. If no row matches, the reference keeps its code. These updates
        ' must follow the renumbering, because they read the new IdConto.
        cn.Execute("UPDATE Acquisti  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IDConto) IS NULL")
        ' IdContoIva is a second account column of Acquisti and needs its own statement, because
        ' the lookup is keyed on that column's value.
        cn.Execute("UPDATE Acquisti  SET IdContoIva = (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IdContoIva) WHERE IdContoIva  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IdContoIva) IS NULL")
        cn.Execute("UPDATE AcquistiPagamenti  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = AcquistiPagamenti.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AcquistiPagamenti.IDConto) IS NULL")
        cn.Execute("UPDATE AltriDebiti  SET IDconto = (SELECT IdConto From Conti Where IdContoSalvato = AltriDebiti.IDconto) WHERE IDconto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AltriDebiti.IDconto) IS NULL")
        cn.Execute("UPDATE AltriDebitiPagamenti  SET Idconto = (SELECT IdConto From Conti Where IdContoSalvato = AltriDebitiPagamenti.Idconto) WHERE Idconto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AltriDebitiPagamenti.Idconto) IS NULL")
        cn.Execute("UPDATE AreaBilOng  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = AreaBilOng.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AreaBilOng.IdConto) IS NULL")
        ' If several Conti rows share one IdContoSalvato, the subquery returns more than one value
        ' and the statement raises an error. The handler then moves on to the next statement and
        ' leaves that table unchanged.
        cn.Execute("UPDATE Banche  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = Banche.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Banche.IDConto) IS NULL")
        cn.Execute("UPDATE BancheSedi  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = BancheSedi.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BancheSedi.IDConto) IS NULL")
        cn.Execute("UPDATE BustePagaVellalorPagamenti  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = BustePagaVellalorPagamenti.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BustePagaVellalorPagamenti.IdConto) IS NULL")
        cn.Execute("UPDATE BustePagaVellalorTabellaBase  SET IdContoNpw = (SELECT IdConto From Conti Where IdContoSalvato = BustePagaVellalorTabellaBase.IdContoNpw) WHERE IdContoNpw  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BustePagaVellalorTabellaBase.IdContoNpw) IS NULL")
        cn.Execute("UPDATE BustePagaIrpef  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = BustePagaIrpef.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BustePagaIrpef.idConto) IS NULL")
        cn.Execute("UPDATE BustePagaLocoLocalCharges  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = BustePagaLocoLocalCharges.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BustePagaLocoLocalCharges.idConto) IS NULL")
        cn.Execute("UPDATE BustePagaStandard  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = BustePagaStandard.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BustePagaStandard.IdConto) IS NULL")
        cn.Execute("UPDATE bustetabellacontiutili  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = bustetabellacontiutili.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = bustetabellacontiutili.IDConto) IS NULL")
        cn.Execute("UPDATE BusteTestaPagamento  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = BusteTestaPagamento.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BusteTestaPagamento.IDConto) IS NULL")
        cn.Execute("UPDATE CalcoloForfait  SET idconto = (SELECT IdConto From Conti Where IdContoSalvato = CalcoloForfait.idconto) WHERE idconto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = CalcoloForfait.idconto) IS NULL")
        cn.Execute("UPDATE CollegamentoBancheLoco  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = CollegamentoBancheLoco.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = CollegamentoBancheLoco.IdConto) IS NULL")
        cn.Execute("UPDATE CollegamentoBancheLocoBase  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = CollegamentoBancheLocoBase.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = CollegamentoBancheLocoBase.IdConto) IS NULL")
        cn.Execute("UPDATE ContiBadge  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = ContiBadge.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = ContiBadge.idConto) IS NULL")
        cn.Execute("UPDATE ContiDipendenze  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = ContiDipendenze.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = ContiDipendenze.IdConto) IS NULL")
        cn.Execute("UPDATE ContiForfait  SET IDconto = (SELECT IdConto From Conti Where IdContoSalvato = ContiForfait.IDconto) WHERE IDconto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = ContiForfait.IDconto) IS NULL")
        cn.Execute("UPDATE ControlloProceduraAcquisti  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = ControlloProceduraAcquisti.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = ControlloProceduraAcquisti.IdConto) IS NULL")
        ' The lookup here is also limited to accounts of the same project.
        cn.Execute("UPDATE partitadoppia  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = partitadoppia.IDConto AND IdProgetto = Partitadoppia.IdProgetto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = partitadoppia.IDConto AND IdProgetto = Partitadoppia.IdProgetto) IS NULL")
        ' References outside the range, such as codes already renumbered to 10136193–20136192, are
        ' ignored by the BETWEEN filter, so running these updates again changes nothing more.
        cn.Execute("UPDATE PercipientiDettaglio  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiDettaglio.IDConto) WHERE IDConto  BETWEEN 1180000000  AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiDettaglio.IDConto) IS NULL")
        cn.Execute("UPDATE PercipientiIrpef  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiIrpef.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiIrpef.idConto) IS NULL")
        cn.Execute("UPDATE PercipientiTestaPagamento  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiTestaPagamento.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiTestaPagamento.IDConto) IS NULL")
        cn.Execute("UPDATE Personale  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = Personale.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Personale.idConto) IS NULL")
        cn.Execute("UPDATE PrevisionaleAnno  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdConto) IS NULL")
        cn.Execute("UPDATE PrevisionaleAnno  SET IdContoRec = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdContoRec) WHERE IdContoRec  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdContoRec) IS NULL")
        cn.Execute("UPDATE PrevisionaleDebiti  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleDebiti.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleDebiti.IdConto) IS NULL")
        cn.Execute("UPDATE PRLocoCollegamento  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PRLocoCollegamento.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PRLocoCollegamento.IdConto) IS NULL")
        cn.Execute("UPDATE TabellaContiSpesoSede  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiSpesoSede.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiSpesoSede.idConto) IS NULL")
        cn.Execute("UPDATE tabellacontiutili  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = tabellacontiutili.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = tabellacontiutili.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliContributi  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliContributi.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliContributi.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliFatture  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFatture.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFatture.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliFlag  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFlag.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFlag.IdConto) IS NULL")
        ' Transfershq has three account columns, each remapped by its own statement. Their order
        ' does not matter, because each statement reads only its own column.
        cn.Execute("UPDATE Transfershq  SET IDContoBanca = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoBanca) WHERE IDContoBanca  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoBanca) IS NULL")
        cn.Execute("UPDATE Transfershq  SET IDContoDC = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoDC) WHERE IDContoDC  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoDC) IS NULL")
        cn.Execute("UPDATE Transfershq  SET IDContoSpese = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoSpese) WHERE IDContoSpese  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoSpese) IS NULL")


        ' rrcd0 is another shared recordset; it is opened and closed within this block.
        With rrcd0
            sql = "select C.idProgetto, progetti.Description "
            sql = sql & vbNewLine & " from conti C"
            sql = sql & vbNewLine & " Inner Join Progetti on C.IdProgetto = Progetti.id"
            sql = sql & vbNewLine & " WHERE Not IdDiff Is NULL "
            ' IdConto has already moved, so the saved identifier picks the projects that owned
            ' renumbered accounts. Grouping gives one update per project.
            sql = sql & vbNewLine & " And (C.IdContoSalvato BETWEEN 1180000000 And 1189999999)"
            ' This office filter matches the renumbering, so a project whose only in-range
            ' accounts belong to other offices gets no table update.
            sql = sql & vbNewLine & " And C.idSedeLocale = 1"
            sql = sql & vbNewLine & " GROUP BY C.idProgetto, progetti.Description"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' With no rows the loop body never runs and no project table is touched.
            Do Until .EOF
                Dim nomedit As String
                ' Each project has its own table named after its Description. Doubling any closing
                ' bracket keeps the bracketed name a single identifier.
                nomedit = "[" & Replace(CStr(.Fields("Description").Value), "]", "]]") & "]"
                ' Only the IDConto column of the project table is rewritten, through the same
                ' saved-code lookup used for the shared tables.
                sql = "UPDATE " & nomedit & "  Set IDConto = "
                sql = sql & vbNewLine & " (Select IdConto From Conti Where IdContoSalvato = " & nomedit & ".IDConto) "
                sql = sql & vbNewLine & " WHERE IDConto  BETWEEN 1180000000 And 1189999999"
                ' Example: a row holding 1181234567 becomes 11370760 when an office-1 account was
                ' saved under that code. Codes with no saved match keep their value.
                sql = sql & vbNewLine & " AND NOT  (Select IdConto From Conti Where IdContoSalvato = " & nomedit & ".IDConto) IS NULL "
                ' If the project table does not exist, the error goes to uscita and execution
                ' resumes at MoveNext, so the loop continues with the next project.
                cn.Execute(sql)
                .MoveNext()
            Loop
            ' Closed so that rrcd0 can be opened again by other code.
            .Close()
        End With
        ' Keeps the normal path from falling into the error handler.
        Exit Sub

' Reached only through On Error GoTo uscita. Resume Next also clears Err.
uscita:
        ' Continues with the statement after the one that failed.
        Resume Next

    End Sub

End Module
