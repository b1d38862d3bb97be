Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs of ValmeRio that stopped or came out wrong on a slip of the program's own code:
''' the rates of the import from another office, a payroll rule.
''' </summary>
Public Class SvisteImportaParzialeEBustaPagaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    Private Const Cambio = "insert into cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede) values (1002, @p0, @p1, @p2, 10000002, 2)"

    ''' <summary>The office's backup restored as this computer's synchro database (CogeDatiSynchro and
    ''' the computer's name), as Synchro > Avvio_importa leaves it before it opens ImportaParziale.</summary>
    Private Function Synchro() As String
        Dim sy = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Dim bak = "C:\coge\Backup\" & Ditta.Db & ".bak"
        Azienda.Sql(Ditta.Db, "delete from cambi")
        Azienda.Sql("master", "BACKUP DATABASE [" & Ditta.Db & "] TO DISK = N'" & bak & "'")
        Azienda.Sql("master", "RESTORE DATABASE [" & sy & "] FROM DISK = N'" & bak & "' WITH REPLACE")
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sy & ";"
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Return sy
    End Function

    ''' <summary>Import from an office (ImportaParziale), rates to euro's page: Button6 drops the rates
    ''' held for the project the office ticks (FieldPrev) before it brings the office's.</summary>
    <Fact>
    Public Sub ICambiInEuroDelProgettoSonoQuelliDellaSede()
        Dim sy = Synchro()
        Azienda.Sql(sy, "update progetti set IdWhat = 3, FieldPrev = 1 where ID = 10000002")
        Azienda.Sql(sy, Cambio, New Date(2024, 4, 1), New Date(2024, 4, 30), 150)
        Azienda.Sql(Ditta.Db, Cambio, New Date(2024, 3, 1), New Date(2024, 3, 31), 140)
        Dim f = Apri("ImportaParziale")
        Dim pagina = Controllo(f, "TabPage3")
        CType(pagina.Parent, TabControl).SelectedTab = CType(pagina, TabPage)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(pagina, "OnEnter", EventArgs.Empty))
        Clic(f, "Button6")
        Dim r = Azienda.Sql(Ditta.Db, "select Tasso from cambi where IdProgetto = 10000002")
        Assert.DoesNotContain(140, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub

    ''' <summary>Import from an office (ImportaParziale), first page: Button3 brings the fixed rates
    ''' and the rates to euro of the listed projects from the office, in place of those held.</summary>
    <Fact>
    Public Sub ICambiDellaSedeSonoImportati()
        Dim sy = Synchro()
        Azienda.Sql(sy, Cambio, New Date(2024, 4, 1), New Date(2024, 4, 30), 150)
        Azienda.Sql(Ditta.Db, Cambio, New Date(2024, 3, 1), New Date(2024, 3, 31), 140)
        Dim messaggi = Clic(Apri("ImportaParziale"), "Button3")
        Assert.Equal({"Load Exchange Rates ? ", "Done!!!!!"}, messaggi)
        Dim r = Azienda.Sql(Ditta.Db, "select Tasso from cambi where IdProgetto = 10000002")
        Assert.Equal({150}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub

    ''' <summary>Import from an office (ImportaParziale), fixed rates' page: ButtonRates drops the
    ''' fixed rates held for the project the office ticks (FieldPrev) and brings the office's for the
    ''' same month in their place.</summary>
    <Fact>
    Public Sub ICambiFissiDelProgettoSonoQuelliDellaSede()
        Const Fisso = "insert into CambiFissi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdValutaReport) values (1002, @p0, @p1, @p2, 10000002, 1001)"
        Dim sy = Synchro()
        Azienda.Sql(sy, "update progetti set IdWhat = 7, FieldPrev = 1 where ID = 10000002")
        Azienda.Sql(sy, Fisso, New Date(2024, 4, 1), New Date(2024, 4, 30), 150)
        Azienda.Sql(Ditta.Db, Fisso, New Date(2024, 4, 1), New Date(2024, 4, 30), 140)
        Dim f = Apri("ImportaParziale")
        Dim pagina = Controllo(f, "TabPage2")
        CType(pagina.Parent, TabControl).SelectedTab = CType(pagina, TabPage)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(pagina, "OnEnter", EventArgs.Empty))
        Clic(f, "ButtonRates")
        Dim r = Azienda.Sql(Ditta.Db, "select Tasso from CambiFissi where IdProgetto = 10000002")
        Assert.Equal({150}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub

    ''' <summary>Payroll rules (StrutturaBustaPaga, Personnel menu): a branch's rule with its title, a
    ''' charge account from its list and a debt account, saved with Command9, is stored.</summary>
    <Fact>
    Public Sub UnaRegolaDellaBustaPagaSiSalva()
        Const Conto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, @p3, 1)"
        Azienda.Sql(Ditta.Db, Conto, 700, "Stipendi", "B.9.700", 4)
        Azienda.Sql(Ditta.Db, Conto, 710, "Debiti verso il personale", "D.9.710", 2)
        ' Country 1 is the head office's: a branch's country after it.
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0), (@p1)", "Italia", "Kenya")
        Dim stato = CInt(Azienda.Sql(Ditta.Db, "select max(IdStato) from stati").Rows(0)(0))
        Azienda.Sql(Ditta.Db, "update elencosedi set IdStato = @p0 where Città = @p1", stato, "Nairobi")
        Dim f = Apri("StrutturaBustaPaga")
        Scegli(f, "DcStati", stato)
        Controllo(f, "Titolo").Text = "Stipendio"
        Scegli(f, "DcCombo0", 700)
        Scegli(f, "DcCombo1", 710)
        Clic(f, "Command9")
        Dim r = Azienda.Sql(Ditta.Db, "select IdContoD, IdContoA, IdStato from BustePagaStd2024 where Description = @p0", "Stipendio")
        Assert.Equal({700, 710, stato}, r.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) CInt(v)))
    End Sub
End Class
