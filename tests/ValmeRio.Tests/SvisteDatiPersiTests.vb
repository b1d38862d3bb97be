Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips that lost or misplaced data: the purchase-procedure rules' delete, the
''' year-end closing's rounding differences and the correction of a posting without a project.
''' </summary>
Public Class SvisteDatiPersiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Assets > purchase procedures (CespitiTender): deleting the ONG rule "Gara" (picked
    ''' by double click, Command1 answered Yes) keeps the UE rule "(A) Affidamento diretto", whose
    ''' description sorts before '0' (every such rule was deleted too).</summary>
    <Fact>
    Public Sub CancellareUnaRegolaTieneQuelleDegliAltriFinanziatori()
        Azienda.Sql(Ditta.Db, "insert into CespitiTipoBene (ID, Descrizione) values (1, @p0)", "Attrezzature")
        Azienda.Sql(Ditta.Db, "insert into CespitiProceduraAcquisti (ID, Descrizione, Minimo, Massimo, Finanziatore, IdTipo) values (1, @p0, 0, 5000, 'UE', 1), (2, @p1, 5000, 40000, 'ONG', 1)", "(A) Affidamento diretto", "Gara")
        Dim f = Apri("CespitiTender")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim riga = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("id").Value) = 2)
        g.CurrentCell = riga.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
        IdPagamentoNulloTests.Si(Sub() CType(Controllo(f, "Command1"), Button).PerformClick())
        Assert.Equal({1}, Azienda.Sql(Ditta.Db, "select ID from CespitiProceduraAcquisti").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>Year-end closing (ChiusurPerFineEs), rounding differences (DGACommand91, its
    ''' question not answered No): 1000 KES in and out of Nairobi's bank, kept by the Nairobi office
    ''' for Roma, booked 8 and 7 euro, give a row administered by Nairobi with a balance of 1 (it
    ''' showed Roma and 0, as its balance looked for movements administered by Roma).</summary>
    <Fact>
    Public Sub LaDifferenzaDiArrotondamentoTieneLaSedeAmministrativa()
        For Each riga In {New Object() {1000, 0, 8, 0}, New Object() {0, 1000, 0, 7}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IDContatto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7201, 1, @p0, @p0, 110, 31, 72, 10000001, 10000002, 1002, @p1, @p2, @p3, @p4, @p5, 1, 2)", New Date(2024, 6, 3), riga(0), riga(1), riga(2), riga(3), "Cambio KES")
        Next
        Dim esercizio = Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio")
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio") = New Date(2024, 1, 1)
        Dim f = Apri("ChiusurPerFineEs")
        Try
            Controllo(f, "DataFine").Text = "31/12/2024"
            Clic(f, "DGACommand91")
        Finally
            Azienda.Campo("Funzioni_datadefinitiva", "Id_DataEsercizio") = esercizio
        End Try
        Dim g = CType(Controllo(f, "DataGridDif2"), DataGridView)
        Dim r = g.Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("IDConto").Value) = 110)
        Assert.Equal("Nairobi 1", r.Cells("Field").Value & " " & CDec(r.Cells("Saldo").Value).ToString("0"))
    End Sub

    ''' <summary>Correzione Contabilità of a posting whose lines have no project: the error form
    ''' (M_Partitadoppia_errori) opens (reading the NULL project as a number threw first).</summary>
    <Fact>
    Public Sub LaCorrezioneDiUnaRegistrazioneSenzaProgettoApreLaMascheraErrori()
        For Each riga In {New Object() {100, 50, 0}, New Object() {200, 0, 50}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (7202, 1, @p0, @p0, @p1, 31, 1001, @p2, @p3, @p2, @p3, @p4, 1, 1)", New Date(2024, 6, 4), riga(0), riga(1), riga(2), "Senza progetto")
        Next
        Azienda.Campo("VariabiliComuni", "N_transizione") = 7202.0
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Assert.True(Azienda.Visibile("M_Partitadoppia_errori"))
    End Sub
End Class
