Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the compensation between two offices (TransfersHQCompensazioni): the
''' incoming posting with the bank charges left empty (.13) and the transfer rate when the net
''' amount is left empty (.12).
''' </summary>
Public Class SvisteTransfersHQCompensazioniTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from conti where idconto = 280").Rows(0)(0)) = 0 Then
            ' The compensation account (Sitgen 11).
            Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (280, @p0, 'D.07.11', 'D.07.11', 10000001, 52, 'D.07', 2, 1)", "Compensazioni")
            Azienda.Sql(ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 11")
            Azienda.Sql(ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (11, 280, @p0)", "Compensazioni")
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>50 euro from Roma's project and bank to Nairobi's, with the bank charges given.</summary>
    Private Shared Function Compensazione(spese As String) As String()
        Return {"Iddate=27/03/2024", "DcProgetto=10000001", "DcProgetto!", "DcProgetto1=10000002", "DcProgetto1!", "DCBanca1=100", "DcBanca2=110", "DataCombo1=1001", "DataCombo2=1001", "Descrizione=Compensazione", "AmountInCurrency=50", "AmountInCurrency^", "NetTransferred=50", "Grossbirr=50", "received=50", "Bankcharges=" & spese, "CambiatiInforEuro=50", "DiffCambioCambiati=0", "ExchangeRate=1", "ExchangeRate_C=1"}
    End Function

    ''' <summary>Bank charges left empty are no charges: the incoming side is posted on Nairobi's
    ''' bank (the empty text was turned into a number first, which threw, so only the outgoing side
    ''' was posted).</summary>
    <Fact>
    Public Sub SenzaSpeseBancarieLaCompensazioneEntraNellaSede()
        Dim f = Apri("TransfersHQCompensazioni")
        TrasferimentiTraSediTests.Compila(f, Compensazione(""))
        Dim n = TrasferimentiTraSediTests.Numeri(Clic(f, "Command1"))
        Assert.Equal(2, n.Count)
        Assert.Equal("100:0-50 200:50-0", Movimenti(n(0)))
        Assert.Equal("110:50-0 200:0-50", Movimenti(n(1)))
    End Sub

    ''' <summary>Leaving the net amount empty sets the transfer rate back to 1 (the received rate
    ''' was reset instead, and the transfer rate kept 2).</summary>
    <Fact>
    Public Sub SenzaNettoIlTassoDelTrasferimentoTornaAUno()
        Dim f = Apri("TransfersHQCompensazioni")
        TrasferimentiTraSediTests.Compila(f, "AmountInCurrency=100", "ExchangeRate=2", "ExchangeRate_C=3", "NetTransferred=", "NetTransferred!")
        Assert.Equal(FormatNumber(1, 6), Controllo(f, "ExchangeRate").Text)
        Assert.Equal("3", Controllo(f, "ExchangeRate_C").Text)
    End Sub
End Class
