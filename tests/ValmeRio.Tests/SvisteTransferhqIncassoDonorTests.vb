Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the head office's donor income form (TransferhqIncassoDonor) and its
''' correction form (TransferhqIncassoDonorCor), each opened as its hub or the ledgers open it.
''' </summary>
Public Class SvisteTransferhqIncassoDonorTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from valute where id = 1003").Rows(0)(0)) = 0 Then
            ' An Italian bank of head office (C.IV.x.1); Nairobi keeps shillings, and dollars are
            ' known but not used there.
            Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (120, @p0, 'C.IV.1.1', 'C.IV.1.1', 10000001, 31, 'C.IV.1.1', 3, 1)", "Banca Italia")
            Azienda.Sql(ditta.Db, "insert into valute (Id, Descrizione) values (1003, @p0)", "USD")
            Azienda.Sql(ditta.Db, "insert into valuteloco (id, idsede) values (1002, 2)")
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>A donation of 500 euro received as 65000 shillings for the Nairobi project, into
    ''' Roma's bank; the rate is computed when the net amount is confirmed with Enter.</summary>
    Private Shared Sub Compila(f As Form, Optional confermaNetto As Boolean = True)
        Controllo(f, "Iddate").Text = "19/03/2024"
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "DCBItem2", 120)
        Scegli(f, "DataCombo3", 1002)
        Controllo(f, "grossbirr").Text = "65000"
        Controllo(f, "NetTransferred").Text = "500"
        Controllo(f, "Description").Text = "Donazione"
        If confermaNetto Then Azienda.Evento(Controllo(f, "NetTransferred"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Leaving the project combo lists the currencies of the project's office only.</summary>
    <Fact>
    Public Sub LasciandoIlProgettoSiVedonoLeValuteDellaSuaSede()
        Dim f = Apri("TransferhqIncassoDonor")
        Controllo(f, "Iddate").Text = "19/03/2024"
        Scegli(f, "DcProgetto", 10000002)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DcProgetto"), "OnLeave", EventArgs.Empty))
        Dim valute = CType(Controllo(f, "DataCombo3"), ComboBox)
        Assert.Equal({"Euro", "KES"}, valute.Items.Cast(Of Object).Select(Function(v) valute.GetItemText(v)).OrderBy(Function(v) v).ToArray())
    End Sub

    ''' <summary>A save that fails on the transfer's record (no rate yet) does not block the next
    ''' save once the rate is there.</summary>
    <Fact>
    Public Sub DopoUnSalvataggioFallitoIlTrasferimentoSiSalva()
        Dim prima = CInt(Azienda.Sql(Ditta.Db, "select count(*) from Transfershq").Rows(0)(0))
        Dim f = Apri("TransferhqIncassoDonor")
        Compila(f, confermaNetto:=False)
        Assert.ThrowsAny(Of Exception)(Sub() Clic(f, "Command1"))
        Compila(f)
        Clic(f, "Command1")
        Assert.Equal(prima + 1, CInt(Azienda.Sql(Ditta.Db, "select count(*) from Transfershq").Rows(0)(0)))
    End Sub

    ''' <summary>A correction whose save fails keeps the form open with what was typed, and saves
    ''' once the cause is mended.</summary>
    <Fact>
    Public Sub UnaCorrezioneNonSalvataRestaAperta()
        Dim f = Apri("TransferhqIncassoDonor")
        Compila(f)
        Dim avviso = CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRcdNr"))
        Dim numero = Clic(f, "Command1").Where(Function(m) m.StartsWith(avviso)).Select(Function(m) CInt(m.Substring(avviso.Length))).First()
        Azienda.ChiudiForm()
        Azienda.Campo("VariabiliComuni", "N_transizione") = numero
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Dim c = Azienda.Maschera("TransferhqIncassoDonorCor")
        Scegli(c, "DcProgetto", 10000002)
        Scegli(c, "DCBanca1", 120)
        Scegli(c, "DataCombo3", 1002)
        Controllo(c, "Grossbirr").Text = "52000"
        Controllo(c, "NetTransferred").Text = "400"
        ' Saved before the net amount is confirmed, the transfer has no rate yet.
        Clic(c, "Command1")
        Assert.True(Azienda.Visibile("TransferhqIncassoDonorCor"))
        Assert.Equal("400", Controllo(c, "NetTransferred").Text)
        Azienda.Evento(Controllo(c, "NetTransferred"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Clic(c, "Command1")
        Assert.False(Azienda.Visibile("TransferhqIncassoDonorCor"))
        Assert.Equal("120:400-0 250:0-400", Movimenti(numero))
    End Sub
End Class
