Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the debit notes (NoteDebitoProgetto, NoteDebitoProgettoCorreggi,
''' NoteDebitoTutte, NoteDiDebitoModifica), on the company of Contabilita with a forfait account of
''' the Kenya project and its counter-account.
''' </summary>
Public Class SvisteNoteDiDebitoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from conti where IdConto = 380").Rows.Count = 0 Then
            For Each conto In {New Object() {380, "Spese generali", 10000002}, New Object() {390, "Recupero spese", 10000001}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, @p3, 52, 'D.07', 2, 1)", conto(0), conto(1), "D.07.8" & CStr(conto(0)), conto(2))
            Next
        End If
    End Sub

    ''' <summary>A pending note of 80 on the forfait account, in the given currency, with the
    ''' given description, registered to the given transaction (0: pending).</summary>
    Private Sub Nota(valuta As Integer, descrizione As Object, Optional nota As Integer = 0, Optional transazione As Integer = 0)
        Azienda.Sql(Ditta.Db, "insert into NoteDiDebito (IDNota, IDConto, IDContoCp, DataTransazione, DataNotaDebito, EuroDepositi, Descrizione, Seleziona, IdNumeroTransazioneRegistrato, IdSedeRegistrato, idValuta, idgruppo, idgruppoCp, idProgetto, idProgettoCp) values (@p0, 380, 390, @p1, @p2, 80, @p3, 1, @p4, 1, @p5, 52, 52, 10000002, 10000001)", nota, New Date(2025, 6, 30), New Date(2025, 7, 15), descrizione, transazione, valuta)
    End Sub

    Private Function Importi(numero As Object) As String
        Dim t = Azienda.Sql(Ditta.Db, "select idconto, isnull(importodepositi, 0), isnull(importoprelievi, 0) from partitadoppia where numerotransazione = @p0 order by idconto", numero)
        Return String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & ":" & CDec(r(1)).ToString("0") & "-" & CDec(r(2)).ToString("0")))
    End Function

    ''' <summary>Issuing the project's debit note (NoteDebitoProgetto, Command2) for a note in
    ''' shillings posts the amount on both lines, 80 out of the counter-account and 80 into the
    ''' forfait account (the counter-account's line got no amount when the currency was not the
    ''' euro).</summary>
    <Fact>
    Public Sub LaNotaInAltraValutaPareggia()
        Nota(1002, "Quote forfait in scellini")
        Dim progetto = Azienda.Campo("VariabiliComuni", "Id_Progetto")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
        Try
            Dim f = Apri("NoteDebitoProgetto")
            Controllo(f, "DCInterim").Text = "30/06/2025"
            Dim emissione = Controllo(f, "DataEmissione")
            emissione.Text = "15/07/2025"
            Azienda.ModaliChiuse(Sub() Azienda.Evento(emissione, "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
            Clic(f, "Command2")
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = progetto
        End Try
        Dim numero = Azienda.Sql(Ditta.Db, "select IdNumeroTransazioneRegistrato from NoteDiDebito where Descrizione = @p0", "Quote forfait in scellini").Rows(0)(0)
        Assert.Equal("380:80-0 390:0-80", Importi(numero))
    End Sub

    ''' <summary>Saving again a note with no description (NoteDebitoProgettoCorreggi, Command2)
    ''' rebuilds its two lines (the empty description stopped the job after its lines were
    ''' deleted).</summary>
    <Fact>
    Public Sub LaNotaSenzaDescrizioneSiRiregistra()
        Nota(1001, DBNull.Value, 82, 605)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgettoRendiconto, IdValuta, EuroDepositi, EuroPrelievi) values (605, 1, @p0, @p1, 380, 10000002, 1001, 80, 0)", New Date(2025, 7, 15), New Date(2025, 6, 30))
        Azienda.Campo("VariabiliComuni", "N_transizione") = 605.0
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1.0
        Azienda.Campo("VariabiliComuni", "Id_Nota") = 82.0
        Dim progetto = Azienda.Campo("VariabiliComuni", "Id_Progetto")
        Try
            Dim f = Apri("NoteDebitoProgettoCorreggi")
            Controllo(f, "DataEmissione").Text = "15/07/2025"
            Clic(f, "Command2")
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = progetto
        End Try
        Assert.Equal("380:80-0 390:0-80", Importi(605))
    End Sub

    ''' <summary>Enter in the description (NoteDebitoTutte, Ref_Nr) with no note picked writes it
    ''' on no note (the update had no WHERE and rewrote every note's description).</summary>
    <Fact>
    Public Sub LaDescrizioneSenzaNotaSceltaNonSiScrive()
        Nota(1001, "Quote forfait", 81)
        Dim f = Apri("NoteDebitoTutte")
        Dim descrizione = Controllo(f, "Ref_Nr")
        descrizione.Text = "Nuova descrizione"
        Azienda.Evento(descrizione, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select count(*) from NoteDiDebito where Descrizione = @p0", "Nuova descrizione").Rows(0)(0)))
    End Sub

    ''' <summary>A note picked for correction (NoteDiDebitoModifica), then another whose posting
    ''' falls in the closed year: the correction button opens nothing (it opened the refused
    ''' note).</summary>
    <Fact>
    Public Sub LaNotaRifiutataNonSiApre()
        For Each n In {New Object() {73, 503, New Date(2024, 4, 1)}, New Object() {74, 504, New Date(2023, 6, 1)}}
            Azienda.Sql(Ditta.Db, "insert into NoteDiDebito (IDNota, IDConto, DataNotaDebito, IdNumeroTransazioneRegistrato, IdSedeRegistrato) values (@p0, 100, @p1, @p2, 1)", n(0), n(2), n(1))
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, DataReport, IdConto, EuroDepositi, EuroPrelievi, idprogettorendiconto, IdValuta, IdSede) values (@p0, @p1, @p1, 100, 50, 0, 10000001, 1001, 1)", n(1), n(2))
        Next
        Dim f = Apri("NoteDiDebitoModifica")
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        For Each numero In {73, 74}
            griglia.CurrentCell = griglia.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("IDNota").Value) = numero).Cells(0)
            Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnDoubleClick", EventArgs.Empty))
        Next
        Clic(f, "Command2")
        Assert.False(Azienda.Visibile("NoteDebitoProgettoCorreggi"))
    End Sub
End Class
