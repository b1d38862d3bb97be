Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the funds entry form (I_PD_Fondi, opened by I_PD's Button1): the credit
''' line of a donor contract kept no contact, a transfer's rows kept no office and the project-to-NGO
''' balancing rows were never written.
''' </summary>
Public Class SvisteIPdFondiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A donor contract booked on the "Project Subscription" tab between two accounts that
    ''' are not registry accounts has contact 0 on both lines (the credit line's reset wrote a
    ''' misspelled field, the error was skipped and the line kept no contact).</summary>
    <Fact>
    Public Sub IlContrattoTraContiSenzaAnagraficaHaContattoZeroInAvere()
        Dim f = Apri("I_PD_Fondi")
        Scegli(f, "FPDcProgetto", 10000002)
        Scegli(f, "FPDCData1", 100)
        Scegli(f, "FPDcData3", 250)
        Scegli(f, "FPDcValuta", 1001)
        Controllo(f, "FPData").Text = "15/03/2024"
        Controllo(f, "FPContratto").Text = "300,00"
        Clic(f, "FPCommand1")
        Dim righe = Azienda.Sql(Ditta.Db, "select idconto, idcontatto from partitadoppia where numerotransazione = @p0 order by idconto", Ultima())
        Assert.Equal("100:0 250:0", String.Join(" ", righe.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1))))
    End Sub

    ''' <summary>A transfer between offices posted by TRAggiorna_Lgg stamps its rows with this office (its
    ''' office id was never set, so every row had office 0).</summary>
    <Fact>
    Public Sub IlTrasferimentoRegistraLeRigheNellaSedeCorrente()
        Dim f = Apri("I_PD_Fondi")
        Controllo(f, "TRIddate").Text = "15/03/2024"
        Controllo(f, "TRDescrizione").Text = "Invio 9101"
        Controllo(f, "TRAmountInCurr").Text = "400"
        Controllo(f, "TRNetTransferred").Text = "400"
        Controllo(f, "TRGrossTransferred").Text = "400"
        Controllo(f, "TRTransfersChargeVal").Text = ""
        Azienda.Campo("I_PD_Variabili", "PD_Val") = 1001
        Azienda.Campo("I_PD_Variabili", "PD_ContoBanca") = 100
        Azienda.Campo("I_PD_Variabili", "PD_ProgR") = 10000002
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("I_PD_FondiContab", "TRAggiorna_Lgg"))
        Dim sedi = Azienda.Sql(Ditta.Db, "select idsede from partitadoppia where description = @p0", "Invio 9101")
        Assert.Equal("1 1", String.Join(" ", sedi.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)))))
    End Sub

    ''' <summary>The balancing rows of a project-to-NGO transfer are written when the project is not the
    ''' NGO's own (the routine compared the project with itself and always left at once).</summary>
    <Fact>
    Public Sub IlTrasferimentoDalProgettoScriveLeRigheDiStorno()
        Dim f = Apri("I_PD_Fondi")
        Controllo(f, "TONGIddate").Text = "15/03/2024"
        Controllo(f, "TONGDescription").Text = "Storno 9102"
        Controllo(f, "TONGNetTransferred").Text = "500"
        Controllo(f, "TONGGrossBirr").Text = "500"
        Controllo(f, "TONGAmountInCurrency").Text = "500"
        Controllo(f, "TONGExcRate_C").Text = "1"
        ' The two numbers that loading and unloading the transfer drew.
        Dim c = New Object() {0.0}, s = New Object() {0.0}
        Azienda.Chiama("ErrorHandling", "AggiornaProgressivoPrimaNota", c)
        Azienda.Chiama("ErrorHandling", "AggiornaProgressivoPrimaNota", s)
        Controllo(f, "TONGNumTr_C").Text = CStr(c(0))
        Controllo(f, "TONGNumTr_S").Text = CStr(s(0))
        For Each v In {"PD_Val", "PD_ValCr"}
            Azienda.Campo("I_PD_Variabili", v) = 1001
        Next
        Azienda.Campo("I_PD_Variabili", "PD_ProgR") = 10000002
        Azienda.Campo("I_PD_Variabili", "PD_ProgRDiv") = 10000001
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("I_PD_FondiContab", "TONG_LggPrToOngStorni"))
        Assert.Equal("200:0-500 210:500-0 | 200:500-0 210:0-500", Movimenti(c(0)) & " | " & Movimenti(s(0)))
    End Sub
End Class
