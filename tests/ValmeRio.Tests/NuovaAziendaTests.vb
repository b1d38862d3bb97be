Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' A new company as run.sh makes "Azienda Demo": the tables of Sp_CreaTabelle, then the settings
''' rows of Files\Azienda.sql's own block.
''' </summary>
Public Class AziendaNuova
    Inherits Azienda

    Public Sub New()
        Dim testo = File.ReadAllText("C:/coge/Files/Azienda.sql")
        Dim inizio = testo.IndexOf("-- A new company's settings rows")
        Dim blocco = testo.Substring(inizio, testo.IndexOf("-- End of the new company's settings rows") - inizio)
        For Each lotto In Text.RegularExpressions.Regex.Split(blocco, "^GO\s*$", Text.RegularExpressions.RegexOptions.Multiline)
            If lotto.Trim() <> "" Then Sql(Db, lotto)
        Next
    End Sub
End Class

''' <summary>The settings a new company's user sets before the first closing, and the start's update
''' of a new company.</summary>
Public Class NuovaAziendaTests
    Implements IClassFixture(Of AziendaNuova), IDisposable

    Private ReadOnly Ditta As AziendaNuova

    Public Sub New(ditta As AziendaNuova)
        Me.Ditta = ditta
        Azienda.Campo("ApriDbSede", "NomeUserNpw") = ""
        Azienda.Campo("ApriDbSede", "NomePc") = Environment.MachineName.Split("."c)(0)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ApriDbSede", "Apri_Sede", ditta.Id))
        Azienda.Chiama("Identificasede", "IdSedeGlobal")
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Shared Function Apri(nome As String) As Form
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", nome, True))
        Return Azienda.Maschera(nome)
    End Function

    ''' <summary>Clicks a button as the user does, its tab pages brought forward first.</summary>
    Private Shared Function Clic(f As Form, bottone As String) As List(Of String)
        Dim b = f.Controls.Find(bottone, True)(0)
        Dim c = b.Parent
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
        Return Azienda.ModaliChiuse(Sub() CType(b, Button).PerformClick())
    End Function

    ''' <summary>Conti G/C (SitgenCaDC, from the year-end closings) lists row 10, the economic transit
    ''' account; the user picks an economic account for it and saves; then the closing of the head
    ''' office's balances, which refuses to open without it, opens.</summary>
    <Fact>
    Public Sub IlContoTransitorioEconomicoScelto_ApreLaChiusura()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro) values (360, @p0, 'Z.360', 10000001, 1), (350, @p1, 'Z.350', 10000001, 2)", "Transitorio economico", "Transitorio patrimoniale")
        ' The patrimonial transit account, which TortaRel's Avvio_Sitgen sets.
        Azienda.Sql(Ditta.Db, "update TabellaContiUtili set IDConto = 350 where ID = 16")
        Clic(Apri("ChiusurPerFineEs"), "Button38")
        Dim f = Azienda.Maschera("SitgenCaDC")
        Assert.True(Azienda.Visibile("SitgenCaDC"))
        Dim griglia = CType(f.Controls.Find("DataGrid2", True)(0), DataGridView)
        Dim riga = griglia.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells("ID").Value) = 10)
        griglia.CurrentCell = riga.Cells(1)
        Azienda.Evento(griglia, "OnDoubleClick", EventArgs.Empty)
        Dim conto = CType(f.Controls.Find("DCBItem1", True)(0), ComboBox)
        conto.SelectedValue = 360
        Azienda.Evento(conto, "OnSelectionChangeCommitted", EventArgs.Empty)
        Clic(f, "Command8")
        Assert.Equal(360, CInt(Azienda.Sql(Ditta.Db, "select IDConto from TabellaContiUtiliTransfersHq where id = 10").Rows(0)(0)))
        Dim messaggi = Clic(Apri("Avvio_contabilita"), "Button12")
        Assert.DoesNotContain(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WarnTransitorioEco")), messaggi)
        Assert.True(Azienda.Visibile("ChiusuraPatrimonialiSedeAuto"))
    End Sub

    ''' <summary>The start's update (Avvio runs UpdateTables) makes the table of the year's closing
    ''' date, which F_DataChiusuraEsercizio then fills from the balance date.</summary>
    <Fact>
    Public Sub LAvvioCreaLaDataDiChiusuraDellEsercizio()
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModUpdateDb", "UpdateTables"))
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataBilancio") = New Date(2023, 12, 31)
        Assert.Equal(New Date(2023, 12, 31), CDate(Azienda.Chiama("Funzioni_datadefinitiva", "F_DataChiusuraEsercizio")))
        Assert.Equal(New Date(2023, 12, 31), CDate(Azienda.Sql(Ditta.Db, "select DataFine from BilancioDataInChiusura where Id = 1").Rows(0)(0)))
    End Sub
End Class
