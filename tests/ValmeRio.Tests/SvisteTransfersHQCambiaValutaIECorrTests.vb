Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the correction of a currency change from head office to a project
''' (TransfersHQCambiaValutaIECorr), opened as the ledgers open it and saved with Command1.
''' </summary>
Public Class SvisteTransfersHQCambiaValutaIECorrTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from conti where idconto = 130").Rows(0)(0)) = 0 Then
            ' The shilling used by Nairobi, an expense account for bank charges and the exchange
            ' difference account (TabellaContiUtili 18).
            Azienda.Sql(ditta.Db, "insert into valuteloco (id, idsede) values (1002, 2)")
            For Each conto In {New Object() {130, "Spese bancarie", "B.7.1", 4}, New Object() {140, "Differenze cambio", "C.17.1", 2}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', @p3, 1)", conto(0), conto(1), conto(2), conto(3))
            Next
            Azienda.Sql(ditta.Db, "delete from TabellaContiUtili where ID = 18")
            Azienda.Sql(ditta.Db, "insert into TabellaContiUtili (ID, IDConto, Description) values (18, 140, @p0)", "Differenze cambio")
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    Private Numero As Integer

    ''' <summary>Roma sends 100 euro that Nairobi's bank takes as 13000 shillings; returns the
    ''' correction of its counterpart entry (number in Numero), opened as the ledgers hand it on.</summary>
    Private Function Correzione() As Form
        Dim f = Apri("TransfersHQCambiaValutaIE")
        TrasferimentiTraSediTests.Compila(f, TrasferimentiTraSediTests.Cambio)
        Numero = TrasferimentiTraSediTests.Numeri(Clic(f, "Command1")).Last()
        Return TrasferimentiTraSediTests.Correggi(Numero, "TransfersHQCambiaValutaIECorr")
    End Function

    ''' <summary>130 shillings of bank charges at 130 a euro: the bank takes 99 euro and the charges
    ''' 1, which with the 100 sent balance (the bank took the whole 100, so debits passed credits).</summary>
    <Fact>
    Public Sub LeSpeseBancarieNonSbilancianoIlCambio()
        Dim f = Correzione()
        TrasferimentiTraSediTests.Compila(f, "Bankcharges=130", "Bankcharges!", "DcSpese=130", "DcDCambio^")
        Clic(f, "Command1")
        Assert.Equal("110:99-0 130:1-0 200:0-100", Movimenti(Numero))
    End Sub

    ''' <summary>With the bank charges left empty the correction is posted with no charge (the empty
    ''' text was converted and the posting failed).</summary>
    <Fact>
    Public Sub SenzaSpeseBancarieLaCorrezioneSiRegistra()
        Dim f = Correzione()
        TrasferimentiTraSediTests.Compila(f, "Bankcharges=", "DcSpese?")
        Clic(f, "Command1")
        Assert.Equal("110:100-0 200:0-100", Movimenti(Numero))
    End Sub

    ''' <summary>A correction with an exchange difference of 5 euro and its account chosen is saved:
    ''' the 5 go on the difference account (the check aborted the save whenever the account was
    ''' chosen).</summary>
    <Fact>
    Public Sub UnaDifferenzaCambioConIlSuoContoSiRegistra()
        Dim f = Correzione()
        TrasferimentiTraSediTests.Compila(f, "DiffCambioCambiati=5", "DcDCambio=140")
        Clic(f, "Command1")
        Assert.Equal(5D, CDec(Azienda.Sql(Ditta.Db, "select sum(eurodepositi) from partitadoppia where idconto = 140").Rows(0)(0)))
    End Sub
End Class
