Imports Xunit

''' <summary>
''' Slips in the balancing of the exchange-rate jobs (GestionecambiProgetto): the
''' report-column balance (ControllaQuadratura) and the euro rounding (ControllaArrotondamento) on
''' the ledger that NomeContabilità names, as the budget report of the extra ledger sets it; and the
''' euro-to-report copy of the NGO analysis (ControllaArrotondamentoSoloDare_Avere). Also the
''' stored-period rates (Applica_MP) and the FIFO jobs (InsertPDFiFo, AggiornaNumFifo, BusteFiFo,
''' AcquistiFiFo).
''' </summary>
Public Class SvisteQuadratureCambiProgettoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Runs a balancing job on the ledger table given, as the extra ledger's report sets
    ''' NomeContabilità before it (Gestione_BudgetReportAndSALExtra), then puts the name back.</summary>
    Private Shared Sub SuContabilita(tabella As String, lavoro As Action)
        ' The main menu is the form the program has open (LoadForm lists it); the jobs ask for theirs.
        If Azienda.Campo("TreatForms", "L_Form") Is Nothing Then
            Azienda.Campo("TreatForms", "L_Form") = New String() {"Avvio_1"}
            Azienda.Campo("TreatForms", "I_load") = 0.0
        End If
        Dim prima = Azienda.Campo("VariabiliComuni", "NomeContabilità")
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = tabella
        Try
            Azienda.ModaliChiuse(lavoro)
        Finally
            Azienda.Campo("VariabiliComuni", "NomeContabilità") = prima
        End Try
    End Sub

    ''' <summary>An extra-ledger KES entry of May 2024, balanced in euro, with 100 on the report
    ''' debit of bank account 100 and 99,99 on the report credit of account 200 (ledger 2): the
    ''' balance on partitadoppiaextra raises the credit to 100 (the credit-side passes updated
    ''' partitadoppia and left the extra ledger's gap).</summary>
    <Fact>
    Public Sub IlPareggioDelRendicontoCorreggeLAvereDellaContabilitaExtra()
        Azienda.Sql(Ditta.Db, "insert into partitadoppiaExtra (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, IsoValuta, IdProgetto, idprogettorendiconto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto) values (8001, 1, @p0, @p0, 100, 1002, 'KES', 10000001, 10000001, 100, 0, 100, 0, 100, 0), (8001, 1, @p0, @p0, 200, 1002, 'KES', 10000001, 10000001, 0, 100, 0, 100, 0, 99.99)", New Date(2024, 5, 10))
        SuContabilita("partitadoppiaextra", Sub() Azienda.Chiama("GestionecambiProgetto", "ControllaQuadratura", New Date(2024, 1, 1), New Date(2024, 12, 31), 0.0, 0.0, 0.0, False, 0.0, 0.0))
        Assert.Equal(100D, CDec(Azienda.Sql(Ditta.Db, "select AvereRendiconto from partitadoppiaExtra where NumeroTransazione = 8001 and IdConto = 200").Rows(0)(0)))
    End Sub

    ''' <summary>A main-ledger KES entry of August 2024 whose euro withdrawal is a cent short of its
    ''' deposit, while the rates are rounded on partitadoppiaextra (ControllaArrotondamento, as
    ''' Applica_NewTassiEuro runs it for the extra ledger's report): the main ledger keeps its 50
    ''' (the withdrawal-side passes corrected partitadoppia to 50,01).</summary>
    <Fact>
    Public Sub LArrotondamentoDellaContabilitaExtraNonTaccaLaPartitaDoppia()
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, IsoValuta, IdProgetto, idprogettorendiconto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi) values (8003, 1, @p0, @p0, 100, 1002, 'KES', 10000001, 10000001, 100, 0, 50.01, 0), (8003, 1, @p0, @p0, 200, 1002, 'KES', 10000001, 10000001, 0, 100, 0, 50)", New Date(2024, 8, 10))
        SuContabilita("partitadoppiaextra", Sub() Azienda.Chiama("GestionecambiProgetto", "ControllaArrotondamento", New Date(2024, 1, 1), New Date(2024, 12, 31), 0.0, False))
        Assert.Equal(50D, CDec(Azienda.Sql(Ditta.Db, "select EuroPrelievi from partitadoppia where NumeroTransazione = 8003 and IdConto = 200").Rows(0)(0)))
    End Sub

    ''' <summary>A euro entry of May 2024 already balanced, 50 in and 50 out, with empty report
    ''' columns: the NGO analysis's rounding check (ControllaArrotondamentoSoloDare_Avere) copies the
    ''' 50 into DareRendiconto and AvereRendiconto (with no unbalanced entry it jumped past the
    ''' copy).</summary>
    <Fact>
    Public Sub SenzaSquadraturePassaComunqueLEuroAlRendiconto()
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, IsoValuta, IdProgetto, idprogettorendiconto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto) values (8002, 1, @p0, @p0, 100, 1001, 'euro', 10000001, 10000001, 50, 0, 50, 0, 0, 0), (8002, 1, @p0, @p0, 200, 1001, 'euro', 10000001, 10000001, 0, 50, 0, 50, 0, 0)", New Date(2024, 5, 10))
        SuContabilita("Partitadoppia", Sub() Azienda.Chiama("GestionecambiProgetto", "ControllaArrotondamentoSoloDare_Avere", New Date(2024, 5, 1), New Date(2024, 5, 31), 0.0, False))
        Dim r = Azienda.Sql(Ditta.Db, "select sum(DareRendiconto), sum(AvereRendiconto) from partitadoppia where NumeroTransazione = 8002").Rows(0)
        Assert.Equal("50 50", CDec(r(0)).ToString("0.##") & " " & CDec(r(1)).ToString("0.##"))
    End Sub

    ''' <summary>A KES entry of June 2024 of project 10000002, a stored rate of 125 shillings for
    ''' June, and no job run before that set the processing start date: the stored-period rates
    ''' (Applica_MP) value its 2500 shillings at 20 euro (it stopped on converting the date's SQL
    ''' text into a date).</summary>
    <Fact>
    Public Sub IlCambioDeiPeriodiPartePureSenzaDataDiElaborazione()
        Azienda.Sql(Ditta.Db, "insert into cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto) values (1002, @p0, @p1, 125, 10000002)", New Date(2024, 6, 1), New Date(2024, 6, 30))
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, IsoValuta, IdProgetto, idprogettorendiconto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, TassoCambio) values (8004, 1, @p0, @p0, 100, 1002, 'KES', 10000002, 10000002, 2500, 0, 25, 0, 100)", New Date(2024, 6, 10))
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
        Azienda.Campo("VariabiliComuni", "DataDef") = New Date()
        Try
            SuContabilita("Partitadoppia", Sub() Azienda.Chiama("GestionecambiProgetto", "Applica_MP", 1002.0, New Date(2024, 6, 1), New Date(2024, 6, 30), False, 0))
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
        End Try
        Assert.Equal(20D, CDec(Azienda.Sql(Ditta.Db, "select EuroDepositi from partitadoppia where NumeroTransazione = 8004").Rows(0)(0)))
    End Sub

    ''' <summary>A KES entry of July 2024 of project 10000002 with rate 100 and a stored rate of 125
    ''' shillings for July: the stored-period rates (Applica_MP) run twice leave its TassoCambio at
    ''' 125 (each run divided the rate it had by a million).</summary>
    <Fact>
    Public Sub IlCambioDeiPeriodiNonSiDivideAOgniPassata()
        Azienda.Sql(Ditta.Db, "insert into cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto) values (1002, @p0, @p1, 125, 10000002)", New Date(2024, 7, 1), New Date(2024, 7, 31))
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, IsoValuta, IdProgetto, idprogettorendiconto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, TassoCambio) values (8005, 1, @p0, @p0, 100, 1002, 'KES', 10000002, 10000002, 2500, 0, 25, 0, 100)", New Date(2024, 7, 10))
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
        Try
            For i = 1 To 2
                SuContabilita("Partitadoppia", Sub() Azienda.Chiama("GestionecambiProgetto", "Applica_MP", 1002.0, New Date(2024, 7, 1), New Date(2024, 7, 31), False, 0))
            Next
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
        End Try
        Assert.Equal(125D, CDec(Azienda.Sql(Ditta.Db, "select TassoCambio from partitadoppia where NumeroTransazione = 8005").Rows(0)(0)))
    End Sub

    ''' <summary>FIFO copies of a KES entry of 2024 of project 10000002 and of one of 2023 of project
    ''' 10000001: rebuilding the FIFO copy of project 10000001 for 2024 (InsertPDFiFo) keeps both
    ''' (it deleted every FIFO row outside that project and range).</summary>
    <Fact>
    Public Sub LaCopiaFifoDiUnProgettoNonCancellaGliAltri()
        For Each riga In {New Object() {8006, 10000002, New Date(2024, 3, 10)}, New Object() {8007, 10000001, New Date(2023, 3, 10)}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, IsoValuta, IdProgetto, idprogettorendiconto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi) values (@p0, 1, @p2, @p2, 100, 1002, 'KES', @p1, @p1, 1000, 0, 10, 0)", riga)
            Azienda.Sql(Ditta.Db, "insert into partitadoppiaFiFo (IdOrigine, NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, idprogettorendiconto, ImportoDepositi, ImportoPrelievi) select IDTransazione, NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, idprogettorendiconto, ImportoDepositi, ImportoPrelievi from partitadoppia where NumeroTransazione = @p0", riga(0))
        Next
        SuContabilita("Partitadoppia", Sub() Azienda.Chiama("GestionecambiProgetto", "InsertPDFiFo", New Date(2024, 1, 1), New Date(2024, 12, 31), False, False, 10000001.0, 1002.0))
        Assert.Equal(2, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppiaFiFo where NumeroTransazione in (8006, 8007)").Rows(0)(0)))
    End Sub

    ''' <summary>The workstation's outflow table of the FIFO matching (as CalcolaCambiFiFo makes it)
    ''' with payment transaction numero split into two outflows, 300 shillings at 100 a euro and
    ''' 900 at 150; and the cost posting numero - 1 of 1200 shillings on accounts 300 and 310, as
    ''' its FIFO copy.</summary>
    Private Sub DueUsciteFifo(nomePc As String, numero As Integer)
        Dim db = Ditta.Db
        Azienda.Campo("ApriDbSede", "NomePc") = nomePc
        Azienda.Sql(db, "create table Uscite" & nomePc & " (Idautonumber int not null identity(1,1), Data smalldatetime not null, IdOrigine int not null, IdOrigineFiFo int not null, numerotransazione int not null, idsede int not null, idValuta int not null, Definito bit not null default 0, idConto int not null, idContoCp int not null default 0, Entrate decimal(18,2) not null default 0, EntrateEuro decimal(18,2) not null default 0, Uscite decimal(18,2) not null default 0, UsciteEuro decimal(18,2) not null default 0, Tasso decimal(18,6) not null default 0, TassoResiduo decimal(18,6) not null default 0, Residuo decimal(18,2) not null default 0, ResiduoEuro decimal(18,2) not null default 0, IsoValuta nvarchar(5) null, Description nvarchar(255) null, Fatto bit not null default 0)")
        Azienda.Sql(db, "insert into Uscite" & nomePc & " (Data, IdOrigine, IdOrigineFiFo, numerotransazione, idsede, idValuta, idConto, Uscite, UsciteEuro) values (@p0, 0, 601, @p2, 1, 1002, 100, 300, 3), (@p1, 0, 602, @p2, 1, 1002, 100, 900, 6)", New Date(2024, 9, 1), New Date(2024, 9, 2), numero)
        Azienda.Sql(db, "insert into partitadoppiaFiFo (IdOrigine, NumeroTransazioneTemp, NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, idprogettorendiconto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Definito) values (9001, '600', @p1, 1, @p0, @p0, 300, 1002, 10000001, 1200, 0, 0, 0, 0), (9002, '600', @p1, 1, @p0, @p0, 310, 1002, 10000001, 0, 1200, 0, 0, 0)", New Date(2024, 8, 31), numero - 1)
    End Sub

    ''' <summary>The debit shares of the FIFO copy of the cost posting numero, as amount:euro.</summary>
    Private Function QuoteFifo(numero As Integer) As String
        Dim t = Azienda.Sql(Ditta.Db, "select ImportoDepositi, EuroDepositi from partitadoppiaFiFo where NumeroTransazione = @p0 and ImportoDepositi <> 0 order by ImportoDepositi", numero)
        Return String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0)).ToString("0.##") & ":" & CDec(r(1)).ToString("0.##")))
    End Function

    ''' <summary>A payslip's cost posting of 1200 shillings whose payment the FIFO matching split into
    ''' two outflows, 300 at 100 shillings a euro and 900 at 150: the payslips' FIFO step
    ''' (BusteFiFo) books 300 of the cost for 3 euro and 900 for 6 euro (the second outflow split
    ''' the first one's share again, against the whole 1200).</summary>
    <Fact>
    Public Sub LaSecondaUscitaDiUnaBustaNonRidivideLaQuotaGiaScritta()
        DueUsciteFifo("ProvaBuste", 8011)
        Azienda.Sql(Ditta.Db, "insert into bustetesta (IdBusta, NumeroTransazione, idSedeLocale, IdSede) values (8010, 8010, 1, 1)")
        Azienda.Sql(Ditta.Db, "insert into BusteTestaPagamento (IdBusta, numerotransazione, idSedeLocale) values (8010, 8011, 1)")
        SuContabilita("partitadoppiafifo", Sub() Azienda.Chiama("GestionecambiProgetto", "BusteFiFo", New Date(2024, 1, 1), New Date(2024, 12, 31), False, False, 10000001.0, 1002.0))
        Assert.Equal("300:3 900:6", QuoteFifo(8010))
    End Sub

    ''' <summary>The same with a purchase of 1200 shillings: the purchases' FIFO step (AcquistiFiFo)
    ''' books 300 for 3 euro and 900 for 6 euro (the second outflow split the first one's share
    ''' again).</summary>
    <Fact>
    Public Sub LaSecondaUscitaDiUnAcquistoNonRidivideLaQuotaGiaScritta()
        DueUsciteFifo("ProvaAcquisti", 8021)
        Azienda.Sql(Ditta.Db, "insert into Acquisti (IdAcquisto, NumeroTransazione, IdSede) values (8020, 8020, 1)")
        Azienda.Sql(Ditta.Db, "insert into AcquistiPagamenti (IdAcquisto, numerotransazione, idsede) values (8020, 8021, 1)")
        SuContabilita("partitadoppiafifo", Sub() Azienda.Chiama("GestionecambiProgetto", "AcquistiFiFo", New Date(2024, 1, 1), New Date(2024, 12, 31), False, False, 10000001.0, 1002.0))
        Assert.Equal("300:3 900:6", QuoteFifo(8020))
    End Sub

    ''' <summary>FIFO copies of two postings of project 10000002 with the same number 8030, one of the
    ''' head office and one of office 2: the FIFO numbering (AggiornaNumFifo) gives each its own
    ''' lot number (both took the same one, so they were matched and converted as one).</summary>
    <Fact>
    Public Sub DuePartiteConLoStessoNumeroInSediDiverseHannoLottiDiversi()
        Azienda.Sql(Ditta.Db, "insert into partitadoppiaFiFo (IdOrigine, NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdValuta, idprogettorendiconto, ImportoDepositi, ImportoPrelievi) values (9031, 8030, 1, @p0, @p0, 100, 1002, 10000002, 500, 0), (9032, 8030, 2, @p0, @p0, 110, 1002, 10000002, 700, 0)", New Date(2024, 10, 10))
        SuContabilita("Partitadoppia", Sub() Azienda.Chiama("GestionecambiProgetto", "AggiornaNumFifo", New Date(2024, 1, 1), New Date(2024, 12, 31), False, False, 10000002.0, 1002.0))
        Assert.Equal(2, CInt(Azienda.Sql(Ditta.Db, "select count(distinct NumeroTransazioneTemp) from partitadoppiaFiFo where NumeroTransazione = 8030").Rows(0)(0)))
    End Sub
End Class
