Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the funds entry form (I_PD_Fondi, opened by I_PD's Button1): the credit
''' line of a donor contract kept no contact and a transfer's rows kept no office.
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
End Class
