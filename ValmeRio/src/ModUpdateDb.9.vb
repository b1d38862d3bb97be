' Renumbers the accounts of local office 63 that sit in the 1180000000 to 1189999999 range, then
' rewrites every stored reference to them. Sostituisci118IrakBis sets an offset in IdDiff and
' derives each new IdConto as IdContoSalvato minus that offset. It then maps each referencing
' column from the old number to the new one through Conti, first in a fixed list of tables and
' then in one table per project, named by the project's Description. All statements share the
' module's cn connection and sql variable. Conti must be renumbered before any reference is
' mapped, because each mapping reads the new IdConto back from Conti.
Partial Module ModUpdateDb


    ''' <summary>
    ''' The sub returns nothing; its result is the rewritten database, reached through a fixed order
    ''' of steps. It relies on IdContoSalvato already holding each account's current number, because
    ''' the code reads that column but never writes it.
    ''' </summary>
    Public Sub Sostituisci118IrakBis()
        ' Databases whose name ends in 2014 or 2016 are left untouched.
        If ApriDbSede.Nome_Db Like "*2014" Then Exit Sub
        If ApriDbSede.Nome_Db Like "*2016" Then Exit Sub
        ' Any statement that fails is skipped and the next one runs, so one missing table or
        ' column does not stop the remaining updates.
        On Error GoTo Errori
        ' Every office 63 row gets the same offset, not only rows in the range. The project query
        ' further down filters on a non-null IdDiff, so these rows pass that test.
        sql = "UPDATE Conti Set IdDiff = 549988673 where IdSedelocale = 63"
        cn.Execute(sql)
        ' Office 118 rows get IdDiff 0. The renumbering below only touches office 63, so these
        ' rows keep their IdConto.
        sql = "UPDATE Conti Set IdDiff = 0 where IdSedelocale = 118"
        cn.Execute(sql)
        ' For example, a saved number of 1180000123 becomes 1180000123 - 549988673 = 630011450.
        ' The whole range maps to 630011327 to 640011326, which lies outside the filtered range.
        ' On a second run the rows already changed are no longer selected, so they are not shifted
        ' twice.
        sql = "UPDATE Conti Set IdConto = IdContoSalvato-IdDiff where IdConto  BETWEEN 1180000000 And 1189999999 AND IdSedelocale = 63"
        cn.Execute(sql)
        ' From here on, Conti holds the old number in IdContoSalvato and the new one in IdConto.
        ' Each update finds a reference by its old number and writes the new one. The subquery
        ' must yield at most one row, so partitadoppia also matches on IdProgetto. If no saved
        ' number matches, the column keeps its old number.
        cn.Execute("UPDATE partitadoppia  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = partitadoppia.IDConto AND IdProgetto = Partitadoppia.IdProgetto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = partitadoppia.IDConto AND IdProgetto = Partitadoppia.IdProgetto) IS NULL")
        ' Unlike partitadoppia, this subquery matches on IdContoSalvato alone. If two Conti rows
        ' share a saved number, the subquery returns more than one row and the statement fails.
        ' The handler then moves on to the next statement, so this table keeps all its old
        ' numbers.
        cn.Execute("UPDATE Acquisti  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IDConto) IS NULL")
        ' A second account column in the same table needs its own statement. The range filter and
        ' the subquery both refer to IdContoIva here, not IDConto.
        cn.Execute("UPDATE Acquisti  SET IdContoIva = (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IdContoIva) WHERE IdContoIva  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IdContoIva) IS NULL")
        ' Each mapping is filtered on the old range. A column already holding a new number is
        ' therefore never looked up again, so running the sub twice does not remap a reference.
        cn.Execute("UPDATE AcquistiPagamenti  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = AcquistiPagamenti.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AcquistiPagamenti.IDConto) IS NULL")
        cn.Execute("UPDATE AltriDebiti  SET IDconto = (SELECT IdConto From Conti Where IdContoSalvato = AltriDebiti.IDconto) WHERE IDconto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AltriDebiti.IDconto) IS NULL")
        cn.Execute("UPDATE AltriDebitiPagamenti  SET Idconto = (SELECT IdConto From Conti Where IdContoSalvato = AltriDebitiPagamenti.Idconto) WHERE Idconto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AltriDebitiPagamenti.Idconto) IS NULL")
        cn.Execute("UPDATE AreaBilOng  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = AreaBilOng.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AreaBilOng.IdConto) IS NULL")
        cn.Execute("UPDATE Banche  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = Banche.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Banche.IDConto) IS NULL")
        cn.Execute("UPDATE BancheSedi  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = BancheSedi.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BancheSedi.IDConto) IS NULL")
        cn.Execute("UPDATE BustePagaVellalorPagamenti  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = BustePagaVellalorPagamenti.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = BustePagaVellalorPagamenti.IdConto) IS NULL")
        ' In this table the account is stored in IdContoNpw. The statement reads and writes that
        ' column in all three places.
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
        ' This statement has the same shape as the others; the extra spacing inside the SQL text
        ' does not change its meaning.
        cn.Execute("UPDATE PercipientiDettaglio  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiDettaglio.IDConto) WHERE IDConto  BETWEEN 1180000000  AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiDettaglio.IDConto) IS NULL")
        cn.Execute("UPDATE PercipientiIrpef  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiIrpef.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiIrpef.idConto) IS NULL")
        cn.Execute("UPDATE PercipientiTestaPagamento  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiTestaPagamento.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiTestaPagamento.IDConto) IS NULL")
        cn.Execute("UPDATE Personale  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = Personale.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Personale.idConto) IS NULL")
        ' PrevisionaleAnno is mapped on IdConto here and on IdContoRec in the next statement. Both
        ' rely on the same Conti lookup by saved number.
        cn.Execute("UPDATE PrevisionaleAnno  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdConto) IS NULL")
        ' PrevisionaleAnno and Transfershq each have more than one account column. Each column
        ' needs its own update.
        cn.Execute("UPDATE PrevisionaleAnno  SET IdContoRec = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdContoRec) WHERE IdContoRec  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdContoRec) IS NULL")
        cn.Execute("UPDATE PrevisionaleDebiti  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleDebiti.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleDebiti.IdConto) IS NULL")
        cn.Execute("UPDATE PRLocoCollegamento  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PRLocoCollegamento.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PRLocoCollegamento.IdConto) IS NULL")
        cn.Execute("UPDATE TabellaContiSpesoSede  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiSpesoSede.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiSpesoSede.idConto) IS NULL")
        cn.Execute("UPDATE tabellacontiutili  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = tabellacontiutili.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = tabellacontiutili.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliContributi  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliContributi.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliContributi.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliFatture  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFatture.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFatture.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliFlag  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFlag.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFlag.IdConto) IS NULL")
        ' Transfershq gets three separate statements, one each for IDContoBanca, IDContoDC and
        ' IDContoSpese. A failure in one does not stop the other two.
        cn.Execute("UPDATE Transfershq  SET IDContoBanca = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoBanca) WHERE IDContoBanca  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoBanca) IS NULL")
        cn.Execute("UPDATE Transfershq  SET IDContoDC = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoDC) WHERE IDContoDC  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoDC) IS NULL")
        cn.Execute("UPDATE Transfershq  SET IDContoSpese = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoSpese) WHERE IDContoSpese  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoSpese) IS NULL")
        ' rs comes from rrcd0 and is opened on cn with the query built below. The State check
        ' after the open decides whether the loop runs at all.
        Dim rs As ADODB.Recordset = rrcd0

        ' One row per project that still has office 63 accounts saved in the 1180000000 to
        ' 1189999999 range. The GROUP BY makes sure each project table is updated only once.
        sql = "select C.idProgetto, progetti.Description "
        sql &= vbCrLf & " from conti C"
        sql &= vbCrLf & " Inner Join Progetti on C.IdProgetto = Progetti.id"
        ' This keeps only Conti rows that received an offset. After the first update that includes
        ' every office 63 row.
        sql &= vbCrLf & " WHERE Not IdDiff Is NULL "
        ' The filter uses IdContoSalvato rather than IdConto, because IdConto has already been
        ' moved out of this range by the renumbering above. Filtering on IdConto would find
        ' nothing.
        sql &= vbCrLf & " And (C.IdContoSalvato BETWEEN 1180000000 And 1189999999)"
        sql &= vbCrLf & " And C.idSedeLocale = 63"
        sql &= vbCrLf & " GROUP BY C.idProgetto, progetti.Description"

        ' If the open fails, the handler resumes at the next line with rs still closed.
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' This catches a failed open, so the loop never reads EOF or fields from a recordset that
        ' is not open.
        If rs.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        Do While Not rs.EOF
            ' The project Description is used directly as the table name. If it is not an existing
            ' table with an IDConto column, the statement fails and that project is skipped.
            Dim Tab As String = rs("Description").Value
            ' The table name is joined straight into the SQL text. The subquery refers to
            ' Tab.IDConto, so each row is looked up by its own current value.
            sql = "UPDATE " & Tab & "  Set IDConto = "
            ' As with the fixed tables other than partitadoppia, the lookup matches on
            ' IdContoSalvato only, not on the project. It therefore depends on saved numbers being
            ' unique across Conti.
            sql &= vbCrLf & " (Select IdConto From Conti Where IdContoSalvato = " & Tab & ".IDConto) "
            sql &= vbCrLf & " WHERE IDConto  BETWEEN 1180000000 And 1189999999"
            ' As in the fixed tables above, a project table keeps its old number when no Conti
            ' row matches.
            sql &= vbCrLf & " AND NOT  (Select IdConto From Conti Where IdContoSalvato = " & Tab & ".IDConto) IS NULL "
            ' When this statement fails, the handler resumes at MoveNext, so the loop still
            ' advances to the next project instead of repeating the failing one.
            cn.Execute(sql)
            rs.MoveNext()
        Loop
        ' Closing happens only on the path where the recordset was opened. The early exit above
        ' leaves an unopened recordset as it is.
        rs.Close()
        rs = Nothing
        ' This keeps the normal path from falling into the error handler.
        Exit Sub
' The handler stays active for the whole sub, including the recordset open and the loop, so any
' failing statement lands here.
Errori:
        ' Execution continues with the statement right after the one that failed. The remaining
        ' updates still run, and the failed table keeps its old numbers.
        Resume Next
    End Sub
End Module
