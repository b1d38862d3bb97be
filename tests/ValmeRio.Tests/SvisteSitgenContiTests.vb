Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the Sitgen forms that give an account to a fixed row of
''' TabellaContiUtiliTransfersHq: a row double-clicked, an account picked, Command8 saves.
''' </summary>
Public Class SvisteSitgenContiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The form shown, with the grid row of the given ID double-clicked.</summary>
    Private Shared Function Riga(nome As String, id As Integer) As Form
        Dim f = Azienda.Maschera(nome)
        Azienda.ModaliChiuse(Sub() f.Show())
        Dim g = CType(Controllo(f, "DataGrid2"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("ID").Value) = id).Cells(1)
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Return f
    End Function

    ''' <summary>SitgenTabFOng lists the rows 7, 28 and 32 of TabellaContiUtiliTransfersHq; the account
    ''' picked for row 7 is saved there, where the grid and the transfers read it (it was written to
    ''' TabellaContiUtili).</summary>
    <Fact>
    Public Sub IlContoDeiFondiAiProgettiSiSalvaNellaSuaTabella()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (260, @p0, 'D.07.60', 'D.07.60', 10000001, 52, 'D.07', 2, 1)", "Prestiti nuovi")
        Dim f = Riga("SitgenTabFOng", 7)
        Scegli(f, "DCBItem1", 260)
        Assert.Empty(Clic(f, "Command8"))
        Assert.Equal(260, CInt(Azienda.Sql(Ditta.Db, "select IDConto from TabellaContiUtiliTransfersHq where id = 7").Rows(0)(0)))
    End Sub

    ''' <summary>SitgenCaDC: after a row with an account, a row with none is double-clicked and saved;
    ''' it gets no account (the first row's account was kept and written into it).</summary>
    <Fact>
    Public Sub UnaRigaSenzaContoNonPrendeQuelloDellaRigaPrecedente()
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtiliTransfersHq where id in (5, 10)")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (5, 200, @p0), (10, NULL, @p1)", "Con conto", "Senza conto")
        Dim f = Riga("SitgenCaDC", 5)
        Dim g = CType(Controllo(f, "DataGrid2"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("ID").Value) = 10).Cells(1)
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Clic(f, "Command8")
        Assert.NotEqual(200, CInt(Azienda.Sql(Ditta.Db, "select isnull(IDConto, 0) from TabellaContiUtiliTransfersHq where id = 10").Rows(0)(0)))
    End Sub
End Class
