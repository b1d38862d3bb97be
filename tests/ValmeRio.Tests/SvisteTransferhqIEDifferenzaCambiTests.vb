Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in Transferhq_IE (funds back from the field).
''' </summary>
Public Class SvisteTransferhqIEDifferenzaCambiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>300 euro come back from Nairobi's project to Nairobi's bank, with no exchange
    ''' difference typed; gives the id of the transfer row.</summary>
    Private Function Rientro(data As String, Optional lordo As String = "300") As Object
        Azienda.Campo("VariabiliComuni", "Id_sede") = 0
        Dim f = Apri("Transferhq_IE")
        Controllo(f, "Iddate").Text = data
        Controllo(f, "IdDataBilancio").Text = data
        Scegli(f, "DcProgetto", 10000002)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "ComboSede"), "OnEnter", EventArgs.Empty))
        Scegli(f, "DCBanca1", 110)
        Scegli(f, "DataCombo3", 1001)
        For Each campo In {"NetTransferred", "grossbirr", "received", "CambiatiInforEuro"}
            Controllo(f, campo).Text = "300"
        Next
        Controllo(f, "grossbirr").Text = lordo
        Controllo(f, "ExchangeRate").Text = "1"
        Clic(f, "Command1")
        Azienda.ChiudiForm()
        Return Azienda.Sql(Ditta.Db, "select max(id) from transfershq").Rows(0)(0)
    End Function

    ''' <summary>Transferhq_IE: with the exchange-difference box left empty the transfer keeps its
    ''' net amount (the failing conversion left it unwritten).</summary>
    <Fact>
    Public Sub UnRientroSenzaDifferenzaCambiRegistraIlNetto()
        Dim id = Rientro("16/04/2024")
        Dim netto = Azienda.Sql(Ditta.Db, "select NetTransferred from transfershq where id = @p0", id).Rows(0)(0)
        Assert.False(IsDBNull(netto))
        Assert.Equal(300D, CDec(netto))
    End Sub

    ''' <summary>Transferhq_IE: a correction whose bank row cannot be saved (a gross of 0 gives a
    ''' rate of 0, and the bank's euro amount no number) shows the error and leaves the entry as it
    ''' was (its rows were deleted first and only the transfers row came back).</summary>
    <Fact>
    Public Sub UnaCorrezioneNonRegistrataLasciaLaScritturaComEra()
        Dim id = Rientro("17/04/2024")
        Dim numero = Ultima()
        Azienda.Campo("VariabiliComuni", "N_transizione") = numero
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.Campo("VariabiliComuni", "Id_Transferhq") = id
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Dim c = Azienda.Maschera("Transferhq_IE")
        Controllo(c, "grossbirr").Text = "0"
        Assert.NotEmpty(Clic(c, "Command1"))
        Assert.Equal("110:300-0 200:0-300", Movimenti(numero))
    End Sub

    ''' <summary>Transferhq_IE: a new return whose bank row cannot be saved (a gross of 0) leaves no
    ''' entry on its day (the transfers row was kept alone, unbalanced).</summary>
    <Fact>
    Public Sub UnRientroNonRegistratoNonLasciaUnaScritturaSbilanciata()
        Rientro("18/04/2024", "0")
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where DataTransazione = @p0", New Date(2024, 4, 18)).Rows(0)(0)))
    End Sub
End Class
