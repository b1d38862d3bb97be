Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the journal correction form (M_Partitadoppia_errori), whose grid saves an
''' edited cell of a transaction's line at once (DataGrid2_CellEndEdit), and in the split of a
''' balance-sheet line across projects (M_Partitadoppia_RipartisciPatr).
''' </summary>
Public Class SvisteCorrezioneERipartizionePatrimonialeTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A reference typed with leading zeros is saved as typed, not as the number it reads
    ''' as ("007" was saved as "7").</summary>
    <Fact>
    Public Sub UnRiferimentoConZeriSiSalvaComeScritto()
        Assert.Equal("007", Correggi(721, "Ref_Nr", "007", "Ref_Nr"))
    End Sub

    ''' <summary>A number typed into the NrRes cell is saved to the line (the column's name was
    ''' matched with a trailing space, so the edit was never written).</summary>
    <Fact>
    Public Sub UnNrResSiSalva()
        Assert.Equal("12", Correggi(722, "NrRes", "12", "NrRes"))
    End Sub

    ''' <summary>Splitting a balance-sheet line of 100 on the credit side (RipartizioneSpese, Command5 >
    ''' M_Partitadoppia_RipartisciPatr): a credit of 150 typed in is put back to 100 and stays a
    ''' credit (the debit box was reset instead, which turned the line into a debit of 100).</summary>
    <Fact>
    Public Sub UnAvereTroppoGrandeTornaAllImporto()
        For Each riga In {New Object() {100, 100, 0}, New Object() {200, 0, 100}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (960, 1, @p0, @p0, @p1, 31, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1, 1)", New Date(2024, 5, 10), riga(0), riga(1), riga(2), "Deposito")
        Next
        Clic(Apri("Avvio_contabilita"), "Command2")
        Dim r = Azienda.Maschera("RipartizioneSpese")
        CType(Controllo(r, "Check1"), CheckBox).Checked = True
        Controllo(r, "Text1").Text = "960"
        Scegli(r, "DataCombo1", 1)
        Dim g = CType(Controllo(r, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CInt(x.Cells("idconto").Value) = 100).Cells(0)
        Clic(r, "Command5")
        Dim f = Azienda.Maschera("M_Partitadoppia_RipartisciPatr")
        Controllo(f, "AvereOrigine").Text = "150"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "AvereOrigine"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Assert.Equal("0,00 100,00", Controllo(f, "DareOrigine").Text & " " & Controllo(f, "AvereOrigine").Text)
    End Sub

    ''' <summary>Opens transaction n (a bank line of 100 and its counter-line) in the correction
    ''' form, types testo into the column of the bank line and gives back that line's campo.</summary>
    Private Function Correggi(n As Integer, colonna As String, testo As String, campo As String) As String
        For Each riga In {New Object() {100, 100, 0}, New Object() {110, 0, 100}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)",
                        n, New Date(2024, 3, 20), riga(0), riga(1), riga(2), "Giro banche")
        Next
        Dim elenco = Apri("correzione_contabilità")
        Controllo(elenco, "Text1").Text = CStr(n)
        Scegli(elenco, "DataCombo1", 1)
        Dim g1 = CType(Controllo(elenco, "DataGrid1"), DataGridView)
        g1.CurrentCell = g1.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("NumeroTransazione").Value) = n).Cells(0)
        Azienda.Evento(g1, "OnDoubleClick", EventArgs.Empty)
        Clic(elenco, "Command3")
        Dim f = Azienda.Maschera("M_Partitadoppia_errori")
        Dim g = CType(Controllo(f, "DataGrid2"), DataGridView)
        Dim banca = g.Rows.Cast(Of DataGridViewRow).Single(Function(r) CDec(r.Cells("euroDepositi").Value) = 100)
        g.CurrentCell = banca.Cells(colonna)
        g.BeginEdit(True)
        g.EditingControl.Text = testo
        g.EndEdit()
        Return CStr(Azienda.Sql(Ditta.Db, "select " & campo & " from partitadoppia where NumeroTransazione = @p0 and IdConto = 100", n).Rows(0)(0))
    End Function
End Class
