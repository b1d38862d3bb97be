Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The purchases form (GestioneAcquisti_14, opened as the entries hub's Purchases button opens it)
''' on the company of the closing and transfer tests, with a supplier whose type names its account
''' and a cost account of the NGO project.
''' </summary>
Public Class RipartTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        If Azienda.Sql(db, "select * from contatti where IdContatto = 700").Rows.Count = 0 Then
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category) values (60, 'B.7', @p0, 'C')", "Servizi")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (300, @p0, 'D.7.1', 'D.7.1', 10000001, 52, 'D.07', 2, 1)", "Fornitori")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 60, 'B.7', 1, 1)", "Cancelleria")
            Azienda.Sql(db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto, idconto1) values (2, @p0, 300, 300)", "Fornitori")
            Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (700, @p0, 2)", "Cartoleria Rossi")
        End If
    End Sub

    ''' <summary>Fills the purchases form as a user buying stationery in euro for the NGO does.</summary>
    Private Shared Function Acquisto(data As String) As Form
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "GestioneAcquisti", True))
        Dim f = Azienda.Maschera("GestioneAcquisti_14")
        Scegli(f, "DataCombo1", 700)
        Scegli(f, "DCProgetto", 10000001)
        Scegli(f, "DCBItemBLine", 400)
        Scegli(f, "DataCombo4", 1001)
        Controllo(f, "DataAcquisti").Text = data
        Controllo(f, "DataReport").Text = data
        Controllo(f, "Eurodepositi").Text = "120"
        Controllo(f, "CampoDes").Text = "Carta e penne"
        Return f
    End Function

    <Fact>
    Public Sub UnAcquistoRegistraFornitoreECosto()
        Dim f = Acquisto("15/03/2024")
        Dim messaggi = Clic(f, "Command2")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_RegistraOk")), messaggi)
        Dim numero = Ultima()
        Assert.Equal("300:0-120 400:120-0", Movimenti(numero))
        Assert.StartsWith("Carta e penne", CStr(Azienda.Sql(Ditta.Db, "select description from partitadoppia where numerotransazione = @p0 and idconto = 400", numero).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub UnAcquistoNelPeriodoChiusoNonSiRegistra()
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = Acquisto("15/06/2023")
        Dim messaggi = Clic(f, "Command2")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub
End Class
