Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the year-end closing (ChiusurPerFineEs).
''' </summary>
Public Class SvisteChiusuraValuteTrasferimentiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ' The transit accounts that the closing pages want: the economic one (TransfersHq 10, in an
        ' economic mastro) and the balance-sheet one (row 16).
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from conti where IdConto = 260").Rows(0)(0)) = 0 Then
            For Each conto In {New Object() {260, "Transitorio", 4}, New Object() {270, "Transitorio patrimoniale", 2}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', @p3, 1)", conto(0), conto(1), "D.07.T" & CStr(conto(0)), conto(2))
            Next
            Azienda.Sql(ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 10")
            Azienda.Sql(ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (10, 260, @p0)", "Transitorio")
            Azienda.Sql(ditta.Db, "delete from TabellaContiUtili where id = 16")
            Azienda.Sql(ditta.Db, "insert into TabellaContiUtili (ID, IDConto, Description) values (16, 270, @p0)", "Transitorio patrimoniale")
        End If
    End Sub

    Private Sub Riga(numero As Integer, conto As Integer, progetto As Integer, sede As Integer, valuta As Integer, importo As Decimal, euro As Decimal)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, @p3, 10000001, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p11)",
                    numero, New Date(2024, 6, 10), conto, If(conto = 110, 31, 52), progetto, valuta, Math.Max(importo, 0), Math.Max(-importo, 0), Math.Max(euro, 0), Math.Max(-euro, 0), "Movimento", sede)
    End Sub

    ''' <summary>Currency closing page (Button1GV) from KES to euro for the Nairobi project: the
    ''' bank's euro lines, in the destination currency, are listed beside its KES lines (the first
    ''' filter kept the original currency only).</summary>
    <Fact>
    Public Sub LaChiusuraInValutaElencaAncheLaValutaDiDestinazione()
        Riga(7201, 110, 10000002, 2, 1002, 13000, 100)
        Riga(7201, 110, 10000002, 2, 1001, 50, 50)
        Dim f = Apri("ChiusurPerFineEs")
        Controllo(f, "DataInizio").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "31/12/2024"
        Scegli(f, "DcProgettoL", 10000002)
        Scegli(f, "DCOr", 1002)
        Scegli(f, "DcDest", 1001)
        Clic(f, "Button1GV")
        Dim g = CType(Controllo(f, "DataGridGV"), DataGridView)
        Assert.Equal({1001, 1002}, g.Rows.Cast(Of DataGridViewRow).Where(Function(r) CInt(r.Cells("IDConto").Value) = 110).Select(Function(r) CInt(r.Cells("IdValuta").Value)).OrderBy(Function(v) v))
    End Sub

    ''' <summary>Transfers' closing (Command7C_Trasf): the NGO has transfers but sent no funds, so it
    ''' has no row in the sent list; the Nairobi project, ticked there, still gets the rest of its
    ''' transfers closed on the transit account (the tick's copy failed on the NGO's missing row,
    ''' and the rest stayed open).</summary>
    <Fact>
    Public Sub ITrasferimentiSiChiudonoAncheConUnProgettoSenzaInvii()
        Riga(7202, 210, 10000002, 2, 1001, 1000, 1000)
        Riga(7202, 200, 10000002, 2, 1001, -1500, -1500)
        Riga(7203, 200, 10000001, 1, 1001, -300, -300)
        Azienda.Sql(Ditta.Db, "update progetti set IdDateProroga = @p0 where id = 10000002", New Date(2024, 6, 30))
        Dim esercizio = Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio")
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio") = New Date(2024, 1, 1)
        Try
            Dim f = Apri("ChiusurPerFineEs")
            Controllo(f, "DataFine").Text = "31/12/2024"
            Clic(f, "Button1")
            Controllo(f, "DataTransazione").Text = "31/12/2024"
            Controllo(f, "DescrizioneC_Trasf").Text = "Chiusura trasferimenti"
            Clic(f, "Command7C_Trasf")
        Finally
            Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio") = esercizio
        End Try
        ' The 1000 sent is moved by the sent-funds step; the 500 left over on the transfers account
        ' is closed on the transit account, so that account nets to zero.
        Dim numero = Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia where Description = @p0", "Chiusura trasferimenti").Rows(0)(0)
        Assert.Equal("200:500-0 260:0-500", Movimenti(numero))
        Assert.Equal(0D, CDec(Azienda.Sql(Ditta.Db, "select sum(eurodepositi - europrelievi) from partitadoppia where idconto = 200 and idprogettorendiconto = 10000002").Rows(0)(0)))
    End Sub
End Class
