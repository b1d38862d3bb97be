Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the exchange-rate forms: the import of the InforEuro sheet, the direct
''' rates by project, the application of the rates to a project's report, a project's rates
''' table and the query of the UN rates.
''' </summary>
Public Class SvisteMaschereCambiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The InforEuro import (Command1) with the currency column typed as a number but not
    ''' confirmed with Enter: a message, and March's stored KES rate is still there (it was deleted
    ''' before the sheet was read, and nothing was written in its place).</summary>
    <Fact>
    Public Sub UnaColonnaNonConfermataNonCancellaICambiDelPeriodo()
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, 125)", New Date(2024, 3, 1), New Date(2024, 3, 31))
        Dim f = Azienda.Maschera("CambInfoEuroImportaCsv")
        Controllo(f, "Inizio").Text = "01/03/2024"
        Controllo(f, "Fine").Text = "31/03/2024"
        Controllo(f, "CValuta").Text = "2"
        Controllo(f, "CTasso").Text = "Col3"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Command1"), "OnClick", EventArgs.Empty))
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select count(*) from CambiInfoEuro where IsoValuta = 'KES' and Inizio = @p0", New Date(2024, 3, 1)).Rows(0)(0)))
    End Sub

    ''' <summary>Direct Rates with the Nairobi project chosen once and two KES rates entered one
    ''' after the other (leaving the rate box saves each): both are stored under the project (the
    ''' second was stored under no project).</summary>
    <Fact>
    Public Sub IlSecondoCambioDirettoRestaDelProgetto()
        Azienda.Sql(Ditta.Db, "delete from CambiDiretti")
        Dim f = Apri("CambiDiretti")
        Scegli(f, "DcProgettoL2", 10000002)
        For Each mese In {3, 4}
            Scegli(f, "DCValute", 1002)
            Controllo(f, "Inizio").Text = New Date(2024, mese, 1).ToString("dd/MM/yyyy")
            Controllo(f, "Fine").Text = New Date(2024, mese, Date.DaysInMonth(2024, mese)).ToString("dd/MM/yyyy")
            Controllo(f, "Tasso").Text = "140"
            Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Tasso"), "OnLeave", EventArgs.Empty))
        Next
        Dim t = Azienda.Sql(Ditta.Db, "select IdProgetto from CambiDiretti order by Inizio")
        Assert.Equal({10000002, 10000002}, t.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    ''' <summary>Apply Rates to Report opened on the Nairobi project, whose rate kind (3) lets the
    ''' dates be chosen and whose saved choice is the summary date: only the summary-date box is
    ''' checked and the conversions go by the summary date (the report-date box was checked too and
    ''' DataRep forced to the report date).</summary>
    <Fact>
    Public Sub IlProgettoConLaDataDiRiepilogoLaTieneAllApertura()
        Dim prima = Azienda.Sql(Ditta.Db, "select IdWhat, UseDReport from progetti where ID = 10000002").Rows(0)
        Azienda.Sql(Ditta.Db, "update progetti set IdWhat = 3, UseDReport = 0 where ID = 10000002")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
        Try
            Dim f = Apri("CambiReportApplica")
            Assert.Equal({True, False}, {CType(Controllo(f, "Check50"), CheckBox).Checked, CType(Controllo(f, "Check51"), CheckBox).Checked})
            Assert.False(CBool(Azienda.Campo("VariabiliComuni", "DataRep")))
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
            Azienda.Sql(Ditta.Db, "update progetti set IdWhat = @p0, UseDReport = @p1 where ID = 10000002", prima(0), prima(1))
        End Try
    End Sub

    ''' <summary>A project's rates table (CambiTabella) on the Nairobi project with a KES rate for
    ''' March and one for April, the April row clicked and Delete (Command3) answered Yes: April's
    ''' rate is deleted and March's stays (the first row's rate was deleted instead).</summary>
    <Fact>
    Public Sub LaTabellaCambiCancellaLaRigaCliccata()
        Azienda.Sql(Ditta.Db, "delete from cambi where IdProgetto = 10000002")
        For Each mese In {3, 4}
            Azienda.Sql(Ditta.Db, "insert into cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede, TassoCalcolato) values (1002, @p0, @p1, @p2, 10000002, 2, 0)", New Date(2024, mese, 1), New Date(2024, mese, Date.DaysInMonth(2024, mese)), 130 + mese)
        Next
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
        Try
            Dim f = Apri("CambiTabella")
            Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
            g.CurrentCell = g.Rows(1).Cells(2)
            BudgetCambiTxtTests.Dialoghi(Sub() CType(Controllo(f, "Command3"), Button).PerformClick(), {}, DialogResult.Yes)
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
        End Try
        Assert.Equal({133.0}, Azienda.Sql(Ditta.Db, "select Tasso from cambi where IdProgetto = 10000002").Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(0))))
    End Sub

    ''' <summary>A project's rates table opened from the ONG project, Pozzi Kenya chosen in it, the
    ''' summary date picked, the document date unticked and the rates applied (Command1) with the
    ''' settings saved: Pozzi Kenya keeps those dates and ONG's stay as they were (they were saved
    ''' on ONG).</summary>
    <Fact>
    Public Sub LaTabellaCambiSalvaLeDateDelProgettoScelto()
        Dim prima = Azienda.Sql(Ditta.Db, "select ID, UseDDoc, UseDReport from progetti where ID in (10000001, 10000002)")
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000001.0
        Try
            Dim f = Apri("CambiTabella")
            Scegli(f, "DcProgettoL1", 10000002)
            CType(Controllo(f, "Option50"), RadioButton).Checked = True
            CType(Controllo(f, "Check2"), CheckBox).Checked = False
            BudgetCambiTxtTests.Dialoghi(Sub() CType(Controllo(f, "Command1"), Button).PerformClick(), {}, DialogResult.Yes, DialogResult.Yes)
            Dim t = Azienda.Sql(Ditta.Db, "select ID, UseDDoc, UseDReport from progetti where ID in (10000001, 10000002) order by ID")
            Assert.Equal({"10000001 True True", "10000002 False False"}, t.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0.0
            For Each r As DataRow In prima.Rows
                Azienda.Sql(Ditta.Db, "update progetti set UseDDoc = @p1, UseDReport = @p2 where ID = @p0", r(0), r(1), r(2))
            Next
        End Try
    End Sub

    ''' <summary>The UN rates' query (CambiUnInterroga) with KES chosen and the error check ticked,
    ''' KES having two rates from 1 March and USD a period overlapping its March: only the two KES
    ''' rows are listed (the USD overlap was listed too, whatever the currency chosen).</summary>
    <Fact>
    Public Sub IlControlloDeiCambiOnuTieneLaValutaScelta()
        Azienda.Sql(Ditta.Db, "delete from CambiUn")
        For Each r In {New Object() {"KES", 1, 31, 130}, New Object() {"KES", 1, 31, 131}, New Object() {"USD", 1, 31, 0.9}, New Object() {"USD", 15, 14, 0.91}}
            Azienda.Sql(Ditta.Db, "insert into CambiUn (IsoValuta, Inizio, Fine, Tasso) values (@p0, @p1, @p2, @p3)", r(0), New Date(2024, 3, CInt(r(1))), New Date(2024, If(CInt(r(1)) = 1, 3, 4), CInt(r(2))), r(3))
        Next
        Dim f = Apri("CambiUnInterroga")
        Scegli(f, "DCValute", "KES")
        Azienda.ModaliChiuse(Sub() CType(Controllo(f, "CheckErr"), CheckBox).Checked = True)
        Assert.Equal({"KES", "KES"}, CType(Controllo(f, "DataGrid1"), DataGridView).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("IsoValuta").Value)))
    End Sub

    ''' <summary>The InforEuro import of either form (Command1) for April, its sheet holding a row
    ''' with no ISO code before KES at 140,5: KES's April rate is stored as 140,5 (the import
    ''' stopped on the empty code, after April's stored rates had been deleted).</summary>
    <Theory>
    <InlineData("DiffCambiInfoEuroImportaCsv")>
    <InlineData("CambInfoEuroImportaCsv")>
    Public Sub UnaRigaSenzaCodiceNonFermaLImportazioneInforEuro(maschera As String)
        Dim f = FoglioDiAprile(maschera)
        Controllo(f, "CValuta").Text = "Col3"
        Controllo(f, "CTasso").Text = "Col4"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Command1"), "OnClick", EventArgs.Empty))
        Assert.Equal({140.5}, CambiKesDiAprile())
    End Sub

    ''' <summary>The InforEuro import by difference (DiffCambiInfoEuroImportaCsv, Command1) with the
    ''' currency column typed as a number but not confirmed with Enter: a message, and April's
    ''' stored KES rate is still there (it was deleted before the sheet was read, then the import
    ''' stopped on the unknown column).</summary>
    <Fact>
    Public Sub UnaColonnaNonConfermataNonCancellaICambiDellaDifferenza()
        Dim f = FoglioDiAprile("DiffCambiInfoEuroImportaCsv")
        Controllo(f, "CValuta").Text = "3"
        Controllo(f, "CTasso").Text = "Col4"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Command1"), "OnClick", EventArgs.Empty))
        Assert.Equal({125.0}, CambiKesDiAprile())
    End Sub

    ''' <summary>April's KES rate stored as 125 and the InforEuro sheet read into CoGeDatiTemp, a row
    ''' with no ISO code before KES at 140,5 (code in Col3, rate in Col4); returns the import form
    ''' named, with April as its period and the sheet in its grid.</summary>
    Private Function FoglioDiAprile(maschera As String) As Form
        Azienda.Sql(Ditta.Db, "delete from CambiInfoEuro where Inizio = @p0", New Date(2024, 4, 1))
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values ('KES', @p0, @p1, 125)", New Date(2024, 4, 1), New Date(2024, 4, 30))
        Try
            Azienda.Sql("CoGeDatiTemp", "delete from InforEuro")
        Catch ex As Exception
            ' No sheet was ever imported on this machine: the table is made as the import makes it.
            Azienda.Sql("CoGeDatiTemp", "create table InforEuro (Col1 varchar (255) NULL, Col2 varchar (255) NULL, Col3 varchar (255) NULL, Col4 varchar (255) NULL)")
        End Try
        Azienda.Sql("CoGeDatiTemp", "insert into InforEuro (Col1, Col2, Col3, Col4) values ('1', 'Ruritania', NULL, '3')")
        Azienda.Sql("CoGeDatiTemp", "insert into InforEuro (Col1, Col2, Col3, Col4) values ('2', 'Kenya', 'KES', '140,5')")
        Dim f = Azienda.Maschera(maschera)
        Controllo(f, "Inizio").Text = "01/04/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Fine"), "OnEnter", EventArgs.Empty))
        Return f
    End Function

    Private Function CambiKesDiAprile() As IEnumerable(Of Double)
        Return Azienda.Sql(Ditta.Db, "select Tasso from CambiInfoEuro where IsoValuta = 'KES' and Inizio = @p0", New Date(2024, 4, 1)).Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(0)))
    End Function
End Class
