Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' A currency amount given straight from a recordset field to F_CambioInforEuro, whose ByRef amount
''' it converts in place: the row keeps its dollar amount beside the euro one (a USD contract,
''' I_Contratto, at 1,25).
''' </summary>
Public Class CambiByRefTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    <Fact>
    Public Sub UnContrattoInDollariTieneIDollari()
        Const Conto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, @p3, @p4, 1)"
        Azienda.Sql(Ditta.Db, Conto, 600, "Crediti per contratti", "C.II.1.1", "C.II.1", 3)
        Azienda.Sql(Ditta.Db, Conto, 610, "Contributi da enti", "A.1.1.1", "A.1.1", 1)
        Azienda.Sql(Ditta.Db, Conto, 620, "Fondi propri", "A.1.1.2", "A.1.1", 1)
        Azienda.Sql(Ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1 where ID = 10000002", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into valute (Id, Descrizione) values (1003, @p0)", "USD")
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values (@p0, @p1, @p2, 1.25)", "USD", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Dim f = Apri("I_Contratto")
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "ComboSedeAmm", 2)
        Controllo(f, "Data").Text = "15/03/2024"
        Controllo(f, "Description").Text = "Contratto USD"
        Azienda.Evento(Controllo(f, "Description"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Scegli(f, "DataCombo3", 1003)
        Controllo(f, "Contratto").Text = "100"
        Controllo(f, "ContributoEf").Text = "60"
        For Each c In {New Object() {"Data1", 600}, New Object() {"Data3", 610}, New Object() {"Data12", 600}, New Object() {"Data13", 620}}
            Scegli(f, CStr(c(0)), c(1))
        Next
        Clic(f, "Command1")
        Dim r = Azienda.Sql(Ditta.Db, "select idconto, importodepositi - importoprelievi, eurodepositi - europrelievi from partitadoppia where Description = @p0 order by idconto, importodepositi", "Contratto USD")
        Assert.Equal({"600:40:32", "600:60:48", "610:-60:-48", "620:-40:-32"}, r.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & CDec(x(1)).ToString("0") & ":" & CDec(x(2)).ToString("0")))
    End Sub
End Class
