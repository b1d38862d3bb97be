Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs of ValmeRio that stopped or came out wrong on a slip of the program's own code (issue 40):
''' the rates of the import from another office.
''' </summary>
Public Class SvisteIssue40bTests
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
End Class
