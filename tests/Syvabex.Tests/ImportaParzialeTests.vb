Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The partial import ImportaParziale, opened by name as 005's import menu (Avvio_importa's
''' Command9) opens it once the branch's backup is restored.
''' </summary>
Public Class ImportaParzialeTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>The form holds the import buttons its code handles; ticking "Project Dates - Loco
    ''' prevails" (CheckBox1) saves the branch's preference in ProgettiPrevalenza.</summary>
    <Fact>
    Public Sub LaMascheraHaIPulsantiESalvaLaPrevalenzaDelLoco()
        ' The branch id Avvio_importa reads from the restored database's sede.
        Azienda.Campo("Variabili", "IdSource") = 2
        ' Looked at before it shows: without its controls the Shown handler never returns.
        Dim f = Azienda.Maschera("ImportaParziale")
        For Each p In {"Command10", "Command11", "Command1", "Command2", "Command9", "Button1", "Button2", "Button3", "ButtonKind", "Button5", "ButtonRates", "Button6", "Button7"}
            Assert.True(f.Controls.Find(p, True).Length = 1, p)
        Next
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaParziale", True))
        Assert.True(Azienda.Visibile("ImportaParziale"))
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of CheckBox)(f, "CheckBox1"), "OnClick", EventArgs.Empty))
        Dim righe = Azienda.Sql(Ditta.Db, "select idSede, PrevaleLoco from ProgettiPrevalenza")
        Assert.Equal(1, righe.Rows.Count)
        Assert.Equal(2, CInt(righe.Rows(0)("idSede")))
        Assert.True(CBool(righe.Rows(0)("PrevaleLoco")))
    End Sub
End Class
