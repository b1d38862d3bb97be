Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the journal form I_PD: the salary entry (BPRegistra, which the salary
''' tab's save calls after BTRidimensiona has loaded the pay-slip lines) split the employer's
''' charges over the lines' projects.
''' </summary>
Public Class SvisteOneriBustaPagaIPdTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>I_PD_Contab.6: a salary of 300,00 split in three lines of 100,00 and 10,00 of
    ''' employer INAIL: the three INAIL shares add up to 10,00 (the last line takes the remainder
    ''' only where the shares reach 100 percent, and thirds summed as Double never equal 100
    ''' exactly, so they made 3,33 three times).</summary>
    <Fact>
    Public Sub LInailDiUnoStipendioDivisoInTerziArrivaAlTotale()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (320, @p0, 'D.07.320', 'D.07.320', 10000001, 52, 'D.07', 2, 1)", "Costo del personale")
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdSede) values (7, @p0, 1)", "Mario Rossi")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("I_PD_Adj", "Inizializza"))
        For i = 1 To 3
            Azienda.Sql(db, "insert into [" & CStr(Azienda.Campo("VariabiliComuni", "Tabella_Buste")) & "] (IdProgetto, IDConto, Eurodepositi, Description, IdProgettoAdmin) values (10000002, 320, 100, @p0, 0)", "Quota " & i)
        Next
        Dim f = Azienda.Maschera("I_PD")
        Controllo(f, "BPCombo1").Text = "Debito"
        Controllo(f, "BPDatabusta").Text = "31/03/2024"
        Controllo(f, "BPDataReport").Text = "31/03/2024"
        Controllo(f, "BPEmolumentolordo").Text = "300,00"
        Controllo(f, "BPEmolumentoNetto").Text = "300,00"
        Controllo(f, "BPInailDatore").Text = "10,00"
        For Each nome In {"BPInailDipendente", "BPInpsDipendente", "BPInpsDatore", "BPAltriFondiDipendente", "BPAltriFondiDatore", "BPArrAttuale", "BPArrPrecedente"}
            Controllo(f, nome).Text = "0,00"
        Next
        Azienda.Campo("I_PD_Variabili", "PD_Contatto") = 7
        Azienda.Campo("I_PD_Variabili", "PD_Val") = 1001.0
        Azienda.Campo("I_PD_Variabili", "PD_ProgR") = 10000002.0
        Azienda.Campo("I_PD_Variabili", "PD_SedeCom") = 1.0
        Azienda.Campo("I_PD_Variabili", "PD_SedeAmm") = 1.0
        For Each conto In {"PD_CInailE", "PD_CInail", "PD_CInpsE", "PD_CInps"}
            Azienda.Campo("I_PD_Variabili", conto) = 320.0
        Next
        Azienda.ModaliChiuse(Sub()
                                 Azienda.Chiama("I_PD_Adj", "BTRidimensiona", Controllo(f, "BPDataGrid1"))
                                 Azienda.Chiama("I_PD_Contab", "BPRegistra")
                             End Sub)
        Dim quote = Azienda.Sql(db, "select eurodepositi from partitadoppia where numerotransazione = @p0 and description like 'INAIL%' and eurodepositi > 0", Controllo(f, "BP_NrTr").Text)
        Assert.Equal(3, quote.Rows.Count)
        Assert.Equal(10D, quote.Rows.Cast(Of DataRow).Sum(Function(r) CDec(r(0))))
    End Sub
End Class
