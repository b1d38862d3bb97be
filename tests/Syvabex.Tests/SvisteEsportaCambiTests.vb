Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips on a path of 005 only: the rate tables' text export of the Synchro menu
''' (Avvio_esporta).
''' </summary>
Public Class SvisteEsportaCambiTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>Synchro > export (Avvio_esporta, Command4) to a folder: the project rates, the direct
    ''' and the fixed rates are written one rate a line, fields and header joined by ";".</summary>
    <Fact>
    Public Sub ICambiEsportatiStannoSuUnaRigaCiascuno()
        Const Riga = "insert into {0} (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede, TassoCalcolato) values (1002, @p0, @p1, 130, 10000002, 2, 131)"
        For Each t In {"Cambi", "CambiDiretti", "CambiFissi"}
            Azienda.Sql(Ditta.Db, String.Format(Riga, t), New Date(2024, 3, 1), New Date(2024, 3, 31))
        Next
        Azienda.Sql(Ditta.Db, "update CambiFissi set IdValutaReport = 1001, Dividi = 1")
        Dim cartella = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Ditta.Db & "e")).FullName
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_esporta", True))
        Dim f = Azienda.Maschera("Avvio_esporta")
        CType(f.GetType().GetField("_FolderBrowserDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FolderBrowserDialog).SelectedPath = cartella
        Dim ok As New Timer With {.Interval = 300}
        AddHandler ok.Tick, Sub()
                                For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                    If d.Modal AndAlso d.AcceptButton IsNot Nothing AndAlso d.GetType().Name <> "MessageBoxForm" Then d.AcceptButton.PerformClick()
                                Next
                            End Sub
        ok.Start()
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command4").PerformClick())
        Finally
            ok.Dispose()
        End Try
        Const Testa = "IdValuta;Inizio;Fine;Tasso;idprogetto;idsede;TassoCalcolato"
        Const Cambio = "1002;01/03/2024;31/03/2024;130;10000002;2;131"
        Assert.Equal({Testa, Cambio}, File.ReadAllLines(Path.Combine(cartella, "Cambi.txt")))
        Assert.Equal({Testa, Cambio}, File.ReadAllLines(Path.Combine(cartella, "CambiDiretti.txt")))
        ' The fixed rates' table keeps its rates as decimal(18,6).
        Assert.Equal({Testa & ";IdValutaReport;Dividi", "1002;01/03/2024;31/03/2024;130,000000;10000002;2;131,000000;1001;True"}, File.ReadAllLines(Path.Combine(cartella, "CambiFissi.txt")))
    End Sub
End Class
