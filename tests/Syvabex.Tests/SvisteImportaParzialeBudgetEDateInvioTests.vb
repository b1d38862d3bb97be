Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in 005's own copy of the import from an office (ImportaParziale).
''' </summary>
Public Class SvisteImportaParzialeBudgetEDateInvioTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Shared Sub Esegui(f As Form, metodo As String)
        f.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
    End Sub

    ''' <summary>The budgets' grid (Ridimensiona) on a computer that has no work table
    ''' TempNomiBudget&lt;NomePc&gt; yet tells the user that its query failed, once.</summary>
    <Fact>
    Public Sub LaGrigliaDeiBudgetSenzaTabellaDiLavoroLoDiceUnaVolta()
        Dim f = Azienda.Maschera("ImportaParziale")
        Dim testi = Azienda.ModaliChiuse(Sub() Esegui(f, "Ridimensiona"))
        Assert.Single(testi)
    End Sub

    ''' <summary>The offices' send dates (AggornaDataSynchro) with the synchro database out of reach:
    ''' the error shows once and the job ends, instead of looping on the closed list of offices
    ''' (after 30 s an empty list is opened for it, so that the loop ends).</summary>
    <Fact>
    Public Sub LeDateDInvioSenzaDatabaseDiSynchroFinisconoAlPrimoErrore()
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=Manca" & Ditta.Db & ";"
        Dim f = Azienda.Maschera("ImportaParziale")
        Dim freno As New Timer With {.Interval = 30000}
        AddHandler freno.Tick, Sub()
                                   freno.Stop()
                                   CallByName(Azienda.Campo("ModuliUniversali", "rrcd0"), "Open", CallType.Method, "select * from elencosedi where idsede < 0", Azienda.Campo("ModuliUniversali", "cn"))
                               End Sub
        freno.Start()
        Dim testi = Azienda.ModaliChiuse(Sub() Esegui(f, "AggornaDataSynchro"))
        freno.Dispose()
        Assert.Single(testi)
    End Sub
End Class
