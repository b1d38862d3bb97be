Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the form that gives a project's funds back to the NGO (TransfersProjToOng),
''' opened as its hub opens it.
''' </summary>
Public Class SvisteTransfersProjToOngTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from conti where idconto = 260").Rows(0)(0)) = 0 Then
            ' The Sitgen accounts of NGO credits (5) and project debts (6).
            For Each conto In {New Object() {260, "Crediti Ong v/progetti", 5}, New Object() {270, "Debiti progetti v/Ong", 6}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', 2, 1)", conto(0), conto(1), "D.07." & CStr(conto(2)))
                Azienda.Sql(ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (@p0, @p1, @p2)", conto(2), conto(0), conto(1))
            Next
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    Private Shared Sub Esci(f As Form, nome As String)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, nome), "OnLeave", EventArgs.Empty))
    End Sub

    ''' <summary>Nairobi's project gives 150 euro back to the NGO, from Nairobi's bank to Roma's,
    ''' with the bank charges box left empty.</summary>
    <Fact>
    Public Sub UnaRestituzioneSenzaOneriSiRegistra()
        Dim f = Apri("TransfersProjToOng")
        For Each campo In {"AmountInCurrency=150", "NetTransferred=150", "grossbirr=150", "received=150", "Bankcharges=", "CambiatiInforEuro=150", "DiffCambioCambiati=0", "Description=Restituzione", "ExchangeRate_C=1"}
            Controllo(f, campo.Split("="c)(0)).Text = campo.Split("="c)(1)
        Next
        Controllo(f, "Iddate").Text = "23/04/2024"
        Scegli(f, "DcProgetto", 10000002)
        Esci(f, "DcProgetto")
        Scegli(f, "DCBanca1", 110)
        Scegli(f, "DcBanca2", 100)
        Scegli(f, "DataCombo1", 1001)
        Scegli(f, "DataCombo2", 1001)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "AmountInCurrency"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Controllo(f, "ExchangeRate").Text = "1"
        Dim n = TrasferimentiTraSediTests.Numeri(Clic(f, "Command1"))
        Assert.Equal(2, n.Count)
        Assert.Equal("110:0-150 200:150-0 210:0-150 270:150-0", Movimenti(n(0)))
        Assert.Equal("100:150-0 200:0-150 210:150-0 260:0-150", Movimenti(n(1)))
    End Sub

    ''' <summary>Letters typed in the received box become 0,00 when the box is left.</summary>
    <Fact>
    Public Sub LettereNelRicevutoDiventanoZero()
        Dim f = Apri("TransfersProjToOng")
        Controllo(f, "received").Text = "abc"
        Esci(f, "received")
        Assert.Equal("0,00", Controllo(f, "received").Text)
    End Sub
End Class
