Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the receipt from a local donor (TransferhqLocoIncassoDonor) and its
''' correction (TransferhqLocoIncassoDonorCorr), opened as their hubs open them and saved with
''' Command1.
''' </summary>
Public Class SvisteTransferhqLocoIncassoDonorTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ' A currency listed before the euro (id below 1001): its gross amount is not checked on save.
        If Azienda.Sql(ditta.Db, "select * from valute where id = 1000").Rows.Count = 0 Then Azienda.Sql(ditta.Db, "insert into valute (Id, Descrizione) values (1000, @p0)", "USD")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    Private Shared Function Incasso(valuta As Integer, lordo As String) As Form
        Dim f = Apri("TransferhqLocoIncassoDonor")
        Controllo(f, "Iddate").Text = "19/03/2024"
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "DCBanca1", 110)
        Scegli(f, "DataCombo3", valuta)
        Controllo(f, "NetTransferred").Text = "500"
        Controllo(f, "grossbirr").Text = lordo
        Controllo(f, "ExchangeRate").Text = "1"
        Controllo(f, "Description").Text = "Donazione"
        Return f
    End Function

    ''' <summary>A save with the gross amount left empty is refused with a message; once the amount is
    ''' typed, the same entry saves (the failed posting crashed the save and left the journal's
    ''' recordset open, so every later save failed).</summary>
    <Fact>
    Public Sub DopoUnLordoVuotoLoStessoIncassoSiRegistra()
        Dim f = Incasso(1000, "")
        Dim righe = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Assert.NotEmpty(Clic(f, "Command1"))
        Assert.Equal(righe, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
        Assert.Equal("Donazione", Controllo(f, "Description").Text)
        Controllo(f, "grossbirr").Text = "500"
        Dim messaggi = Clic(f, "Command1")
        Assert.Equal(2, messaggi.Count)
        Assert.Equal("110:500-0 250:0-500", Movimenti(Ultima() - 1))
    End Sub

    ''' <summary>A receipt saved with its rate box still empty (the net amount typed but not
    ''' confirmed with Enter) shows the error, and the next receipt's transfer is recorded (the failed
    ''' conversion crashed the save and left the transfers' recordset open with its new row, so
    ''' every later save failed).</summary>
    <Fact>
    Public Sub DopoUnCambioVuotoIlTrasferimentoSeguenteSiRegistra()
        Dim f = Incasso(1001, "500")
        Controllo(f, "ExchangeRate").Text = ""
        Assert.NotEmpty(Clic(f, "Command1"))
        Dim trasferimenti = CInt(Azienda.Sql(Ditta.Db, "select count(*) from transfershq").Rows(0)(0))
        Clic(Incasso(1001, "500"), "Command1")
        Assert.Equal(trasferimenti + 1, CInt(Azienda.Sql(Ditta.Db, "select count(*) from transfershq").Rows(0)(0)))
    End Sub

    ''' <summary>Leaving the project box after the date was cleared sends the user back to the date
    ''' (the empty date was converted and the form crashed).</summary>
    <Fact>
    Public Sub LasciandoIlProgettoSenzaDataNonSiBlocca()
        Dim f = Apri("TransferhqLocoIncassoDonor")
        Controllo(f, "Iddate").Text = "19/03/2024"
        Scegli(f, "DcProgetto", 10000002)
        Controllo(f, "Iddate").Text = ""
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DcProgetto"), "OnLeave", EventArgs.Empty)))
    End Sub

    ''' <summary>Opens the correction of a receipt saved in euro, as the ledgers hand it on.</summary>
    Private Function Correzione() As Form
        Dim f = Incasso(1001, "500")
        Clic(f, "Command1")
        Azienda.ChiudiForm()
        Azienda.Campo("VariabiliComuni", "N_transizione") = Ultima() - 1
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Return Azienda.Maschera("TransferhqLocoIncassoDonorCorr")
    End Function

    ''' <summary>The correction shows the receipt's bank chosen in its list (the text set was the bare
    ''' account name, which no list entry has).</summary>
    <Fact>
    Public Sub LaCorrezioneMostraLaBancaDellIncasso()
        Dim f = Correzione()
        Assert.Equal(110, CInt(CType(Controllo(f, "DCBanca1"), ComboBox).SelectedValue))
    End Sub

    ''' <summary>Confirming with Enter a project of head office leaves its office open to choose
    ''' (Enter disabled the office box that choosing the project had enabled).</summary>
    <Fact>
    Public Sub ConfermandoUnProgettoDellaSedeSiScegleLaSede()
        Dim f = Correzione()
        Scegli(f, "DcProgetto", 10000001)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DcProgetto"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.True(Controllo(f, "ComboSede").Enabled)
    End Sub
End Class
