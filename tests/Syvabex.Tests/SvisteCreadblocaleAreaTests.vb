Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Synchro jobs of 005 that stopped on a slip of the program's own code: the database of
''' a geographic area did not find the area's main office.
''' </summary>
Public Class SvisteCreadblocaleAreaTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>Synchro > export (Avvio_esporta) > area database (Command3 at the head office,
    ''' CreadblocaleArea): with the area's row picked, entering the build (Command1) finds the main
    ''' office the area form (AreeGeografiche) gave it.</summary>
    <Fact>
    Public Sub IlDatabaseDellAreaTrovaLaSuaSedePrincipale()
        Azienda.Sql(Ditta.Db, "insert into elencosedi (Città) values (@p0), (@p1)", "Roma", "Nairobi")
        Azienda.Sql(Ditta.Db, "insert into AreeGeografiche (IdAreaGeo, Descrizione, IdSedePrincipale, IdSede) values (1, @p0, 2, 2)", "Africa Est")
        ' The office of this database, as the login reads it (the head office).
        Azienda.Chiama("Identificasede", "IdSedeGlobal")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_esporta", True))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_esporta"), "Command3").PerformClick())
        Dim f = Azienda.Maschera("CreadblocaleArea")
        Dim griglia = Azienda.Controllo(Of DataGridView)(f, "DataGrid1")
        griglia.CurrentCell = griglia.Rows(0).Cells(1)
        Dim messaggi = Azienda.ModaliChiuse(Sub()
                                                Azienda.Evento(griglia, "OnClick", EventArgs.Empty)
                                                Azienda.Evento(Azienda.Controllo(Of Button)(f, "Command1"), "OnEnter", EventArgs.Empty)
                                            End Sub)
        Assert.Empty(messaggi)
        Assert.Equal(2.0, CDbl(Azienda.Campo("VariabiliComuni", "IdSedeAreaGeo")))
    End Sub
End Class
