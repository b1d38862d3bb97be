Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips of issue 78 in the yearly financial plan of project 10000001 (Gestione_PrevisionaleAnno):
''' the list of contribution types offered type 7 twice and never type 3, the carry-over from
''' earlier years summed the rows of every project, and a filter from the summary showed row 0
''' highlighted with the detail of the row that was current; and the payslip form's INPS base box
''' (Gestionebustepagadipendenti_14) threw when entered before the gross pay.
''' </summary>
Public Class SvisteIssue78hTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Private Shared ReadOnly ConBudget As New HashSet(Of String)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ' The project's budget table, named by its Description, as the budget menu makes it.
        If ConBudget.Add(ditta.Db) Then
            Azienda.Sql(ditta.Db, "update progetti set Description = @p0 where ID = 10000001", "BudgetProgetto")
            Azienda.Chiama("funzioniSynchroTabelleStandard", "CreaTabellaBudget", "BudgetProgetto")
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
    End Sub

    ''' <summary>The plan open with the rows saved by its own Save button: account 100 in 2024, one
    ''' row a description, with its January amount.</summary>
    Private Function Piano(ParamArray righe() As String) As Form
        Azienda.Sql(Ditta.Db, "delete from PrevisionaleAnno")
        Dim f = Apri("Gestione_PrevisionaleAnno")
        For Each r In righe
            Controllo(f, "anno").Text = "2024"
            Scegli(f, "DCBItem", 100)
            Controllo(f, "DCAttivita").Text = r.Split(":"c)(0)
            Controllo(f, "Mese0").Text = r.Split(":"c)(1)
            Clic(f, "Command5")
        Next
        Return f
    End Function

    ''' <summary>Double-clicks the plan's row n, as the user picks a row to change.</summary>
    Private Shared Sub Riga(f As Form, n As Integer)
        Dim g = CType(Controllo(f, "DataGridAtt"), DataGridView)
        g.CurrentCell = g.Rows(n).Cells("IdAutonumber")
        Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty)
    End Sub

    ''' <summary>Gestione_PrevisionaleAnno.3: the contribution types offered are 1, 2, 3 and 7 (type 3,
    ''' the one with a recovery account, was missing).</summary>
    <Fact>
    Public Sub IlPianoOffreIlTipoDiContributoTre()
        Azienda.Sql(Ditta.Db, "delete from tipocontributo")
        For Each t In {1, 2, 3, 5, 7}
            Azienda.Sql(Ditta.Db, "insert into tipocontributo (IdTipoContributo, TipoContributo) values (@p0, @p1)", t, "Tipo " & t)
        Next
        Dim f = Apri("Gestione_PrevisionaleAnno")
        Dim tipi = CType(CType(Controllo(f, "DCTipoContributo"), ComboBox).DataSource, DataTable)
        Assert.Equal({1, 2, 3, 7}, tipi.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("IdTipoContributo"))).OrderBy(Function(i) i))
    End Sub

    ''' <summary>Gestione_PrevisionaleAnno.6: another project's 2023 row on the same account, office
    ''' and currency is no carry-over of this project's 2024 row (it was shown as 500).</summary>
    <Fact>
    Public Sub IPrecedentiSonoSoloDelProgetto()
        Dim f = Piano("Pozzo:150")
        Azienda.Sql(Ditta.Db, "insert into PrevisionaleAnno (IdProposta, DescrizioneAttività, Anno, IdConto, IdValuta, idsedecompetenza, Mese1) select 10000002, @p0, 2023, IdConto, IdValuta, idsedecompetenza, 500 from PrevisionaleAnno where IdProposta = 10000001", "Altro")
        Riga(f, 0)
        Assert.Equal(0D, CDec(Controllo(f, "Precedente").Text))
    End Sub

    ''' <summary>Gestione_PrevisionaleAnno.3: a filter from the summary, with the second row current,
    ''' shows the first row's detail (it showed the second's under the first highlighted).</summary>
    <Fact>
    Public Sub IlFiltroMostraIlDettaglioDellaPrimaRiga()
        Dim f = Piano("Pozzo:150", "Scuola:250")
        Dim g = CType(Controllo(f, "DataGridAtt"), DataGridView)
        Dim prima = CStr(g.Rows(0).Cells("DescrizioneAttività").Value)
        Riga(f, 1)
        Azienda.Campo("Funzioni_leggi_conto_fornitori", "FiltroConto") = "x"
        CallByName(f, "DataGridFiltra", CallType.Method)
        Assert.Equal(prima, Controllo(f, "DCAttivita").Text)
    End Sub

    ''' <summary>Gestionebustepagadipendenti_14.eventi: entering the empty INPS base box before the
    ''' gross pay is typed leaves it empty (the conversion of the empty gross pay threw out of the
    ''' handler).</summary>
    <Fact>
    Public Sub LaBaseInpsVuotaSenzaLordoNonFermaLaBusta()
        Dim f = Azienda.Maschera("Gestionebustepagadipendenti_14")
        Controllo(f, "Emolumentolordo").Text = ""
        Controllo(f, "ImponibileInps").Text = ""
        Azienda.Evento(Controllo(f, "ImponibileInps"), "OnEnter", EventArgs.Empty)
        Assert.Equal("", Controllo(f, "ImponibileInps").Text)
    End Sub
End Class
