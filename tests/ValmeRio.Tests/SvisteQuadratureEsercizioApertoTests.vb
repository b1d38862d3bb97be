Imports Xunit

''' <summary>
''' Slips in the rounding and report balancing that CambiApplicaEsercizioAperto runs
''' after converting the open year (ControllaArrotondamentoTuttiFast, ControllaQuadraturaTuttoFast):
''' the report cascade changed report-locked lines, and the euro cascade's withdrawal side worked
''' on partitadoppia whatever ledger was chosen.
''' </summary>
Public Class SvisteQuadratureEsercizioApertoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A KES line of 1 March 2024 in partitadoppia: 11000 KES on the side of its euro
    ''' amount.</summary>
    Private Sub Riga(numero As Integer, conto As Integer, euroDare As Decimal, euroAvere As Decimal, dare As Decimal, avere As Decimal, bloccata As Boolean)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, IdValuta, IsoValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto, ReportLocked, Definito) values (@p0, 1, @p1, @p1, @p2, 10000001, 10000001, 1002, 'KES', @p3, @p4, @p5, @p6, @p7, @p8, @p9, 0)",
                   numero, New Date(2024, 3, 1), conto, If(euroDare > 0, 11000D, 0D), If(euroAvere > 0, 11000D, 0D), euroDare, euroAvere, dare, avere, bloccata)
    End Sub

    ''' <summary>Two transactions of 2024 balanced in euro whose report credit (100.50) exceeds the
    ''' debit (100.00): the unlocked one gets the 0.50 on its debit line, the report-locked one
    ''' keeps 100.00 (the cascade raised it to 100.50 too).</summary>
    <Fact>
    Public Sub UnaTransazioneBloccataNelReportNonSiRiquadra()
        Riga(8001, 100, 100, 0, 100, 0, True)
        Riga(8001, 200, 0, 100, 0, 100.5D, True)
        Riga(8002, 100, 100, 0, 100, 0, False)
        Riga(8002, 200, 0, 100, 0, 100.5D, False)
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("GestionecambiProgetto", "ControllaQuadraturaTuttoFast"))
        Dim dare = Azienda.Sql(Ditta.Db, "select DareRendiconto from partitadoppia where NumeroTransazione in (8001, 8002) and IdConto = 100 order by NumeroTransazione")
        Assert.Equal({100D, 100.5D}, dare.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))
    End Sub

    ''' <summary>Rounding with the extra ledger chosen, while partitadoppia holds a 2024
    ''' transaction whose euro deposit (100.02) exceeds its withdrawal (100.00): partitadoppia's
    ''' withdrawal stays 100.00 (the withdrawal-side cascade raised it to 100.02).</summary>
    <Fact>
    Public Sub ArrotondandoUnAltroRegistroLaPartitaDoppiaNonCambia()
        Riga(8003, 100, 100.02D, 0, 0, 0, False)
        Riga(8003, 200, 0, 100, 0, 0, False)
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "partitadoppiaExtra"
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("GestionecambiProgetto", "ControllaArrotondamentoTuttiFast"))
        Finally
            Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        End Try
        Assert.Equal(100D, CDec(Azienda.Sql(Ditta.Db, "select EuroPrelievi from partitadoppia where NumeroTransazione = 8003 and IdConto = 200").Rows(0)(0)))
    End Sub
End Class
