Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips of 005's own code, seen through the forms as the user reaches them.
''' </summary>
Public Class SvisteCreadblocaleStatoTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Function Bilanci() As List(Of Integer)
        Return Azienda.Sql(Ditta.Db, "select Id from ElencoSediBilanci order by Id").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToList()
    End Function

    ''' <summary>Synchro > export (Avvio_esporta) > country database (Button1, CreadblocaleStato):
    ''' with an office of state 5 picked in the list, ticking Check2 puts every office of that
    ''' state in the financial-statement list once, and unticking it takes them out again, leaving
    ''' the offices of other states.</summary>
    <Fact>
    Public Sub IlFlagBilanciAggiungeEToglieLeSediDelloStato()
        Azienda.Sql(Ditta.Db, "insert into elencosedi (Città, IdStato) values (@p0, 5), (@p1, 5), (@p2, 6)", "Nairobi", "Mombasa", "Kampala")
        Dim sede = Function(citta As String) CInt(Azienda.Sql(Ditta.Db, "select IdSede from elencosedi where Città = @p0", citta).Rows(0)(0))
        Dim nairobi = sede("Nairobi"), mombasa = sede("Mombasa"), kampala = sede("Kampala")
        ' Nairobi is already listed, as is Kampala of the other state.
        Azienda.Sql(Ditta.Db, "insert into ElencoSediBilanci (Id, Flag) values (@p0, 1), (@p1, 1)", nairobi, kampala)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_esporta", True))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_esporta"), "Button1").PerformClick())
        Dim f = Azienda.Maschera("CreadblocaleStato")
        Dim griglia = Azienda.Controllo(Of DataGridView)(f, "DataGrid1")
        griglia.CurrentCell = griglia.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells(0).Value) = mombasa).Cells(1)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnClick", EventArgs.Empty))
        Dim spunta = Azienda.Controllo(Of CheckBox)(f, "Check2")
        spunta.CheckState = CheckState.Unchecked
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Evento(spunta, "OnClick", EventArgs.Empty)))
        Assert.Equal({nairobi, mombasa, kampala}.OrderBy(Function(i) i).ToList(), Bilanci())
        Assert.Empty(Azienda.ModaliChiuse(Sub() Azienda.Evento(spunta, "OnClick", EventArgs.Empty)))
        Assert.Equal({kampala}.ToList(), Bilanci())
    End Sub
End Class
