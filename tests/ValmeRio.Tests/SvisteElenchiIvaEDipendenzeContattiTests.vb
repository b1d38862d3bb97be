Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the VAT lists (ElenchiIva) and in the contacts' branch links
''' (Elenco_DipendenzeContatti): the VAT journal's view NewLggIva that the login and the register
''' prints rebuild, and the delete of a contact's link after a row is picked.
''' </summary>
Public Class SvisteElenchiIvaEDipendenzeContattiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>An invoice of register 76 with two equal lines of 50 on the same group, rate and
    ''' description: the journal's view NewLggIva, as CreaRigheLggFatture builds it, holds both lines
    ''' (its UNION merged them into one, and 50 went missing from the journal).</summary>
    <Fact>
    Public Sub IlGiornaleIvaTieneDueRigheUguali()
        Azienda.Sql(Ditta.Db, "insert into IvaSezionale (id, idSede, descrizione, Liquidazione, Intra) values (76, 1, @p0, 1, 0)", "Acquisti 76")
        Azienda.Sql(Ditta.Db, "insert into IvaTrattamento (Sigla, Tipo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione) values ('76', 2, 22, @p0, 1, 100)", "Imponibile 76")
        Dim trattamento = CInt(Azienda.Sql(Ditta.Db, "select IdAutoNumber from IvaTrattamento where Sigla = '76'").Rows(0)(0))
        For i = 1 To 2
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdContatto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, SezIva, TipoIva, TraIva, Aliquota, NumeroFattura, DataFattura) values (7601, 1, @p0, @p0, 100, 31, 0, 10000001, 10000001, 1001, 50, 0, 50, 0, @p1, 76, 'A', @p2, 22, 7601, @p0)", New Date(2024, 5, 10), "Materiale", trattamento)
        Next
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ElenchiIva", "CreaRigheLggFatture", New Date(2024, 1, 1), New Date(2024, 12, 31), 0.0))
        Assert.Equal({50D, 50D}, Azienda.Sql(Ditta.Db, "select EuroDepositi from NewLggIva where NumeroTransazione = 7601").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))
    End Sub

    ''' <summary>The links' list: Mario has a link to Nairobi, Anna has none. Picking Mario's row,
    ''' then Anna's, and deleting keeps Mario's link (Anna's null link id left Mario's in place, and
    ''' the delete removed it).</summary>
    <Fact>
    Public Sub LaCancellazioneDopoUnContattoSenzaLegamiNonToccaIlLegamePrecedente()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdSede, IdStato, IdTipoAnagrafica) values (7601, @p0, 1, 1, 4), (7602, @p1, 1, 1, 4)", "Mario Dipendenze", "Anna Dipendenze")
        Azienda.Sql(Ditta.Db, "insert into contattisedi (IdContatto, IdSede) values (7601, 2)")
        Dim f = Apri("Elenco_DipendenzeContatti")
        Clic(f, "Command3")
        Dim g = CType(Controllo(f, "DataGrid2"), DataGridView)
        For Each nome In {"Mario Dipendenze", "Anna Dipendenze"}
            g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("nomesocietà").Value) = nome).Cells("nomesocietà")
            Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        Next
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then m.DialogResult = DialogResult.Yes : m.Close()
                               Next
                           End Sub
        t.Start()
        Try
            CType(Controllo(f, "Command1"), Button).PerformClick()
        Finally
            t.Dispose()
        End Try
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select count(*) from contattisedi where IdContatto = 7601").Rows(0)(0)))
    End Sub
End Class
