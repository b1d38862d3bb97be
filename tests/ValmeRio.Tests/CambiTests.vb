Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The currency forms on the company of Contabilita, with the currencies KSH and USD beside KES and
''' an exchange-difference account: the replacement of a currency (CambiaIsoValuta, opened by
''' Avvio_Cambi's Button1) re-tags the postings after its date; I_DiffCambi posts an exchange
''' difference.
''' </summary>
Public Class CambiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        Azienda.Sql(db, "insert into valute (Id, Descrizione) select 1003, @p0 where not exists (select 1 from valute where Id = 1003)", "KSH")
        Azienda.Sql(db, "insert into valute (Id, Descrizione) select 1004, @p0 where not exists (select 1 from valute where Id = 1004)", "USD")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdProgetto, IdGruppoCoge, idgruppi, IdMastro) select 300, @p0, 'E.01.1', 10000001, 52, 'E.01', 4 where not exists (select 1 from conti where IdConto = 300)", "Differenze cambio")
        ' The counter of the journal, dated at the books' closing: the program makes it on its first
        ' posting dated two years before today, which would close the dates of these tests.
        Azienda.Sql(db, "insert into contatorepd (Contatore, iddate, Descrizione) select 0, @p0, @p1 where not exists (select 1 from contatorepd)", New Date(2023, 12, 31), "Contatore Prima Nota")
        ' The exchange-difference account (assets side) that the program reads from its useful accounts.
        Azienda.Sql(db, "insert into TabellaContiUtili (ID, IDConto, Description) select 18, 300, @p0 where not exists (select 1 from TabellaContiUtili where ID = 18)", "Differenze cambio")
    End Sub

    ''' <summary>A posting of the Nairobi project on its bank in the given currency.</summary>
    Private Sub Movimento(numero As Integer, data As Date, valuta As Integer)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, IdConto, IdValuta, IdProgetto, ImportoDepositi) values (@p0, @p1, 110, @p2, 10000002, 100)", numero, data, valuta)
    End Sub

    Private Function Valuta(numero As Integer) As Integer
        Return CInt(Azienda.Sql(Ditta.Db, "select IdValuta from partitadoppia where NumeroTransazione = @p0", numero).Rows(0)(0))
    End Function

    ''' <summary>Opens CambiaIsoValuta from the menu's Button1 and fills it: the old currency, the new
    ''' one (KSH), the date, the rate and the exchange-difference account.</summary>
    Private Shared Function Sostituzione(vecchia As Integer, data As String) As Form
        Clic(Apri("Avvio_Cambi"), "Button1")
        Assert.True(Azienda.Visibile("CambiaIsoValuta"))
        Dim f = Azienda.Maschera("CambiaIsoValuta")
        Scegli(f, "DCValute0", vecchia)
        Scegli(f, "DCValute1", 1003)
        Controllo(f, "DataInizio").Text = data
        Controllo(f, "Tasso").Text = "1,000000"
        Scegli(f, "DCBItem", 300)
        Return f
    End Function

    ''' <summary>Clicks the form's Command1 answering Yes to its question, OK to the other messages.</summary>
    Friend Shared Function ConfermaSi(f As Form) As List(Of String)
        Dim testi As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then
                                       testi.Add(CStr(m.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(m)))
                                       m.DialogResult = DialogResult.Yes
                                       m.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            CType(Controllo(f, "Command1"), Button).PerformClick()
            Application.DoEvents()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return testi
    End Function

    <Fact>
    Public Sub LaSostituzioneDellaValutaRiassegnaIMovimentiDopoLaData()
        Movimento(9001, New Date(2024, 4, 15), 1002)
        Dim messaggi = ConfermaSi(Sostituzione(1002, "01/04/2024"))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_Salvo")), messaggi)
        Assert.Equal(1003, Valuta(9001))
    End Sub

    ''' <summary>Answering No to the question posts no conversion entries (they were posted
    ''' whatever the answer).</summary>
    <Fact>
    Public Sub DireNoAllaSostituzioneNonRegistraLaConversione()
        Movimento(9003, New Date(2024, 3, 10), 1002)
        Dim f = Sostituzione(1002, "01/04/2024")
        BudgetCambiTxtTests.Dialoghi(Sub() CType(Controllo(f, "Command1"), Button).PerformClick(), {}, DialogResult.No)
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia where Description = @p0", "Conversione Valuta ISO").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub UnaDataNelPeriodoChiusoNonSostituisceLaValuta()
        Movimento(9002, New Date(2024, 5, 10), 1004)
        Dim messaggi = ConfermaSi(Sostituzione(1004, "15/12/2023"))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Assert.Equal(1004, Valuta(9002))
    End Sub

    <Fact>
    Public Sub UnaDifferenzaCambioSiRegistraTraIlContoEQuelloDelleDifferenze()
        Dim f = Apri("I_DiffCambi")
        Controllo(f, "Iddate").Text = "20/03/2024"
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "DcCTransitorio", 300)
        Scegli(f, "DC_Valuta", 1002)
        Scegli(f, "DCDebito", 110)
        Controllo(f, "Descrizione").Text = "Differenza cambio"
        ' The amount typed and confirmed with Enter, which enables the save button.
        Controllo(f, "V_Euro").Text = "25"
        Azienda.Evento(Controllo(f, "V_Euro"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Dim messaggi = Clic(f, "Command1")
        Dim numero = Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia where idconto = 300").Rows(0)(0)
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRcdNr")) & numero, messaggi)
        Assert.Equal("110:25-0 300:0-25", Movimenti(numero))
    End Sub

    ''' <summary>A negative exchange difference of 25 euro posted by I_DiffCambi, reopened in its
    ''' correction form I_DiffCambiCorr (as the ledgers' correction opens it), shows -25 and saves
    ''' unchanged (the form read the zeroed deposit columns and showed 0).</summary>
    <Fact>
    Public Sub UnaDifferenzaCambioNegativaSiCorreggeColSuoImporto()
        Dim f = Apri("I_DiffCambi")
        Controllo(f, "Iddate").Text = "21/03/2024"
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "DcCTransitorio", 300)
        Scegli(f, "DC_Valuta", 1002)
        Scegli(f, "DCDebito", 110)
        Controllo(f, "Descrizione").Text = "Differenza cambio negativa"
        Controllo(f, "V_Euro").Text = "-25"
        Azienda.Evento(Controllo(f, "V_Euro"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Clic(f, "Command1")
        Azienda.ChiudiForm()
        Dim numero = Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia where idconto = 300").Rows(0)(0)
        Assert.Equal("110:0-25 300:25-0", Movimenti(numero))
        Azienda.Campo("VariabiliComuni", "N_transizione") = CDbl(numero)
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Dim c = Azienda.Maschera("I_DiffCambiCorr")
        Assert.Equal(-25D, CDec(Controllo(c, "V_Euro").Text))
        Clic(c, "Command1")
        Assert.Equal("110:0-25 300:25-0", Movimenti(numero))
    End Sub
End Class
