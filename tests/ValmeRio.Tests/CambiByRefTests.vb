' Checks that a currency amount passed ByRef to the exchange-rate conversion does not overwrite
' the dollar figure it was read from. The constructor adds the USD currency, id 1003, and an
' InforEuro rate of 1.25 for 2024. Both tests then post in USD through a form and read
' partitadoppia back, comparing the dollar column with the euro column. Each euro figure is
' expected to be the dollar figure divided by 1.25.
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
        ' xUnit runs this constructor once per test on the shared company database, so the
        ' existence check stops the currency and its rate from being inserted twice.
        If Azienda.Sql(ditta.Db, "select * from valute where Id = 1003").Rows.Count > 0 Then Return
        Azienda.Sql(ditta.Db, "insert into valute (Id, Descrizione) values (1003, @p0)", "USD")
        ' The rate covers all of 2024, so it applies to both the 15 March contract and the 10 May
        ' deposit.
        Azienda.Sql(ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values (@p0, @p1, @p2, 1.25)", "USD", New Date(2024, 1, 1), New Date(2024, 12, 31))
    End Sub

    <Fact>
    Public Sub UnContrattoInDollariTieneIDollari()
        ' @p2 fills both ContoReport and IdChiave.
        Const Conto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, @p3, @p4, 1)"
        Azienda.Sql(Ditta.Db, Conto, 600, "Crediti per contratti", "C.II.1.1", "C.II.1", 3)
        Azienda.Sql(Ditta.Db, Conto, 610, "Contributi da enti", "A.1.1.1", "A.1.1", 1)
        Azienda.Sql(Ditta.Db, Conto, 620, "Fondi propri", "A.1.1.2", "A.1.1", 1)
        Azienda.Sql(Ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1 where ID = 10000002", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Dim f = Apri("I_Contratto")
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "ComboSedeAmm", 2)
        Controllo(f, "Data").Text = "15/03/2024"
        Controllo(f, "Description").Text = "Contratto USD"
        ' The Enter key press goes through the description field's own key handler, as a user
        ' confirming the text would.
        Azienda.Evento(Controllo(f, "Description"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Scegli(f, "DataCombo3", 1003)
        Controllo(f, "Contratto").Text = "100"
        Controllo(f, "ContributoEf").Text = "60"
        ' Pairs each account field of the contract form with the account the test picks in it.
        For Each c In {New Object() {"Data1", 600}, New Object() {"Data3", 610}, New Object() {"Data12", 600}, New Object() {"Data13", 620}}
            Scegli(f, CStr(c(0)), c(1))
        Next
        Clic(f, "Command1")
        ' Sorting by amount within each account keeps account 600's 40 line ahead of its 60 line,
        ' so the expected order is fixed.
        Dim r = Azienda.Sql(Ditta.Db, "select idconto, importodepositi - importoprelievi, eurodepositi - europrelievi from partitadoppia where Description = @p0 order by idconto, importodepositi", "Contratto USD")
        ' 100 dollars are split into 60 of contribution and 40 of own funds, and each euro figure
        ' is the dollar figure over 1.25: 60 gives 48 and 40 gives 32.
        Assert.Equal({"600:40:32", "600:60:48", "610:-60:-48", "620:-40:-32"}, r.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & CDec(x(1)).ToString("0") & ":" & CDec(x(2)).ToString("0")))
    End Sub

    ''' <summary>A USD bank deposit of 100 split into 60 + 40 (RipartizioneSpese, balance-sheet view,
    ''' Command5 > M_Partitadoppia_RipartisciPatr, saved with Command2): each share keeps its dollars
    ''' beside its euro (the shares took the work table's euro as dollars: 48/38,4 and 32/25,6).</summary>
    <Fact>
    Public Sub UnaPatrimonialeInDollariSiRipartisceInDollari()
        ' Entry 16 of TabellaContiUtili points at this account.
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (500, @p0, 'D.7.9', 'D.7.9', 10000001, 52, 'D.07', 2, 1)", "Transitorio")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (ID, IDConto, Description) values (16, 500, @p0)", "Transitorio")
        For Each riga In {New Object() {100, 100, 0}, New Object() {200, 0, 100}}
            ' The deposit pair is held in dollars, with euro at 0.8, the inverse of 1.25, so the
            ' 100 dollars on account 100 stand as 80 euro.
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (950, 1, @p0, @p0, @p1, 31, 10000001, 10000001, 1003, @p2, @p3, @p2 * 0.8, @p3 * 0.8, @p4, 1, 1)", New Date(2024, 5, 10), riga(0), riga(1), riga(2), "Deposito USD")
        Next
        Clic(Apri("Avvio_contabilita"), "Command2")
        Dim r = Azienda.Maschera("RipartizioneSpese")
        CType(Controllo(r, "Check1"), CheckBox).Checked = True
        Controllo(r, "Text1").Text = "950"
        Scegli(r, "DataCombo1", 1)
        Dim g = CType(Controllo(r, "DataGrid1"), DataGridView)
        ' The split applies to the current grid row, so that row must be account 100's line.
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CInt(x.Cells("idconto").Value) = 100).Cells(0)
        Clic(r, "Command5")
        Dim f = Azienda.Maschera("M_Partitadoppia_RipartisciPatr")
        For Each quota In {"60", "40"}
            Controllo(f, "Description").Text = "Deposito Nairobi"
            Azienda.Evento(Controllo(f, "Description"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
            Scegli(f, "DcProgetto", 10000002)
            Scegli(f, "ComboSede", 2)
            Controllo(f, "Importo").Text = quota
            ' The Enter key on the amount records each share, and any modal window it opens is
            ' closed by Azienda.ModaliChiuse.
            Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Importo"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Next
        Clic(f, "Command2")
        Dim righe = Azienda.Sql(Ditta.Db, "select importodepositi - importoprelievi, eurodepositi - europrelievi from partitadoppia where IdConto = 100 and NumeroTransazione > 950 order by NumeroTransazione")
        ' The 100 dollars leave account 100 as -100/-80 and come back as two shares, 60/48 and
        ' 40/32, each at 0.8.
        Assert.Equal({"-100:-80", "60:48", "40:32"}, righe.Rows.Cast(Of DataRow).Select(Function(x) CDec(x(0)).ToString("0") & ":" & CDec(x(1)).ToString("0")))
    End Sub
End Class
