Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The 007 forms that 005's own menus open by name, reached from Syvabex's main menu Avvio_1 as a
''' user reaches them (TreatForms shows the company chooser for a name that is no form of the
''' program).
''' </summary>
Public Class MaschereDeiMenuTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>Clicks a form's button as the user does, first bringing forward the tab page it is
    ''' on.</summary>
    Private Shared Function Clic(maschera As String, pulsante As String) As List(Of String)
        Dim b = Azienda.Controllo(Of Button)(Azienda.Maschera(maschera), pulsante)
        Dim pagina = TryCast(b.Parent, TabPage)
        If pagina IsNot Nothing Then CType(pagina.Parent, TabControl).SelectedTab = pagina
        Return Azienda.ModaliChiuse(Sub() b.PerformClick())
    End Function

    ''' <summary>Picks a list's entry by its value, as the user's choice commits it.</summary>
    Private Shared Sub Scegli(f As Form, lista As String, valore As Integer)
        Dim combo = Azienda.Controllo(Of ComboBox)(f, lista)
        combo.SelectedValue = valore
        Azienda.Evento(combo, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>Avvio_1's budgets button (Command3) opens the budget menu Avvio_budget.</summary>
    <Fact>
    Public Sub IlPulsanteBudgetApreIlMenuDeiBudget()
        Clic("Avvio_1", "Command3")
        Assert.True(Azienda.Visibile("Avvio_budget"))
        Assert.False(Azienda.Visibile("Avvio_Azienda"))
    End Sub

    ''' <summary>Basic tables, then the debtors/creditors button (Command8) opens the contact form
    ''' empty; a company typed with its office, country, town and type, saved with SAVE, lands in
    ''' contatti with a badge made of its type and office.</summary>
    <Fact>
    Public Sub IlPulsanteContattiApreLAnagraficaESalvaUnContatto()
        Azienda.Sql(Ditta.Db, "insert into elencosedi (Città) values (@p0)", "Roma")
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Italia")
        Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe) values (2, @p0)", "Fornitori")
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
        Clic("Avvio_1", "Command1")
        Clic("Avvio_anagrafica", "Command8")
        Assert.True(Azienda.Visibile("anagrafica"))
        Dim f = Azienda.Maschera("anagrafica")
        Azienda.Controllo(Of TextBox)(f, "Nomesocietà").Text = "Cartoleria Verdi"
        Scegli(f, "DataSede", 1)
        Scegli(f, "DataCombo2", 1)
        Azienda.Controllo(Of ComboBox)(f, "DataCombo1").Text = "Roma"
        Scegli(f, "DataTipoAnagr", 2)
        Dim messaggi = Clic("anagrafica", "Command9")
        Dim righe = Azienda.Sql(Ditta.Db, "select NomeSocietà, IdSede, IdStato, IdTipoAnagrafica, Città, Badge from contatti")
        Assert.Empty(messaggi)
        Assert.Equal(1, righe.Rows.Count)
        Assert.Equal({"Cartoleria Verdi", "1", "1", "2", "Roma", "Fo0100001"}, righe.Rows(0).ItemArray.Select(Function(v) CStr(v)).ToArray())
    End Sub

    ''' <summary>Avvio_1's payments schedule button (Command16) opens Avvio_Scadenziario, whose
    ''' Payment List button (Command16) opens PagamentiEmissione3 for a user allowed to issue
    ''' payments.</summary>
    <Fact>
    Public Sub LoScadenziarioApreLaListaDeiPagamenti()
        Azienda.Campo("AbilitazioneUtente", "AB_EmettiPagamenti") = True
        Clic("Avvio_1", "Command16")
        Assert.True(Azienda.Visibile("Avvio_Scadenziario"))
        Clic("Avvio_Scadenziario", "Command16")
        Assert.True(Azienda.Visibile("PagamentiEmissione3"))
        Assert.False(Azienda.Visibile("Avvio_Scadenziario"))
    End Sub
End Class
