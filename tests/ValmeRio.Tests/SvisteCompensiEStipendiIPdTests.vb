Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the journal form I_PD: the payment of a contractor's fee
''' (RARegistraPagamento, which RACommand2 calls after the entry when a payment date is given) and
''' the salary entry (RALGG_Salvataggio, the salary tab's save), called as those buttons call them
''' once their checks have passed, with the form's boxes filled as a user fills them.
''' </summary>
Public Class SvisteCompensiEStipendiIPdTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from conti where IdConto = 300").Rows.Count = 0 Then
            For Each conto In {New Object() {300, "Compensi da pagare", "D.07.300"}, New Object() {310, "Erario c/ritenute", "D.07.310"}, New Object() {320, "Costo del personale", "D.07.320"}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', 2, 1)", conto(0), conto(1), conto(2))
            Next
            Azienda.Sql(ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge) values (7, @p0, @p1)", "Mario Rossi", "B7")
        End If
        Azienda.Campo("I_PD_Variabili", "PD_Contatto") = 7
        Azienda.Campo("I_PD_Variabili", "PD_ContoD") = 300.0
        Azienda.Campo("I_PD_Variabili", "PD_ContoBanca") = 100.0
        Azienda.Campo("I_PD_Variabili", "PD_ArrIrpef") = 310.0
        Azienda.Campo("I_PD_Variabili", "PD_ContoSpese") = 320
        Azienda.Campo("I_PD_Variabili", "PD_Val") = 1001.0
        Azienda.Campo("I_PD_Variabili", "PD_ProgR") = 10000001.0
        Azienda.Campo("I_PD_Variabili", "PD_SedeCom") = 1.0
        Azienda.Campo("I_PD_Variabili", "PD_SedeAmm") = 1.0
        Azienda.Campo("I_PD_Variabili", "PD_Descrizione") = "Stipendio marzo"
    End Sub

    ''' <summary>The payment tab of a fee of 1000 with 200 withheld, paid the given net.</summary>
    Private Function Pagamento(netto As String) As List(Of String)
        Dim f = Azienda.Maschera("I_PD")
        Controllo(f, "RADcContatti").Text = "Mario Rossi"
        Controllo(f, "RACombo1").Text = "Debito"
        Controllo(f, "RADataPag").Text = "20/03/2024"
        Controllo(f, "RADataDoc").Text = "15/03/2024"
        Controllo(f, "RADataReport").Text = "20/03/2024"
        Controllo(f, "RANumeroFattura").Text = "12"
        Controllo(f, "RANrPr").Text = ""
        Controllo(f, "RAEmLordo").Text = "1.000,00"
        Controllo(f, "RAIrpef").Text = "200,00"
        Controllo(f, "RANettoPagato").Text = netto
        Return Azienda.ModaliChiuse(Sub() Azienda.Chiama("I_PD_Contab", "RARegistraPagamento"))
    End Function

    ''' <summary>I_PD_Contab.14: a paid fee is three rows under one number, the gross on the
    ''' contractor, the net on the bank and the tax on its account.</summary>
    <Fact>
    Public Sub IlPagamentoDelCompensoRegistraTreRigheInPareggio()
        Dim messaggi = Pagamento("800,00")
        ' The number the payment took, as the form shows it.
        Dim numero = CInt(Controllo(Azienda.Maschera("I_PD"), "RANrPrPag").Text)
        Assert.Equal("100:0-800 300:1000-0 310:0-200", Movimenti(numero))
    End Sub

    ''' <summary>I_PD_Contab.14: with the net paid cleared, the payment stops before any row
    ''' (the bank row took the gross, and the entry did not balance).</summary>
    <Fact>
    Public Sub UnNettoPagatoVuotoNonRegistraIlPagamento()
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim messaggi = Pagamento("")
        Assert.NotEmpty(messaggi)
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub

    ''' <summary>I_PD_Contab.16: where the bank and tax accounts take a badge, their rows of a
    ''' salary carry the employee's badge (the lookup read a closed recordset and was skipped).</summary>
    <Fact>
    Public Sub LeRigheDiBancaERitenutaDelloStipendioPortanoIlBadge()
        Azienda.Sql(Ditta.Db, "delete from TabellaUilityConti where id = 9")
        Azienda.Sql(Ditta.Db, "insert into TabellaUilityConti (id, Lunghezza, descrizione) values (9, 1, @p0)", "Usa Badge")
        For Each conto In {100, 310}
            Azienda.Sql(Ditta.Db, "insert into ContiBadge (idconto, achi) values (@p0, 1)", conto)
        Next
        Try
            Dim f = Azienda.Maschera("I_PD")
            Controllo(f, "RALData").Text = "20/03/2024"
            Controllo(f, "RALData_report").Text = "20/03/2024"
            Controllo(f, "RALRef_Nr").Text = ""
            Controllo(f, "RALDcValuta").Text = "Euro"
            Controllo(f, "RALTotaleRit").Text = "200,00"
            Controllo(f, "RALPagamento").Text = "800,00"
            Controllo(f, "RALTotCPartite").Text = "1000"
            Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("I_PD_Contab", "RALGG_Salvataggio"))
            Dim numero = Ultima()
            Dim righe = Azienda.Sql(Ditta.Db, "select idconto, badge from partitadoppia where numerotransazione = @p0 and idconto in (100, 310) order by idconto", numero)
            Assert.Equal(2, righe.Rows.Count)
            Assert.Equal({"B7", "B7"}, righe.Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r("badge")), "", CStr(r("badge")))).ToArray())
        Finally
            Azienda.Sql(Ditta.Db, "update TabellaUilityConti set Lunghezza = 0 where id = 9")
        End Try
    End Sub
End Class
