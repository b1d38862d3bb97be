Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the correction of a project's return to the NGO (TransfersProjToOngCor),
''' opened as the ledgers open it and saved with Command1.
''' </summary>
Public Class SvisteTransfersProjToOngCorTests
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

    ''' <summary>Nairobi's project gives 150 euro back to the NGO, from Nairobi's bank to Roma's; the
    ''' correction of it is opened as the ledgers hand it on. Returns the form and the receiving
    ''' side's journal number.</summary>
    Private Function Correzione(data As String, ByRef ricevente As Integer) As Form
        Dim f = Apri("TransfersProjToOng")
        TrasferimentiTraSediTests.Compila(f, TrasferimentiTraSediTests.Restituzione(data))
        Dim n = TrasferimentiTraSediTests.Numeri(Clic(f, "Command1"))
        Assert.Equal(2, n.Count)
        ricevente = n(1)
        Return TrasferimentiTraSediTests.Correggi(n(0), "TransfersProjToOngCor")
    End Function

    ''' <summary>A correction saved with the bank charges box cleared still books the receiving bank
    ''' against the NGO's credit (the empty charges were added to a number and the receiving side was
    ''' never written).</summary>
    <Fact>
    Public Sub SenzaSpeseBancarieLaCorrezioneRegistraLaBancaRicevente()
        Dim c As Integer
        Dim f = Correzione("26/03/2024", c)
        TrasferimentiTraSediTests.Compila(f, "AmountInCurrency=120", "AmountInCurrency^", "NetTransferred=120", "CambiatiInforEuro=120", "grossbirr=120", "received=120", "grossbirr!", "DcSpese?", "Bankcharges=")
        Clic(f, "Command1")
        Assert.Equal("100:120-0 200:0-120 210:120-0 260:0-120", Movimenti(c))
    End Sub
End Class
