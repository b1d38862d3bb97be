Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the movements' list of the books (MovimentiFiltri_Pd): the error checks'
''' list, a reference typed in the list, the AICS list of an account in two areas.
''' </summary>
Public Class SvisteMovimentiFiltriPdTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    Private Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 31, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)"

    ''' <summary>The list of the books for July 2025, as Command2 loads it.</summary>
    Private Shared Function Elenco() As Form
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 0.0
        Azienda.Campo("VariabiliComuni", "Id_conto") = 0.0
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
        Dim f = Apri("MovimentiFiltri_Pd")
        Controllo(f, "DataInizio").Text = "01/07/2025"
        Controllo(f, "DataFine").Text = "31/07/2025"
        Return f
    End Function

    Private Shared Function Righe(f As Form, griglia As String, descrizione As String) As List(Of DataGridViewRow)
        Return CType(Controllo(f, griglia), DataGridView).Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso CStr(r.Cells("Description").Value) = descrizione).ToList()
    End Function

    ''' <summary>The error check "unbalanced transactions" (CheckErr1), with the badges' names
    ''' (CheckBox1) unticked, lists a transaction whose only line is a deposit (the query named the
    ''' badge's contact C1, which it joins only for CheckBox1 or the partners, and loaded
    ''' nothing).</summary>
    <Fact>
    Public Sub IlControlloErroriElencaLaTransazioneSbilanciata()
        Azienda.Sql(Ditta.Db, Riga, 5401, New Date(2025, 7, 3), 100, 80, 0, "Sbilanciata")
        Dim f = Elenco()
        CType(Controllo(f, "CheckBox1"), CheckBox).Checked = False
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "CheckErr1"), "OnClick", EventArgs.Empty))
        Assert.Single(Righe(f, "DataGrid1", "Sbilanciata"))
    End Sub

    ''' <summary>A reference typed as "0042" in the list is stored as typed (it went through a
    ''' Double and was stored as "42").</summary>
    <Fact>
    Public Sub IlRiferimentoSiSalvaComeScritto()
        Azienda.Sql(Ditta.Db, Riga, 5402, New Date(2025, 7, 4), 100, 60, 0, "Riferimento")
        Azienda.Sql(Ditta.Db, Riga, 5402, New Date(2025, 7, 4), 110, 0, 60, "Riferimento")
        Dim f = Elenco()
        Clic(f, "Command2")
        Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim r = Righe(f, "DataGrid1", "Riferimento").First()
        griglia.CurrentCell = r.Cells("Ref_Nr")
        r.Cells("Ref_Nr").Value = "0042"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnCellEndEdit", New DataGridViewCellEventArgs(griglia.CurrentCell.ColumnIndex, r.Index)))
        Assert.Equal("0042", CStr(Azienda.Sql(Ditta.Db, "select Ref_Nr from partitadoppia where IdTransazione = @p0", r.Cells("IdTransazione").Value).Rows(0)(0)))
    End Sub

    ''' <summary>The AICS list with no area chosen shows once a line whose account stands in two
    ''' balance areas (the join gave it once a area, and the totals twice).</summary>
    <Fact>
    Public Sub LaListaAicsMostraUnaVoltaIlContoInDueAree()
        Azienda.Sql(Ditta.Db, "insert into AreaBilOng (IdConto, IdAreaBil) values (100, 1), (100, 2), (110, 1)")
        Azienda.Sql(Ditta.Db, Riga, 5403, New Date(2025, 7, 5), 100, 70, 0, "Due aree")
        Azienda.Sql(Ditta.Db, Riga, 5403, New Date(2025, 7, 5), 110, 0, 70, "Due aree")
        Dim f = Elenco()
        CType(Controllo(f, "CheckAICS"), CheckBox).Checked = True
        Clic(f, "Command2")
        Assert.Equal(2, Righe(f, "DataGridAICS", "Due aree").Count)
    End Sub
End Class
