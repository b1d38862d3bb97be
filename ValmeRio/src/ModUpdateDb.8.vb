' Redirects every reference to one retired account code and then remaps the codes still left in
' the 118 range, working through the shared sql string, the connection cn and the shared recordset
' rrcd0. The steps run in a fixed order: office 63's Conti rows are marked through IdDiff, that
' office's account row is renamed, the single code is rewritten in the shared tables, the range
' lookups run, and finally each affected project's table is updated. The procedure neither adds
' IdDiff or IdContoSalvato nor fills IdContoSalvato. It reads the values that Sostituisci118 in
' this module stores there.
Imports ADODB

Partial Module ModUpdateDb
    ''' <summary>
    ''' For local office 63, moves account 1180014237 to 630025564 in every accounting table. It
    ''' then maps every code still in the range 1180000000–1189999999 through Conti.IdContoSalvato,
    ''' first in the shared tables and then in each project's own table. Databases whose name ends
    ''' in 2014 or 2016 are left untouched.
    ''' </summary>
    Public Sub Sostituisci118Irak()

        ' A failing statement is not reported: the handler resumes at the statement after it. A
        ' table or column absent from a given database therefore does not stop the rest. No
        ' transaction is opened, so statements already run stay applied.
        On Error GoTo errore
        ' Like "*2014" matches any name ending in 2014, whatever comes before it.
        If ApriDbSede.Nome_Db Like "*2014" Then Exit Sub
        ' No test on Identificasede is made here, so every other database name goes on to the
        ' updates below.
        If ApriDbSede.Nome_Db Like "*2016" Then Exit Sub

        ' This sets IdDiff on every account of office 63, not only the retired one. The project
        ' query further down selects only accounts with IdDiff not null, so this must run before
        ' that query.
        sql = "UPDATE Conti Set IdDiff = 549988673 where IdSedelocale = 63"
        ' 549988673 is 1180014237 − 630025564, the step between the retired code and its
        ' replacement. In this procedure IdDiff serves only as the NOT NULL marker read by the
        ' project query.
        cn.Execute(sql)

        ' Only office 63's row in Conti is renamed. Rows for other offices that carry 1180014237
        ' keep it.
        sql = "UPDATE Conti Set IdConto = 630025564 where IdConto = 1180014237 AND IdSedelocale = 63"
        ' The renamed row keeps its IdContoSalvato. If Sostituisci118 stored 1180014237 there, a
        ' later range lookup for 1180014237 returns 630025564.
        cn.Execute(sql)

        ' These updates carry no office filter, so every row holding 1180014237 changes, whichever
        ' office it belongs to. Tables with several account columns get one statement per column.
        ' This direct remap must come before the range remap below. Otherwise 1180014237, which
        ' lies in that range, would take whatever Conti row saved it rather than 630025564.
        cn.Execute("UPDATE Acquisti  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        ' Acquisti needs a second statement for IdContoIva, because each column is matched on its
        ' own value.
        cn.Execute("UPDATE Acquisti  SET IdContoIva = 630025564 WHERE IdContoIva = 1180014237")
        cn.Execute("UPDATE AcquistiPagamenti  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE AltriDebiti  SET IDconto = 630025564 WHERE IDconto = 1180014237")
        cn.Execute("UPDATE AltriDebitiPagamenti  SET Idconto = 630025564 WHERE Idconto = 1180014237")
        cn.Execute("UPDATE AreaBilOng  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE Banche  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE BancheSedi  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE BustePagaVellalorPagamenti  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE BustePagaVellalorTabellaBase  SET IdContoNpw = 630025564 WHERE IdContoNpw = 1180014237")
        cn.Execute("UPDATE BustePagaIrpef  SET idConto = 630025564 WHERE idConto = 1180014237")
        cn.Execute("UPDATE BustePagaLocoLocalCharges  SET idConto = 630025564 WHERE idConto = 1180014237")
        cn.Execute("UPDATE BustePagaStandard  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE bustetabellacontiutili  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE BusteTestaPagamento  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE CalcoloForfait  SET idconto = 630025564 WHERE idconto = 1180014237")
        ' CollegamentoBanche, unlike CollegamentoBancheLoco and CollegamentoBancheLocoBase, gets
        ' no range remap further down, so this direct change is the only one that reaches it.
        cn.Execute("UPDATE CollegamentoBanche  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE CollegamentoBancheLoco  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE CollegamentoBancheLocoBase  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        ' CollegamentoContiXls, CollegamentoStringhePn, ContabilitaProgettoXls, contiapertura,
        ' ContiRes, the Fattura and Fornitori tables, IvaTabellaContiUtili and
        ' PagamentiDistintaDefinitiva likewise appear only in this direct list.
        cn.Execute("UPDATE CollegamentoContiXls  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE CollegamentoStringhePn  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        ' IdContoCp is a second account column of the same table and gets its own statement.
        cn.Execute("UPDATE CollegamentoStringhePn  SET IdContoCp = 630025564 WHERE IdContoCp = 1180014237")
        cn.Execute("UPDATE ContabilitaProgettoXls  SET idconto = 630025564 WHERE idconto = 1180014237")
        cn.Execute("UPDATE ContabilitaProgettoXls  SET IdContoCp = 630025564 WHERE IdContoCp = 1180014237")
        cn.Execute("UPDATE contiapertura  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE ContiBadge  SET idConto = 630025564 WHERE idConto = 1180014237")
        cn.Execute("UPDATE ContiDipendenze  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE ContiForfait  SET IDconto = 630025564 WHERE IDconto = 1180014237")
        cn.Execute("UPDATE ContiRes  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE ControlloProceduraAcquisti  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE FatturaDettaglio  SET idConto = 630025564 WHERE idConto = 1180014237")
        cn.Execute("UPDATE FatturaIntestazione  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE FatturaPiede  SET idConto = 630025564 WHERE idConto = 1180014237")
        ' FattureElettroniche has four account columns, IdConto, IdContoCassa, IdContoIva and
        ' IdContoRF, and each is rewritten by its own statement.
        cn.Execute("UPDATE FattureElettroniche  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE FattureElettroniche  SET IdContoCassa = 630025564 WHERE IdContoCassa = 1180014237")
        cn.Execute("UPDATE FattureElettroniche  SET IdContoIva = 630025564 WHERE IdContoIva = 1180014237")
        cn.Execute("UPDATE FattureElettroniche  SET IdContoRF = 630025564 WHERE IdContoRF = 1180014237")
        cn.Execute("UPDATE FattureTipi  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        ' The three payment columns IdContoD, IdContoF and IdContoRF are handled one statement
        ' each, here and in the two tables that follow.
        cn.Execute("UPDATE FornitoriEmettiPagamenti  SET IdContoD = 630025564 WHERE IdContoD = 1180014237")
        cn.Execute("UPDATE FornitoriEmettiPagamenti  SET IdContoF = 630025564 WHERE IdContoF = 1180014237")
        cn.Execute("UPDATE FornitoriEmettiPagamenti  SET IdContoRF = 630025564 WHERE IdContoRF = 1180014237")
        cn.Execute("UPDATE FornitoriImpegniProgetti  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE FornitoriImpegniSpesi  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE FornitoriPreparaPagamentiManServer  SET IdContoD = 630025564 WHERE IdContoD = 1180014237")
        cn.Execute("UPDATE FornitoriPreparaPagamentiManServer  SET IdContoF = 630025564 WHERE IdContoF = 1180014237")
        cn.Execute("UPDATE FornitoriPreparaPagamentiManServer  SET IdContoRF = 630025564 WHERE IdContoRF = 1180014237")
        cn.Execute("UPDATE IvaTabellaContiUtili  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE PagamentiDistintaDefinitiva  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE PagamentiDistintaDefinitiva  SET IdContoD = 630025564 WHERE IdContoD = 1180014237")
        cn.Execute("UPDATE PagamentiDistintaDefinitiva  SET IdContoF = 630025564 WHERE IdContoF = 1180014237")
        cn.Execute("UPDATE PagamentiDistintaDefinitiva  SET IdContoRF = 630025564 WHERE IdContoRF = 1180014237")
        ' Here partitadoppia is changed on every row with the code, whatever its IdProgetto. The
        ' range remap for this table further down also matches on the project.
        cn.Execute("UPDATE partitadoppia  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE PercipientiDettaglio  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE PercipientiIrpef  SET idConto = 630025564 WHERE idConto = 1180014237")
        cn.Execute("UPDATE PercipientiTestaPagamento  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE Personale  SET idConto = 630025564 WHERE idConto = 1180014237")
        cn.Execute("UPDATE PrevisionaleAnno  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE PrevisionaleAnno  SET IdContoRec = 630025564 WHERE IdContoRec = 1180014237")
        cn.Execute("UPDATE PrevisionaleDebiti  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE PRLocoCollegamento  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        cn.Execute("UPDATE TabellaContiSpesoSede  SET idConto = 630025564 WHERE idConto = 1180014237")
        cn.Execute("UPDATE tabellacontiutili  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE TabellaContiUtiliContributi  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE TabellaContiUtiliFatture  SET IDConto = 630025564 WHERE IDConto = 1180014237")
        cn.Execute("UPDATE TabellaContiUtiliFlag  SET IdConto = 630025564 WHERE IdConto = 1180014237")
        ' If none of these statements raised an error, no row in the listed tables still holds
        ' 1180014237 after the last Transfershq column.
        cn.Execute("UPDATE Transfershq  SET IDContoBanca = 630025564 WHERE IDContoBanca = 1180014237")
        cn.Execute("UPDATE Transfershq  SET IDContoDC = 630025564 WHERE IDContoDC = 1180014237")
        cn.Execute("UPDATE Transfershq  SET IDContoSpese = 630025564 WHERE IDContoSpese = 1180014237")

        ' allinea il codice conto non piu mantenuto negli archivi del db
        cn.Execute("UPDATE partitadoppia  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = partitadoppia.IDConto AND IdProgetto = Partitadoppia.IdProgetto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = partitadoppia.IDConto AND IdProgetto = Partitadoppia.IdProgetto) IS NULL")
        ' The subquery returns the IdConto whose IdContoSalvato equals the stored code. For
        ' example, a row holding 1181234567 takes the IdConto of the Conti row saved as
        ' 1181234567. Unlike the partitadoppia statement above, this lookup does not match on
        ' IdProgetto. If no Conti row matches, the guard leaves the code as it is, as in the
        ' project loop. If several rows match, the statement fails and is skipped by the error
        ' handler.
        cn.Execute("UPDATE Acquisti  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IDConto) IS NULL")
        ' IdContoIva goes through the same lookup as IDConto, so the two columns of one Acquisti
        ' row may map to different accounts.
        cn.Execute("UPDATE Acquisti  SET IdContoIva = (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IdContoIva) WHERE IdContoIva  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Acquisti.IdContoIva) IS NULL")
        cn.Execute("UPDATE AcquistiPagamenti  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = AcquistiPagamenti.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AcquistiPagamenti.IDConto) IS NULL")
        cn.Execute("UPDATE AltriDebiti  SET IDconto = (SELECT IdConto From Conti Where IdContoSalvato = AltriDebiti.IDconto) WHERE IDconto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AltriDebiti.IDconto) IS NULL")
        cn.Execute("UPDATE AltriDebitiPagamenti  SET Idconto = (SELECT IdConto From Conti Where IdContoSalvato = AltriDebitiPagamenti.Idconto) WHERE Idconto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AltriDebitiPagamenti.Idconto) IS NULL")
        cn.Execute("UPDATE AreaBilOng  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = AreaBilOng.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = AreaBilOng.IdConto) IS NULL")
        ' BETWEEN includes both ends: 1180000000 and 1189999999 are remapped, while 1179999999 and
        ' 1190000000 are not.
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
        cn.Execute("UPDATE PercipientiDettaglio  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiDettaglio.IDConto) WHERE IDConto  BETWEEN 1180000000  AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiDettaglio.IDConto) IS NULL")
        cn.Execute("UPDATE PercipientiIrpef  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiIrpef.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiIrpef.idConto) IS NULL")
        cn.Execute("UPDATE PercipientiTestaPagamento  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = PercipientiTestaPagamento.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PercipientiTestaPagamento.IDConto) IS NULL")
        cn.Execute("UPDATE Personale  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = Personale.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Personale.idConto) IS NULL")
        ' PrevisionaleAnno has two account columns, IdConto and IdContoRec, remapped independently
        ' of each other.
        cn.Execute("UPDATE PrevisionaleAnno  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdConto) IS NULL")
        cn.Execute("UPDATE PrevisionaleAnno  SET IdContoRec = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdContoRec) WHERE IdContoRec  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleAnno.IdContoRec) IS NULL")
        cn.Execute("UPDATE PrevisionaleDebiti  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleDebiti.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PrevisionaleDebiti.IdConto) IS NULL")
        cn.Execute("UPDATE PRLocoCollegamento  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = PRLocoCollegamento.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = PRLocoCollegamento.IdConto) IS NULL")
        cn.Execute("UPDATE TabellaContiSpesoSede  SET idConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiSpesoSede.idConto) WHERE idConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiSpesoSede.idConto) IS NULL")
        cn.Execute("UPDATE tabellacontiutili  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = tabellacontiutili.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = tabellacontiutili.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliContributi  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliContributi.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliContributi.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliFatture  SET IDConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFatture.IDConto) WHERE IDConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFatture.IDConto) IS NULL")
        cn.Execute("UPDATE TabellaContiUtiliFlag  SET IdConto = (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFlag.IdConto) WHERE IdConto  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = TabellaContiUtiliFlag.IdConto) IS NULL")
        ' Transfershq's three columns are remapped in three statements, so an error in one still
        ' lets the other two run.
        cn.Execute("UPDATE Transfershq  SET IDContoBanca = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoBanca) WHERE IDContoBanca  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoBanca) IS NULL")
        cn.Execute("UPDATE Transfershq  SET IDContoDC = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoDC) WHERE IDContoDC  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoDC) IS NULL")
        ' The project tables are updated after all the shared tables, but they read only Conti,
        ' which no longer changes at this point. Their place in the order therefore does not
        ' change what they receive.
        cn.Execute("UPDATE Transfershq  SET IDContoSpese = (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoSpese) WHERE IDContoSpese  BETWEEN 1180000000 AND 1189999999 AND NOT (SELECT IdConto From Conti Where IdContoSalvato = Transfershq.IDContoSpese) IS NULL")

        ' Recordset is a reference type, so i names the same object as the shared rrcd0, and
        ' opening or closing i opens or closes rrcd0.
        Dim i As Recordset
        i = rrcd0

        ' Lists one row per project (GROUP BY) that has at least one office-63 account with IdDiff
        ' set and a saved code in the range. The project Description is used below as the name of
        ' that project's own table.
        sql = "select C.idProgetto, progetti.Description "
        sql = sql & vbCrLf & " from conti C"
        sql = sql & vbCrLf & " Inner Join Progetti on C.IdProgetto = Progetti.id"
        ' Every office-63 Conti row received IdDiff at the start, so for that office this test
        ' passes on each row.
        sql = sql & vbCrLf & " WHERE Not IdDiff Is NULL "
        ' The saved code is tested rather than IdConto, so a project qualifies by the code its
        ' account held before renumbering.
        sql = sql & vbCrLf & " And (C.IdContoSalvato BETWEEN 1180000000 And 1189999999)"
        sql = sql & vbCrLf & " And C.idSedeLocale = 63"
        sql = sql & vbCrLf & " GROUP BY C.idProgetto, progetti.Description"

        ' Each returned project gets one UPDATE on its own table, and a failure on one project's
        ' table does not stop the others.
        i.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' When no project matches, the loop body never runs and only the recordset is closed.
        Do While Not i.EOF
            Dim nomeProgetto As String
            nomeProgetto = i.Fields("Description").Value
            ' The description becomes a bracketed identifier. Any ] is doubled so the whole name
            ' stays one quoted identifier, e.g. A]B becomes [A]]B].
            Dim tabellaProgetto As String = "[" & Replace(nomeProgetto, "]", "]]") & "]"
            ' IDConto is the only column rewritten in each project table.
            sql = "UPDATE " & tabellaProgetto & "  Set IDConto = "
            ' The lookup covers all of Conti, not just this project's or this office's accounts.
            sql = sql & vbCrLf & " (Select IdConto From Conti Where IdContoSalvato = " & tabellaProgetto & ".IDConto) "
            ' Only codes still in the range are rewritten, so codes already moved by earlier steps
            ' stay as they are.
            sql = sql & vbCrLf & " WHERE IDConto  BETWEEN 1180000000 And 1189999999"
            ' This guard leaves codes with no matching IdContoSalvato unchanged instead of writing
            ' NULL over them.
            sql = sql & vbCrLf & " AND NOT  (Select IdConto From Conti Where IdContoSalvato = " & tabellaProgetto & ".IDConto) IS NULL "
            ' A missing table or column for one project raises an error. The handler then resumes
            ' at MoveNext and the next project follows.
            cn.Execute(sql)
            i.MoveNext()
        Loop
        ' Closes the shared rrcd0 through the local reference.
        i.Close()
        ' Only the local reference is cleared; rrcd0 still refers to the recordset, now closed.
        i = Nothing

        ' Keeps the normal path from falling into the errore label.
        Exit Sub
' Reached only through the On Error GoTo errore set at the top. Resume Next clears Err before
' execution continues.
errore:
        ' Continues at the statement after the one that raised the error, so the remaining updates
        ' still run.
        Resume Next
    End Sub
End Module
