Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the journal form I_PD's payslips: the local payslip (BPLRegistra, its
''' save button's call) and the payslip with INPS and INAIL (BPRegistra), called as those buttons
''' call them, with the form's boxes filled as a user fills them.
''' </summary>
Public Class SvisteBustePagaIPdTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from conti where IdConto = 300").Rows.Count = 0 Then
            For Each conto In {New Object() {300, "Stipendi da pagare", "D.07.300"}, New Object() {310, "Oneri locali", "D.07.310"}, New Object() {320, "Costo del personale", "D.07.320"}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', 2, 1)", conto(0), conto(1), conto(2))
            Next
            Azienda.Sql(ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) values (5, @p0, 300)", "Dipendente")
            Azienda.Sql(ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (7, @p0, @p1, 5)", "Mario Rossi", "B7")
        End If
        Azienda.Campo("I_PD_Variabili", "PD_Contatto") = 7
        Azienda.Campo("I_PD_Variabili", "PD_Val") = 1001.0
        Azienda.Campo("I_PD_Variabili", "PD_ProgR") = 10000001.0
        Azienda.Campo("I_PD_Variabili", "PD_SedeCom") = 1.0
        Azienda.Campo("I_PD_Variabili", "PD_SedeAmm") = 1.0
    End Sub

    ''' <summary>I_PD_Contab.18: a local payslip of 1000 gross, 800 net and a local charge of 200
    ''' with its ONG share left empty posts the charge on its account (the empty share's conversion
    ''' failed, the charge row took 0 and the entry did not balance).</summary>
    <Fact>
    Public Sub UnOnereLocaleSenzaQuotaOngVaNellaSuaRiga()
        Dim f = Azienda.Maschera("I_PD")
        Azienda.Campo("I_PD_Variabili", "PD_ContoCp") = 320.0
        Azienda.Campo("I_PD_Variabili", "BPLC_Personalizza") = True
        CType(Azienda.Campo("I_PD_Variabili", "BPLArrOneri"), Integer())(0) = 310
        Controllo(f, "BPLCombo1").Text = "Debito"
        Controllo(f, "BPLDatabusta").Text = "20/03/2024"
        Controllo(f, "BPLDataReport").Text = "20/03/2024"
        Controllo(f, "BPLEmolumentoNetto").Text = "800,00"
        Controllo(f, "BPLIrpefLorda").Text = "0,00"
        Controllo(f, "BPLEurodepositi").Text = "1000,00"
        Controllo(f, "BPLOneri0").Text = "200,00"
        Controllo(f, "BPLOneriOng0").Text = ""
        Controllo(f, "BPLAcconti").Text = ""
        Controllo(f, "BPLAdvance").Text = ""
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("I_PD_Contab", "BPLRegistra"))
        Dim numero = CInt(Controllo(f, "BPLNumeroTransazione").Text)
        Assert.Equal("300:0-800 310:0-200 320:1000-0", Movimenti(numero))
    End Sub

    ''' <summary>I_PD_Contabilizzazioni: a payslip saved with its report date left empty stops with
    ''' the wrong-date message and keeps its data (the empty date's conversion raised out of the
    ''' save instead).</summary>
    <Fact>
    Public Sub UnaBustaSenzaDataReportSiFermaConIlMessaggio()
        Dim f = Azienda.Maschera("I_PD")
        For Each conto In {"PD_CInailE", "PD_CInail", "PD_CInpsE", "PD_CInps"}
            Azienda.Campo("I_PD_Variabili", conto) = 310.0
        Next
        Controllo(f, "BPCombo1").Text = "Debito"
        Controllo(f, "BPDatabusta").Text = "20/03/2024"
        Controllo(f, "BPDataReport").Text = ""
        Azienda.Campo("I_PD_Variabili", "BPErrore_Dati") = False
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("I_PD_Contab", "BPRegistra"))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Assert.True(CBool(Azienda.Campo("I_PD_Variabili", "BPErrore_Dati")))
    End Sub
End Class
