' Builds a per-machine work table, TempLgg plus NomePc, from the lines of transaction
' N_transizioneRipartita whose accounts have IdMastro 1 or 4. It holds one side-swapped set of
' those lines under N_transizioneStorno, called the storno lines here, and one copy for each split
' row of TempLggMR plus NomePc. OrganizzaTabRipartizioniDef then scales the copies by their share
' QuotaPR and puts each cent rounding gap on a single line. It next rebuilds the storno amounts
' from the adjusted copies, adds transit-account lines that bring each group to zero, and finally
' moves negative Depositi to Prelievi. The steps share the connection cn, the sql buffer, the
' recordsets rrcd0 and rrcd3, and the form's transaction, site and transit-account fields. Each
' step reads what the earlier ones wrote, so changing their order changes the totals.
Imports ADODB
Imports System
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Management


Partial Friend Class M_RipartisciCorMR
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads N_transizioneRipartita, Sede_PassaggioRipartita, N_transizioneStorno,
    ''' Sede_PassaggioStorno, NomePc and C_Valuta, and needs TempLggMR plus NomePc already filled
    ''' with the split rows. The result is left in TempLgg plus NomePc, not returned.
    ''' </summary>
    Private Sub OrganizzaTabRipartizioniDef()
        ' With this handler a failing statement does not stop the method: L1 reports it and
        ' execution resumes at the next statement. For example, when the table does not exist yet,
        ' the DROP error is reported and CREATE still runs.
        On Error GoTo L1
        ' The transit account chosen here and its group from Conto_Collegato are used only by the
        ' balancing insert near the end.
        If F_UsaCaEconomico() Then
            C_contoTransitorio = F_IdContoTransitorioE()
        Else
            C_contoTransitorio = F_IdContoTransitorio()
        End If

        C_IdGruppoTransitorio = Conto_Collegato(C_contoTransitorio)

        ' NomePc in the table name gives each machine its own table. The table is dropped and
        ' rebuilt on every call, so nothing from an earlier run remains.
        sql = " DROP TABLE TempLgg" & NomePc
        cn.Execute(sql)
        sql = " CREATE TABLE TempLgg" & NomePc & "("
        ' IDTransazione is only this table's own row number. IdAutoNumber holds the PartitaDoppia
        ' IdTransazione a line was copied from, and the later steps match lines by that value.
        sql = sql & vbCrLf & " [IDTransazione] int NOT NULL identity(1,1), "
        sql = sql & vbCrLf & " [NumeroTransazioneTemp] nvarchar (50) NULL, "
        sql = sql & vbCrLf & " [NumeroTransazione] int NULL, "
        sql = sql & vbCrLf & " [DataTransazione] smalldatetime NULL, "
        sql = sql & vbCrLf & " [IDConto] int NULL, "
        sql = sql & vbCrLf & " [IDContatto] int NULL, "
        sql = sql & vbCrLf & " [IdValuta] int NULL, "
        sql = sql & vbCrLf & " [ImportoDepositi] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [ImportoPrelievi] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [Description] nvarchar (255) NULL, "
        sql = sql & vbCrLf & " [Ref_Nr] nvarchar (255) NULL, "
        sql = sql & vbCrLf & " [EuroDepositi] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [EuroPrelievi] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [ImportoOrigine] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [EuroOrigine] Decimal (18,2) NULL , "
        ' Ten decimals keep a share such as 33.3333333333 percent precise until the scaling
        ' multiplies the amounts by it.
        sql = sql & vbCrLf & " [QuotaPR] Decimal (18,10) NULL , "
        sql = sql & vbCrLf & " [IdProgetto] int NULL, "
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL, "
        sql = sql & vbCrLf & " [ID_CPartita] int NULL, "
        sql = sql & vbCrLf & " [IDContatto1] int NULL, "
        sql = sql & vbCrLf & " [IdAutoNumber] int NULL, "
        sql = sql & vbCrLf & " [IdSede] int NULL, "
        sql = sql & vbCrLf & " [IdProgettoAdmin] int NULL, "
        sql = sql & vbCrLf & " [ProgressivoEuro] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [ProgressivoLocal] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [IdProgettoRendiconto] int NULL, "
        sql = sql & vbCrLf & " [idGruppo] int NULL, "
        sql = sql & vbCrLf & " [SezIva] int NULL, "
        sql = sql & vbCrLf & " [TipoIva] nvarchar (2) NULL, "
        sql = sql & vbCrLf & " [NumeroFattura] int NULL, "
        sql = sql & vbCrLf & " [NumeroFatturaAcquisto] nvarchar (15) NULL, " 'Ex MovimentiContabili
        sql = sql & vbCrLf & " [DataFattura] smalldatetime NULL, "
        sql = sql & vbCrLf & " [TraIva] int NULL, "
        sql = sql & vbCrLf & " [Aliquota] float NULL, "
        sql = sql & vbCrLf & " [QuotaDeduzione] float NULL, "
        sql = sql & vbCrLf & " [TassoCambio] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [IdSedeCompetenza] int NULL, "
        sql = sql & vbCrLf & " [Correzione] int NULL ,"
        sql = sql & vbCrLf & " [spunta] int NULL,"
        sql = sql & vbCrLf & " [definito] int NULL,"
        sql = sql & vbCrLf & " [IdImpegnoDettaglio] int NULL, " 'CampoPresenteInPartitaDoppia
        sql = sql & vbCrLf & " [IdSedeAmm] int NULL, "
        ' The default is never used here, because all three inserts below supply idpagamento.
        sql = sql & vbCrLf & " [idpagamento] int null default 1, "


        sql = sql & vbCrLf & " [NumeroTransazioneOrigine] int NULL, "
        sql = sql & vbCrLf & " [IdSedeorigine] int NULL, "
        sql = sql & vbCrLf & " [NumeroTransazioneStorno] int NULL, "
        sql = sql & vbCrLf & " [IdSedeStorno] int NULL, "
        sql = sql & vbCrLf & " [Badge] nvarchar (20) NULL "

        'aggiunta il 810
        sql = sql & vbCrLf & ",[NrRes] INT NULL"
        sql = sql & vbCrLf & ",[Quantita] Decimal(12,2) NULL"
        sql = sql & vbCrLf & ",[Prezzo] Decimal(18,2) NULL"
        sql = sql & vbCrLf & ",[NrPr] nvarchar(20) NULL"

        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' This insert writes the storno lines. NumeroTransazione and NumeroTransazioneStorno both
        ' get N_transizioneStorno. Every later statement tells storno lines from copies by the
        ' test NumeroTransazione = NumeroTransazioneStorno.
        sql = " INSERT INTO TempLgg" & NomePc
        sql = sql & vbCrLf & "   ( NumeroTransazioneTemp "
        sql = sql & vbCrLf & "   , NumeroTransazione "

        sql = sql & vbCrLf & "   , IdSede "
        'nuovo 
        sql = sql & vbCrLf & "   , NumeroTransazioneOrigine "
        sql = sql & vbCrLf & "   , IdSedeorigine "
        sql = sql & vbCrLf & "   , NumeroTransazioneStorno "
        sql = sql & vbCrLf & "   , IdSedeStorno "
        sql = sql & vbCrLf & "   , Badge "

        sql = sql & vbCrLf & "   , Correzione "
        sql = sql & vbCrLf & "   , definito "
        sql = sql & vbCrLf & "   , spunta "
        sql = sql & vbCrLf & "   , DataFattura "
        sql = sql & vbCrLf & "   , DataReport "
        sql = sql & vbCrLf & "   , DataTransazione "
        sql = sql & vbCrLf & "   , Description "

        sql = sql & vbCrLf & "   , ImportoDepositi "
        sql = sql & vbCrLf & "   , ImportoPrelievi "
        sql = sql & vbCrLf & "   , ImportoOrigine "
        sql = sql & vbCrLf & "   , EuroDepositi "
        sql = sql & vbCrLf & "   , EuroPrelievi "
        sql = sql & vbCrLf & "   , EuroOrigine "
        sql = sql & vbCrLf & "   , QuotaPR"
        sql = sql & vbCrLf & "   , IdAutoNumber "
        sql = sql & vbCrLf & "   , IDContatto "
        sql = sql & vbCrLf & "   , IDConto "
        sql = sql & vbCrLf & "   , idGruppo "
        sql = sql & vbCrLf & "   , IdImpegnoDettaglio "
        sql = sql & vbCrLf & "   , idpagamento "
        sql = sql & vbCrLf & "   , IdProgetto "
        sql = sql & vbCrLf & "   , IdProgettoRendiconto "
        sql = sql & vbCrLf & "   , IdSedeAmm "
        sql = sql & vbCrLf & "   , IdSedeCompetenza "
        sql = sql & vbCrLf & "   , IdValuta "
        sql = sql & vbCrLf & "   , NrRes "
        sql = sql & vbCrLf & "   , NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "   , Prezzo "
        sql = sql & vbCrLf & "   , Quantita "
        sql = sql & vbCrLf & "   , Ref_Nr "
        sql = sql & vbCrLf & "   , TassoCambio "
        sql = sql & vbCrLf & "   , NrPr )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "   NumeroTransazioneTemp "
        sql = sql & vbCrLf & "   , " & N_transizioneStorno
        sql = sql & vbCrLf & "   , " & Sede_PassaggioStorno

        sql = sql & vbCrLf & "   , " & N_transizioneRipartita
        sql = sql & vbCrLf & "   , " & Sede_PassaggioRipartita

        sql = sql & vbCrLf & "   , " & N_transizioneStorno
        sql = sql & vbCrLf & "   , " & Sede_PassaggioStorno
        sql = sql & vbCrLf & "   , Badge "
        sql = sql & vbCrLf & "   , Correzione "
        sql = sql & vbCrLf & "   , definito "
        sql = sql & vbCrLf & "   , spunta "
        sql = sql & vbCrLf & "   , DataFattura "
        sql = sql & vbCrLf & "   , DataReport "
        sql = sql & vbCrLf & "   , DataTransazione "
        sql = sql & vbCrLf & "   , Description "

        ' Prelievi is read into the Depositi column and Depositi into Prelievi, so each storno
        ' line carries the source amount on the opposite side. The euro pair below is swapped in
        ' the same way.
        sql = sql & vbCrLf & "   , ImportoPrelievi "
        sql = sql & vbCrLf & "   , ImportoDepositi "

        ' ImportoOrigine is the sum of both sides. For example, Depositi 120.00 and Prelievi 0
        ' give 120.00.
        sql = sql & vbCrLf & "   , ImportoDepositi +ImportoPrelievi "
        sql = sql & vbCrLf & "   , EuroPrelievi "
        sql = sql & vbCrLf & "   , EuroDepositi "
        sql = sql & vbCrLf & "   , EuroDepositi + EuroPrelievi "
        ' QuotaPR starts at 0. The UPDATE that totals QuotaPR from TempLggMR overwrites it later.
        sql = sql & vbCrLf & "   , 0"
        ' The source IdTransazione goes into IdAutoNumber. This ties each storno line to the
        ' copies of the same source line when the storno amounts are rebuilt.
        sql = sql & vbCrLf & "   , IdTransazione"
        sql = sql & vbCrLf & "   , IDContatto "
        sql = sql & vbCrLf & "   , IDConto "
        sql = sql & vbCrLf & "   , idGruppo "
        sql = sql & vbCrLf & "   , IdImpegnoDettaglio "
        sql = sql & vbCrLf & "   , idpagamento "
        sql = sql & vbCrLf & "   , IdProgetto "
        sql = sql & vbCrLf & "   , IdProgettoRendiconto "
        sql = sql & vbCrLf & "   , IdSedeAmm "
        sql = sql & vbCrLf & "   , IdSedeCompetenza "
        sql = sql & vbCrLf & "   , IdValuta "
        sql = sql & vbCrLf & "   , NrRes "
        sql = sql & vbCrLf & "   , NumeroFatturaAcquisto "
        ' Prezzo and Quantita are set to 0, and Ref_Nr gets the number of the transaction being
        ' split.
        sql = sql & vbCrLf & "   , 0"
        sql = sql & vbCrLf & "   , 0"
        sql = sql & vbCrLf & "   ,  " & N_transizioneRipartita
        sql = sql & vbCrLf & "   , TassoCambio "
        sql = sql & vbCrLf & "   , NrPr "
        sql = sql & vbCrLf & " FROM PartitaDoppia"
        sql = sql & vbCrLf & " WHERE NumeroTransazione = " & N_transizioneRipartita
        sql = sql & vbCrLf & " AND IdSede = " & Sede_PassaggioRipartita
        ' Only lines whose account has IdMastro 1 or 4 in Conti are copied. Other lines of the
        ' transaction appear neither as storno lines nor as copies.
        sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti C where IdConto= Partitadoppia.idConto and (idMastro = 1 or IdMastro=4))"

        cn.Execute(sql)


        ' Each split row from TempLggMR, apart from its storno row, produces a full copy of the
        ' same selected source lines. The copy is numbered with that row's transaction number and
        ' site.
        sql = "SELECT * FROM TempLggMR" & NomePc
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & " ORDER BY NumeroTransazione"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd0.EOF

            sql = " INSERT INTO TempLgg" & NomePc
            sql = sql & vbCrLf & "   ( NumeroTransazioneTemp "
            sql = sql & vbCrLf & "   , NumeroTransazione "

            sql = sql & vbCrLf & "   , IdSede "
            'nuovo 
            sql = sql & vbCrLf & "   , NumeroTransazioneOrigine "
            sql = sql & vbCrLf & "   , IdSedeorigine "
            sql = sql & vbCrLf & "   , NumeroTransazioneStorno "
            sql = sql & vbCrLf & "   , IdSedeStorno "
            sql = sql & vbCrLf & "   , Badge "


            sql = sql & vbCrLf & "   , Correzione "
            sql = sql & vbCrLf & "   , definito "
            sql = sql & vbCrLf & "   , spunta "
            sql = sql & vbCrLf & "   , DataFattura "
            sql = sql & vbCrLf & "   , DataReport "
            sql = sql & vbCrLf & "   , DataTransazione "
            sql = sql & vbCrLf & "   , Description "

            sql = sql & vbCrLf & "   , ImportoDepositi "
            sql = sql & vbCrLf & "   , ImportoPrelievi "
            sql = sql & vbCrLf & "   , ImportoOrigine "
            sql = sql & vbCrLf & "   , EuroDepositi "
            sql = sql & vbCrLf & "   , EuroPrelievi "
            sql = sql & vbCrLf & "   , EuroOrigine "
            sql = sql & vbCrLf & "   , QuotaPR"
            sql = sql & vbCrLf & "   , IdAutoNumber "
            sql = sql & vbCrLf & "   , IDContatto "
            sql = sql & vbCrLf & "   , IDConto "
            sql = sql & vbCrLf & "   , idGruppo "
            sql = sql & vbCrLf & "   , IdImpegnoDettaglio "
            sql = sql & vbCrLf & "   , idpagamento "
            sql = sql & vbCrLf & "   , IdProgetto "
            sql = sql & vbCrLf & "   , IdProgettoRendiconto "
            sql = sql & vbCrLf & "   , IdSedeAmm "
            sql = sql & vbCrLf & "   , IdSedeCompetenza "
            sql = sql & vbCrLf & "   , IdValuta "
            sql = sql & vbCrLf & "   , NrRes "
            sql = sql & vbCrLf & "   , NumeroFatturaAcquisto "
            sql = sql & vbCrLf & "   , Prezzo "
            sql = sql & vbCrLf & "   , Quantita "
            sql = sql & vbCrLf & "   , Ref_Nr "
            sql = sql & vbCrLf & "   , TassoCambio "
            sql = sql & vbCrLf & "   , NrPr )"
            sql = sql & vbCrLf & " SELECT"
            sql = sql & vbCrLf & "   NumeroTransazioneTemp "
            ' Transaction number, site, both dates, QuotaPR, IdConto, IdProgetto,
            ' IdProgettoRendiconto and IdSedeCompetenza come from the split row. All other columns
            ' come from the PartitaDoppia line, and here the amounts keep their original sides.
            sql = sql & vbCrLf & "   , " & rrcd0!numerotransazione
            sql = sql & vbCrLf & "   , " & rrcd0!IdSede


            sql = sql & vbCrLf & "   , " & N_transizioneRipartita
            sql = sql & vbCrLf & "   , " & Sede_PassaggioRipartita
            sql = sql & vbCrLf & "   , " & N_transizioneStorno
            sql = sql & vbCrLf & "   , " & Sede_PassaggioStorno

            sql = sql & vbCrLf & "   , Badge "
            sql = sql & vbCrLf & "   , Correzione "
            sql = sql & vbCrLf & "   , definito "
            sql = sql & vbCrLf & "   , spunta "
            sql = sql & vbCrLf & "   , DataFattura "
            sql = sql & vbCrLf & "   , " & StringaData(rrcd0!DataReport)
            sql = sql & vbCrLf & "   , " & StringaData(rrcd0!DataTransazione)
            sql = sql & vbCrLf & "   , Description "
            sql = sql & vbCrLf & "   , ImportoDepositi "
            sql = sql & vbCrLf & "   , ImportoPrelievi "
            sql = sql & vbCrLf & "   , ImportoDepositi + ImportoPrelievi "
            sql = sql & vbCrLf & "   , EuroDepositi "
            sql = sql & vbCrLf & "   , EuroPrelievi "
            sql = sql & vbCrLf & "   , EuroDepositi + EuroPrelievi "

            ' Replacing the comma gives the decimal point that SQL needs in a literal, whatever
            ' separator the locale put in the converted value. For example, 33,3333333333 becomes
            ' 33.3333333333.
            Dim Quota As String = Replace(rrcd0!QuotaPr, ",", ".")

            sql = sql & vbCrLf & "   , " & Quota
            sql = sql & vbCrLf & "   , IdTransazione"
            sql = sql & vbCrLf & "   , IDContatto "
            ' Every line in this copy gets the split row's account, whatever account the source
            ' line had.
            sql = sql & vbCrLf & "   , " & rrcd0!IdConto
            sql = sql & vbCrLf & "   , idGruppo "
            sql = sql & vbCrLf & "   , IdImpegnoDettaglio "
            sql = sql & vbCrLf & "   , idpagamento "
            sql = sql & vbCrLf & "   , " & rrcd0!IdProgetto
            sql = sql & vbCrLf & "   , " & rrcd0!IdProgettoRendiconto
            sql = sql & vbCrLf & "   , IdSedeAmm "
            sql = sql & vbCrLf & "   , " & rrcd0!IdSedeCompetenza
            sql = sql & vbCrLf & "   , IdValuta "
            sql = sql & vbCrLf & "   , NrRes "
            sql = sql & vbCrLf & "   , NumeroFatturaAcquisto "
            sql = sql & vbCrLf & "   , 0"
            sql = sql & vbCrLf & "   , 0"
            sql = sql & vbCrLf & "   ,  " & N_transizioneRipartita
            sql = sql & vbCrLf & "   , TassoCambio "
            sql = sql & vbCrLf & "   , NrPr "


            sql = sql & vbCrLf & " FROM PartitaDoppia"
            sql = sql & vbCrLf & " WHERE NumeroTransazione = " & N_transizioneRipartita
            sql = sql & vbCrLf & " AND IdSede = " & Sede_PassaggioRipartita
            sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti C where IdConto= Partitadoppia.idConto and (idMastro = 1 or IdMastro=4))"

            cn.Execute(sql)

            rrcd0.MoveNext()
        End While

        rrcd0.Close()

        ' Each line's QuotaPR becomes the total share of the TempLggMR rows with the same
        ' transaction and site. A line that matches no row gets NULL, because SUM over no rows is
        ' NULL.
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "SET QuotaPR = "
        sql = sql & vbCrLf & "(SELECT Sum(QuotaPR) FROM TempLggMR" & NomePc & " "
        sql = sql & vbCrLf & " WHERE NumeroTransazione = TempLgg" & NomePc & ".NumeroTransazione"
        sql = sql & vbCrLf & " AND IdSede = TempLgg" & NomePc & ".IdSede)"

        cn.Execute(sql)


        ' Amounts are rounded to cents before the 100 percent check, so the copies are already in
        ' cents if the scaling is skipped.
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET ImportoDepositi = ROUND(ImportoDepositi,2)"
        cn.Execute(sql)
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET ImportoPrelievi  = ROUND(ImportoPrelievi,2)"
        cn.Execute(sql)
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET EuroDepositi  = ROUND(EuroDepositi,2)"
        cn.Execute(sql)
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET EuroPrelievi  = ROUND(EuroPrelievi,2)"
        cn.Execute(sql)

        ' Only the first row returned is checked, and the query has no ORDER BY. If that row's
        ' QuotaPR is exactly 100, the copies already carry full amounts, so scaling, the gap pass
        ' and the storno rebuild are skipped by jumping to L0.
        sql = "Select "
        sql = sql & vbCrLf & "* from TempLggMR" & NomePc & " "
        sql = sql & vbCrLf & "where not NumeroTransazioneStorno = NumeroTransazione "
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            If rrcd0!QuotaPR = 100 Then
                rrcd0.Close()
                GoTo L0
            End If
        End If
        rrcd0.Close()
        ' Each amount is scaled by its share and rounded. For example, 100.00 at 33.3333333333
        ' percent becomes 33.33, so three such copies total 99.99 and leave a 0.01 gap for the
        ' loop below.
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET ImportoDepositi = ROUND(ImportoDepositi*QuotaPR/100,2)"
        cn.Execute(sql)
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET ImportoPrelievi  = ROUND(ImportoPrelievi*QuotaPR/100,2)"
        cn.Execute(sql)
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET EuroDepositi  = ROUND(EuroDepositi*QuotaPR/100,2)"
        cn.Execute(sql)
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET EuroPrelievi  = ROUND(EuroPrelievi*QuotaPR/100,2)"
        cn.Execute(sql)

        ' For each split row this loop compares the row's own net amount with the total of its
        ' scaled lines, and puts the difference on one line.
        sql = "Select "
        sql = sql & vbCrLf & " NumeroTransazione "
        sql = sql & vbCrLf & "   ,IdSede"
        sql = sql & vbCrLf & "   ,ImportoDepositi"
        sql = sql & vbCrLf & "   ,ImportoPrelievi"
        sql = sql & vbCrLf & "   ,EuroDepositi"
        sql = sql & vbCrLf & "   ,EuroPrelievi"

        sql = sql & vbCrLf & " FROM TempLggMR" & NomePc & " "
        sql = sql & vbCrLf & " where not NumeroTransazione = NumeroTransazioneStorno "
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rrcd0.EOF
            ' The net amount is Depositi minus Prelievi. For example, Depositi 100.00 and Prelievi
            ' 0 give 100.00.
            Dim impdare As Decimal = rrcd0!ImportoDepositi
            impdare = impdare - rrcd0!ImportoPrelievi
            Dim eurodare As Decimal = rrcd0!EuroDepositi
            eurodare = eurodare - rrcd0!EuroPrelievi

            ' These are totals over the scaled TempLgg lines of the same transaction and site. The
            ' difference below is this row's net minus that total, that is the rounding gap.
            ' Example: a row net of 100.00 and lines totalling 99.99 give 0.01.
            sql = "Select "
            sql = sql & vbCrLf & "Min(IdAutonumber) As Id"
            sql = sql & vbCrLf & "   ,Sum(ImportoDepositi) as ImportoDepositi"
            sql = sql & vbCrLf & "   ,sum(ImportoPrelievi) as ImportoPrelievi"
            sql = sql & vbCrLf & "   ,Sum(EuroDepositi) AS EuroDepositi"
            sql = sql & vbCrLf & "   ,SUM(EuroPrelievi) as EuroPrelievi"

            sql = sql & vbCrLf & "FROM TempLgg" & NomePc & " "
            sql = sql & vbCrLf & "where  NumeroTransazione = " & rrcd0!NumeroTransazione
            sql = sql & vbCrLf & "and  idSede =  " & rrcd0!IdSede
            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Dim impdarem As Decimal = rrcd3!ImportoDepositi
            impdarem = impdarem - rrcd3!ImportoPrelievi
            Dim eurodarem As Decimal = rrcd3!EuroDepositi
            eurodarem = eurodarem - rrcd3!EuroPrelievi


            ' If Min returns NULL because no lines match, the id stays 0.
            Dim idAutonumber As Double = 0

            'Controllo sul valore nullo.
            If Not IsDBNull(rrcd3!ID) Then
                idAutonumber = rrcd3!ID
            End If


            impdare = impdare - impdarem
            eurodare = eurodare - eurodarem
            ' Outside currency 1001 a row's euro columns repeat its own-currency amount, as
            ' Salvataggio writes it, so they give no euro gap.
            If C_Valuta <> 1001 Then eurodare = 0
            rrcd3.Close()

            ' Nothing is written when both gaps are zero, which is the normal case when the shares
            ' divide the amounts exactly.
            If impdare <> 0 Or eurodare <> 0 Then

                sql = "Select "
                sql = sql & vbCrLf & "*"

                sql = sql & vbCrLf & " FROM TempLgg" & NomePc & " "
                sql = sql & vbCrLf & " where  NumeroTransazione = " & rrcd0!NumeroTransazione
                sql = sql & vbCrLf & " and  idSede =  " & rrcd0!IdSede
                If Not IsNt(idAutonumber) Then
                    sql = sql & vbCrLf & " and  IdAutonumber =  " & idAutonumber
                End If

                ' The filter keeps the copies of the source line with the lowest IdTransazione.
                ' Descending EuroDepositi puts the largest line first, and only that first record
                ' is changed, so the whole gap lands on one line.
                sql = sql & vbCrLf & " ORDER BY EuroDepositi Desc "
                rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' Both gaps are added on the Depositi side, even when the net is on the Prelievi
                ' side. A net of -100.00 against lines totalling -99.99 gives a gap of -0.01,
                ' which lowers Depositi and may make it negative. The final updates then move any
                ' negative Depositi to Prelievi.
                rrcd3!ImportoDepositi = rrcd3!ImportoDepositi + impdare
                rrcd3!EuroDepositi = rrcd3!EuroDepositi + eurodare
                rrcd3.Update()
                rrcd3.Close()


            End If


            rrcd0.MoveNext()
        End While
        rrcd0.Close()


        ' Each storno line gets the totals of all copies with the same IdAutoNumber, with the
        ' sides swapped once more. For example, copies with Depositi 33.34, 33.33 and 33.33 give
        ' the storno line Prelievi 100.00. In the subquery, unqualified columns refer to the alias
        ' C.
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET ImportoDepositi = (SELECT SUM(ImportoPrelievi) "
        sql = sql & vbCrLf & "                          FROM TempLgg" & NomePc & " C "
        sql = sql & vbCrLf & "                          WHERE idAutoNumber =TempLgg" & NomePc & ".IdAutonumber"
        sql = sql & vbCrLf & "                          AND NOT  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & "                          )"
        ' The outer filter limits the rebuild to the storno lines, so the copies just adjusted
        ' stay as they are.
        sql = sql & vbCrLf & "where  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & "And  idSede =  idSedeStorno"
        cn.Execute(sql)

        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET ImportoPrelievi = (SELECT SUM(ImportoDepositi) "
        sql = sql & vbCrLf & "                          FROM TempLgg" & NomePc & " C "
        sql = sql & vbCrLf & "                          WHERE idAutoNumber =TempLgg" & NomePc & ".IdAutonumber"
        sql = sql & vbCrLf & "                          AND NOT  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & "                          )"
        sql = sql & vbCrLf & "where  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & "And  idSede =  idSedeStorno"
        cn.Execute(sql)

        ' The euro pair is rebuilt from the copies in the same way as the local amounts.
        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET EuroDepositi = (SELECT SUM(EuroPrelievi) "
        sql = sql & vbCrLf & "                          FROM TempLgg" & NomePc & " C "
        sql = sql & vbCrLf & "                          WHERE idAutoNumber =TempLgg" & NomePc & ".IdAutonumber"
        sql = sql & vbCrLf & "                          AND NOT  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & "                          )"
        sql = sql & vbCrLf & "where  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & "And  idSede =  idSedeStorno"
        cn.Execute(sql)

        sql = " UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET EuroPrelievi = (SELECT SUM(EuroDepositi) "
        sql = sql & vbCrLf & "                          FROM TempLgg" & NomePc & " C "
        sql = sql & vbCrLf & "                          WHERE idAutoNumber =TempLgg" & NomePc & ".IdAutonumber"
        sql = sql & vbCrLf & "                          AND NOT  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & "                          )"
        sql = sql & vbCrLf & "where  NumeroTransazione = NumeroTransazioneStorno"
        sql = sql & vbCrLf & "And  idSede =  idSedeStorno"
        cn.Execute(sql)
' Both paths reach this point: the full-share shortcut and the complete scaling path.
L0:

        ' When VerificaSeBustaBaga is false, each copy takes IdGruppoCoge from its account in
        ' Conti, and a copy whose account has no Conti row gets NULL. Storno lines keep the
        ' idGruppo copied from PartitaDoppia.
        If Not VerificaSeBustaBaga Then
            sql = " UPDATE TempLgg" & NomePc
            sql = sql & vbCrLf & "   SET IdGruppo = (SELECT IdGruppoCoge "
            sql = sql & vbCrLf & "                          FROM Conti "
            sql = sql & vbCrLf & "                          WHERE IdConto =TempLgg" & NomePc & ".IdConto"
            sql = sql & vbCrLf & "                          )"
            sql = sql & vbCrLf & "where NOT NumeroTransazione = NumeroTransazioneStorno"
            cn.Execute(sql)
        End If


        ' This insert adds one balancing line for each group of TempLgg lines, covering storno
        ' lines and copies alike. It runs before the move of negative values, so the sums use the
        ' signed Depositi.
        sql = " INSERT INTO TempLgg" & NomePc
        sql = sql & vbCrLf & "   ( "
        sql = sql & vbCrLf & "   NumeroTransazioneTemp "
        sql = sql & vbCrLf & "   , NumeroTransazione "

        sql = sql & vbCrLf & "   , IdSede "

        sql = sql & vbCrLf & "   , NumeroTransazioneOrigine "
        sql = sql & vbCrLf & "   , IdSedeorigine "
        sql = sql & vbCrLf & "   , NumeroTransazioneStorno "
        sql = sql & vbCrLf & "   , IdSedeStorno "
        sql = sql & vbCrLf & "   , Badge "


        sql = sql & vbCrLf & "   , Correzione "
        sql = sql & vbCrLf & "   , definito "
        sql = sql & vbCrLf & "   , spunta "
        sql = sql & vbCrLf & "   , DataFattura "
        sql = sql & vbCrLf & "   , DataReport "
        sql = sql & vbCrLf & "   , DataTransazione "
        sql = sql & vbCrLf & "   , Description "
        sql = sql & vbCrLf & "   , ImportoDepositi "
        sql = sql & vbCrLf & "   , ImportoPrelievi "
        sql = sql & vbCrLf & "   , ImportoOrigine "
        sql = sql & vbCrLf & "   , EuroDepositi "
        sql = sql & vbCrLf & "   , EuroPrelievi "
        sql = sql & vbCrLf & "   , EuroOrigine "
        sql = sql & vbCrLf & "   , QuotaPR"
        sql = sql & vbCrLf & "   , IdAutoNumber "
        sql = sql & vbCrLf & "   , IDContatto "
        sql = sql & vbCrLf & "   , IDConto "
        sql = sql & vbCrLf & "   , idGruppo "
        sql = sql & vbCrLf & "   , IdImpegnoDettaglio "
        sql = sql & vbCrLf & "   , idpagamento "
        sql = sql & vbCrLf & "   , IdProgetto "
        sql = sql & vbCrLf & "   , IdProgettoRendiconto "
        sql = sql & vbCrLf & "   , IdSedeAmm "
        sql = sql & vbCrLf & "   , IdSedeCompetenza "
        sql = sql & vbCrLf & "   , IdValuta "
        sql = sql & vbCrLf & "   , NrRes "
        sql = sql & vbCrLf & "   , NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "   , Prezzo "
        sql = sql & vbCrLf & "   , Quantita "
        sql = sql & vbCrLf & "   , Ref_Nr "
        sql = sql & vbCrLf & "   , TassoCambio "
        sql = sql & vbCrLf & "   , NrPr "
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & "   NumeroTransazioneTemp "
        sql = sql & vbCrLf & "   , NumeroTransazione "
        sql = sql & vbCrLf & "   , IdSede "

        sql = sql & vbCrLf & "   , NumeroTransazioneOrigine "
        sql = sql & vbCrLf & "   , IdSedeorigine "
        sql = sql & vbCrLf & "   , NumeroTransazioneStorno "
        sql = sql & vbCrLf & "   , IdSedeStorno "
        sql = sql & vbCrLf & "   , Badge "


        sql = sql & vbCrLf & "   , Correzione "
        sql = sql & vbCrLf & "   , definito "
        sql = sql & vbCrLf & "   , spunta "
        sql = sql & vbCrLf & "   , DataFattura "
        sql = sql & vbCrLf & "   , DataReport "
        sql = sql & vbCrLf & "   , DataTransazione "
        sql = sql & vbCrLf & "   , 'G/C a Progetto' "
        ' Prelievi minus Depositi, summed, is the Depositi amount that brings the group's net to
        ' zero. For example, a group with Depositi 33.34 and Prelievi 0 gets -33.34, which the
        ' final update turns into Prelievi 33.34. A line with a NULL side is left out of the SUM.
        sql = sql & vbCrLf & "   , Sum(ImportoPrelievi - ImportoDepositi) "
        sql = sql & vbCrLf & "   , 0 "
        sql = sql & vbCrLf & "   , Sum(ImportoPrelievi - ImportoDepositi) "
        sql = sql & vbCrLf & "   , Sum(EuroPrelievi - EuroDepositi) "
        sql = sql & vbCrLf & "   , 0 "
        sql = sql & vbCrLf & "   , Sum(EuroPrelievi - EuroDepositi) "
        sql = sql & vbCrLf & "   , QuotaPR"
        sql = sql & vbCrLf & "   , 0"
        sql = sql & vbCrLf & "   , 0 "
        ' The balancing line is posted to the transit account and its group worked out at the
        ' start.
        sql = sql & vbCrLf & "   ,  " & C_contoTransitorio
        sql = sql & vbCrLf & "   ,  " & C_IdGruppoTransitorio
        sql = sql & vbCrLf & "   , 0 "
        sql = sql & vbCrLf & "   , idpagamento "
        ' The balancing line gets the fixed project id 10000001 rather than a value from its
        ' group.
        sql = sql & vbCrLf & "   , 10000001 "
        sql = sql & vbCrLf & "   , IdProgettoRendiconto "
        sql = sql & vbCrLf & "   , IdSedeAmm "
        sql = sql & vbCrLf & "   , IdSedeCompetenza "
        sql = sql & vbCrLf & "   , IdValuta "
        sql = sql & vbCrLf & "   , '' "
        sql = sql & vbCrLf & "   , NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "   , 0"
        sql = sql & vbCrLf & "   , 0"
        ' Ref_Nr points back to the split transaction, and TassoCambio is set to 1.
        sql = sql & vbCrLf & "   ,  " & N_transizioneRipartita
        sql = sql & vbCrLf & "   , 1 "
        sql = sql & vbCrLf & "   , NrPr "
        sql = sql & vbCrLf & " FROM TempLgg" & NomePc
        ' The grouping includes QuotaPR, the dates, the site fields and the other listed columns.
        ' Lines of one transaction that differ in any of them therefore get separate balancing
        ' lines.
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & "    NumeroTransazioneTemp "
        sql = sql & vbCrLf & "   , NumeroTransazione "

        sql = sql & vbCrLf & "   , IdSede "

        sql = sql & vbCrLf & "   , NumeroTransazioneOrigine "
        sql = sql & vbCrLf & "   , IdSedeorigine "
        sql = sql & vbCrLf & "   , NumeroTransazioneStorno "
        sql = sql & vbCrLf & "   , IdSedeStorno "
        sql = sql & vbCrLf & "   , Badge "

        sql = sql & vbCrLf & "   , Correzione "
        sql = sql & vbCrLf & "   , definito "
        sql = sql & vbCrLf & "   , spunta "

        sql = sql & vbCrLf & "   , DataFattura "
        sql = sql & vbCrLf & "   , DataReport "
        sql = sql & vbCrLf & "   , DataTransazione "
        sql = sql & vbCrLf & "   , QuotaPR"
        sql = sql & vbCrLf & "   , idpagamento "
        sql = sql & vbCrLf & "   , IdProgettoRendiconto "
        sql = sql & vbCrLf & "   , IdSedeAmm "
        sql = sql & vbCrLf & "   , IdSedeCompetenza "
        sql = sql & vbCrLf & "   , IdValuta "
        sql = sql & vbCrLf & "   , NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "   , NrPr "
        cn.Execute(sql)


        ' Negative Depositi are moved to Prelievi as positive values, added to any existing
        ' Prelievi. Example: Depositi -33.33 becomes Prelievi 33.33 and Depositi 0.
        sql = "UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET ImportoPrelievi =ISNULL(ImportoPrelievi,0) - ImportoDepositi, ImportoDepositi =0"
        sql = sql & vbCrLf & "   WHERE ImportoDepositi < 0"

        cn.Execute(sql)


        ' The euro amounts are moved in the same way. These moves come last so that the balancing
        ' lines, whose Depositi is often negative, are included.
        sql = "UPDATE TempLgg" & NomePc
        sql = sql & vbCrLf & "   SET EuroPrelievi =ISNULL(EuroPrelievi,0) - EuroDepositi, EuroDepositi =0"
        sql = sql & vbCrLf & "   WHERE EuroDepositi < 0"
        cn.Execute(sql)
        ' Exit Sub keeps the normal path from running into the handler.
        Exit Sub
' The handler shows the error text and saves the SQL last built into sql through
' SalvaInTxtComando. Resume Next then continues at the statement after the one that failed.
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
