Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The head office's payslip entry, whose line and amount boxes had event methods that
''' nothing joined, and the payslip print of a payslip in a currency.
''' </summary>
Public Class SvisteBustePagaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Payslip entry at the head office (Gestionebustepagadipendentiinserimento_14), typed as
    ''' the user types it: an employee, the date, a line of 1000 on the salary account (amount,
    ''' Enter, reference, Enter), INPS on a base of 1000 at 30 % with the employee's share 0,3,
    ''' IRPEF 150, Command2. The line, the INPS split and the net of 760 reach the books; Option11
    ''' lists the accounts by name; Command7
    ''' closes it back to the journal menu that opened it (Command59).</summary>
    <Fact>
    Public Sub UnaBustaInSedeRegistraLaRigaEGliImporti()
        Const Conto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', 2, 1)"
        For Each c In {New Object() {300, "Dipendenti", "D.12.1"}, New Object() {310, "Erario", "D.12.2"}, New Object() {320, "INPS", "D.12.3"}, New Object() {330, "INAIL", "D.12.4"},
                       New Object() {340, "Oneri INPS", "B.9.2"}, New Object() {350, "Oneri INAIL", "B.9.3"}, New Object() {400, "Stipendi", "B.9.1"}}
            Azienda.Sql(Ditta.Db, Conto, c(0), c(1), c(2))
        Next
        Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto, idconto1) values (4, @p0, 300, 0)", "SD-Dipendente")
        Azienda.Sql(Ditta.Db, "insert into TipoAnagraficaCPartite (id, IdIrpef, IdIrpefReg, IdIrpefCom, IdInpsP, IdInailP, IdCInpsE, IdCInailE) values (4, 310, 310, 310, 320, 330, 340, 350)")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica, IdSede) values (4002, @p0, 4, 1)", "Bianchi Anna")
        Azienda.Campo("AbilitazioneUtente", "AB_Personale") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Progetta") = True
        Clic(Apri("I_partita_doppia_ConValuta"), "Command59")
        Dim f = Azienda.Maschera("Gestionebustepagadipendentiinserimento_14")
        Sceglie(f, "DataCombo1", 4002)
        Invio(f, "Databusta", "15032024")
        Invio(f, "DataReport", "15/03/2024")
        Sceglie(f, "DcProgetto", 10000001)
        Sceglie(f, "DCBItem", 400)
        Invio(f, "Eurodepositi", "1000")
        Invio(f, "Ref_Nr", "R1")
        Invio(f, "ImponibileInps", "1000")
        Invio(f, "AlInps", "30")
        Invio(f, "QuotaInps", "0,3")
        Invio(f, "ImpIrpef0", "150")
        Clic(f, "Command2")
        Dim n = Azienda.Sql(Ditta.Db, "select NumeroTransazione, NettoInBusta, InpsDipendente, InpsDatore from bustetesta where IDContatto = 4002").Rows(0)
        Assert.Equal("760 90 210", String.Join(" ", n.ItemArray.Skip(1).Select(Function(v) CDec(v).ToString("0"))))
        Assert.Equal("300:0-760 310:0-150 320:0-300 340:210-0 400:1000-0", Movimenti(n(0)))
        Assert.Equal("1000 R1", String.Join(" ", Azienda.Sql(Ditta.Db, "select d.EuroDepositi, d.Ref_Nr from bustedettaglio d join bustetesta t on t.IdBusta = d.IdBusta where t.IDContatto = 4002").Rows(0).ItemArray.Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0"), v))))
        ' Option11 lists the accounts by name, where the default Option10 puts the report code first.
        CType(Controllo(f, "Option11"), RadioButton).Checked = True
        Sceglie(f, "DCBItem", 400)
        Assert.Equal("Stipendi B.9.1", Controllo(f, "DCBItem").Text)
        Clic(f, "Command7")
        Assert.True(Azienda.Visibile("I_partita_doppia_ConValuta"))
    End Sub

    ''' <summary>Print menu (Avvio_1 Command5), Command40 (staff cost by project), Yes to reload, year
    ''' 2024: a payslip in KES of net 14000 with a line of 28000 KES (200 euro as posted), at 140 KES
    ''' to the euro, is printed at rate 140 with its line's 28000 KES beside the euro figures.</summary>
    <Fact>
    Public Sub LaStampaDiUnaBustaInValutaTieneValutaETasso()
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values (@p0, @p1, @p2, 140)", "KES", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into bustetesta (IdBusta, IDContatto, Debito_Credito, DataBusta, DataReport, IdValuta, NumeroTransazione, NettoInBusta, AltreTrattenute) values (901, 4003, 'Debito', @p0, @p0, 1002, 901, 14000, 0)", New Date(2024, 3, 15))
        Azienda.Sql(Ditta.Db, "insert into bustedettaglio (IdBusta, IdProgetto, IDConto, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description) values (901, 10000002, 100, 28000, 0, 200, 0, @p0)", "Stipendio")
        StampaCostiPerProgetto2024()
        Dim r = Azienda.Sql(Ditta.Db, "select Tasso, NettoInBusta, CostoValProgetto, CostoEuroProgetto from tmpStampaBusteProgetti where IdValuta = 1002").Rows(0)
        Assert.Equal("140 100 28000 200", String.Join(" ", r.ItemArray.Select(Function(v) CDec(v).ToString("0"))))
    End Sub

    ''' <summary>The print menu (Avvio_1 Command5), Command40 (staff cost by project), with the
    ''' year 2024 typed in the InputBox that it shows.</summary>
    Friend Shared Sub StampaCostiPerProgetto2024()
        Azienda.Campo("AbilitazioneUtente", "AB_Personale") = True
        Clic(Apri("Avvio_1"), "Command5")
        ' The year asked by the InputBox, typed and confirmed.
        Dim anno As New Timer With {.Interval = 300}
        AddHandler anno.Tick, Sub()
                                  For Each d In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.AcceptButton IsNot Nothing AndAlso x.GetType().Name <> "MessageBoxForm").ToList()
                                      d.Controls.OfType(Of TextBox)().Single().Text = "2024"
                                      d.AcceptButton.PerformClick()
                                  Next
                              End Sub
        anno.Start()
        Try
            Clic(Azienda.Maschera("Avvio_stampe"), "Command40")
        Finally
            anno.Dispose()
        End Try
    End Sub

    Private Shared Sub Sceglie(f As Form, combo As String, valore As Object)
        Azienda.ModaliChiuse(Sub() Scegli(f, combo, valore))
    End Sub

    Private Shared Sub Invio(f As Form, box As String, testo As String)
        Dim c = Controllo(f, box)
        Azienda.Evento(c, "OnEnter", EventArgs.Empty)
        c.Text = testo
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
    End Sub
End Class
