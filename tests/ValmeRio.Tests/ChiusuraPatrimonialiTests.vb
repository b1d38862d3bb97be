Imports System.Windows.Forms
Imports Xunit

''' <summary>The closing of the balance-sheet accounts (ChiusuraPatrimoniali, opened by the accounting
''' menu's Button17). Each test closes a cash account of its own, which holds 500 on the Nairobi
''' project at Nairobi (in Kenyan shillings for the move to euro) and 200 on the NGO at Rome, both
''' against the donors' income.</summary>
Public Class ChiusuraPatrimonialiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Private Shared ReadOnly Fatte As New HashSet(Of String)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Fatte.Add(ditta.Db) Then
            Dim db = ditta.Db
            Const Conti = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, @p3, @p4, @p5, 1)"
            ' The transit accounts the form asks for (row 16 of TabellaContiUtili, row 10 of TabellaContiUtiliTransfersHq).
            Azienda.Sql(db, Conti, 350, "Transitorio patrimoniale", "Z.350", 52, "D.07", 2)
            Azienda.Sql(db, Conti, 360, "Transitorio economico", "Z.360", 52, "D.07", 1)
            Azienda.Sql(db, "insert into TabellaContiUtili (id, IDConto, Description) values (16, 350, @p0)", "Transitorio")
            Azienda.Sql(db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (10, 360, @p0)", "Transitorio")
            For Each conto In {410, 420, 430}
                Azienda.Sql(db, Conti, conto, "Cassa " & conto, "C.IV.2." & conto, 31, "C.IV.1", 3)
                Incasso(db, conto * 10 + 2, conto, 10000002, 2, If(conto = 420, 1002, 1001), If(conto = 420, 60000, 500), 500)
                Incasso(db, conto * 10 + 1, conto, 10000001, 1, 1001, 200, 200)
            Next
        End If
    End Sub

    ''' <summary>A receipt into a cash account on a project and site: the account in, the donors'
    ''' income out.</summary>
    Private Shared Sub Incasso(db As String, numero As Integer, conto As Integer, progetto As Integer, sede As Integer, valuta As Integer, importo As Decimal, euro As Decimal)
        Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, @p3, 0, 10000001, @p4, @p5, @p5, @p6, @p7, @p8, @p9, @p10, 0, 0)"
        Azienda.Sql(db, Riga, numero, New Date(2024, 5, 10), conto, 31, progetto, sede, valuta, importo, 0, euro, 0)
        Azienda.Sql(db, Riga, numero, New Date(2024, 5, 10), 250, 52, progetto, sede, valuta, 0, importo, 0, euro)
    End Sub

    ''' <summary>Does what the user closing an account does: opens the form from the menu, chooses the
    ''' account (its balances load, ticked), types the description and the registration date (Enter
    ''' sends the focus to Command1) and clicks the button; returns the messages shown.</summary>
    Private Function Chiudi(conto As Integer, bottone As String) As List(Of String)
        Clic(Apri("Avvio_contabilita"), "Button17")
        Assert.True(Azienda.Visibile("ChiusuraPatrimoniali"))
        Dim f = Azienda.Maschera("ChiusuraPatrimoniali")
        Scegli(f, "DataCombo2", conto)
        Assert.Equal(2, CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Count)
        Controllo(f, "Descrizione").Text = "Chiusura " & conto
        Controllo(f, "DataReg").Text = "31/12/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DataReg"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Return Clic(f, bottone)
    End Function

    ''' <summary>The number of transactions the closing posted, each checked to balance, and then the
    ''' account's euro balance as "currency:project:site:euro".</summary>
    Private Function Saldi(conto As Integer) As String
        Dim t = Azienda.Sql(Ditta.Db, "select numerotransazione, sum(eurodepositi - europrelievi), count(*) from partitadoppia where Description = @p0 group by numerotransazione", "Chiusura " & conto)
        Assert.All(t.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(0D, CDec(r(1))))
        Dim s = Azienda.Sql(Ditta.Db, "select idvaluta, idprogettorendiconto, idsedecompetenza, sum(eurodepositi - europrelievi) from partitadoppia where idconto = @p0 group by idvaluta, idprogettorendiconto, idsedecompetenza order by 1, 2, 3", conto)
        Return t.Rows.Count & " " & String.Join(" ", s.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1) & ":" & r(2) & ":" & CDec(r(3)).ToString("0")))
    End Function

    <Fact>
    Public Sub Command1ChiudeISaldiAllOngInSede()
        Dim messaggi = Chiudi(410, "Command1")
        Assert.Contains(messaggi, Function(m) m.StartsWith(CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRegTra"))))
        ' Two transactions a balance, through the transit account: the project's 500 goes to the NGO
        ' at Rome; the NGO's 200 stays where it was.
        Assert.Equal("4 1001:10000001:1:700 1001:10000002:2:0", Saldi(410))
    End Sub

    <Fact>
    Public Sub Command2PortaInEuroISaldiInValuta()
        Chiudi(420, "Command2")
        ' The shillings' 500 leaves its currency and enters in euro, on the same project and site.
        Assert.Equal("4 1001:10000001:1:200 1001:10000002:2:500 1002:10000002:2:0", Saldi(420))
    End Sub

    <Fact>
    Public Sub Command3ChiudeAllOngIProgettiNellaLoroSede()
        Chiudi(430, "Command3")
        ' Only the project's balance is closed, and the NGO takes it at Nairobi.
        Assert.Equal("2 1001:10000001:1:200 1001:10000001:2:500 1001:10000002:2:0", Saldi(430))
    End Sub
End Class
