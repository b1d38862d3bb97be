Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the balance attachments (ModuleBilancioAllegati) and in the SAL movements
''' form (MovimentiSAL).
''' </summary>
Public Class SvisteAllegatiBilancioEMovimentiSalTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Funds sheet of the balance (Excel_Fondi) with one project holding a transfer: the
    ''' project's block is closed with its total, though no other project follows.</summary>
    <Fact>
    Public Sub IlFoglioDeiFondiChiudeAncheLUltimoProgetto()
        Azienda.Sql(Ditta.Db, "IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'TmpBilancio') CREATE TABLE TmpBilancio (IDConto int NULL, IDgruppocoge int NULL, idprogettorendiconto int NULL, NomeConto nvarchar(100) NULL, ParzialeEuroConto decimal(18,2) NULL, AnnoPrecedente decimal(18,2) NULL)")
        Azienda.Sql(Ditta.Db, "delete from TmpBilancio")
        ' The transfers account 200 is linked to the group 52, which the sheet matches on idconto.
        Azienda.Sql(Ditta.Db, "insert into TmpBilancio (IDConto, IDgruppocoge, idprogettorendiconto, ParzialeEuroConto) values (52, 52, 10000002, 500)")
        ' The sheet is written from the donor balance form, which LoadForm lists as open.
        If Azienda.Campo("TreatForms", "L_Form") Is Nothing Then
            Azienda.Campo("TreatForms", "L_Form") = New String() {"PreparabilancioDonor"}
            Azienda.Campo("TreatForms", "I_load") = 0.0
        End If
        Dim campo = Azienda.Modulo("GestisciExcel").GetField("MyXl")
        Dim xl As Object = Activator.CreateInstance(campo.FieldType)
        xl.Workbooks.Add()
        campo.SetValue(Nothing, xl)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModuleBilancioAllegati", "Excel_Fondi", New Date(2024, 1, 1), New Date(2024, 12, 31)))
        ' Column G of each "Totale" row: the project's funds total, its total with income, the grand total.
        Dim totali = Enumerable.Range(1, 30).Where(Function(r) CStr(xl.Application.Cells(r, 2).Value) = "Totale  ").Select(Function(r) CStr(xl.Application.Cells(r, 7).Value))
        Assert.Equal({"500", "500", "500"}, totali)
    End Sub

    ''' <summary>SAL movements (MovimentiSAL) showing the local ledger partitadoppiaextra: ticking a
    ''' row of the detail list ticks that row of partitadoppiaextra.</summary>
    <Fact>
    Public Sub LaSpuntaSegnaLaRigaDellaContabilitaMostrata()
        Azienda.Sql(Ditta.Db, "insert into partitadoppiaextra (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DareRendiconto, AvereRendiconto, Description, IdSedeCompetenza, IdSedeAmm, Spunta) values (996, 1, @p0, @p0, 200, 52, 10000002, 10000002, 1001, 80, 0, 80, 0, 80, 0, @p1, 2, 2, 0)", New Date(2024, 3, 5), "Semi")
        Dim id = CInt(Azienda.Sql(Ditta.Db, "select IDTransazione from partitadoppiaextra where NumeroTransazione = 996").Rows(0)(0))
        Dim progetto = Azienda.Campo("VariabiliComuni", "Id_Progetto"), filtro = Azienda.Campo("VariabiliComuni", "Id_StringaFiltro")
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "partitadoppiaextra"
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
        Azienda.Campo("VariabiliComuni", "Id_StringaFiltro") = "where P.NumeroTransazione = 996"
        Try
            Dim f = Apri("MovimentiSAL")
            CType(Controllo(f, "Check5"), CheckBox).Checked = False
            Azienda.ModaliChiuse(Sub() f.GetType().GetMethod("Ridimensiona", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing))
            Dim griglia = CType(Controllo(f, "DataGrid1"), DataGridView)
            Dim colonna = griglia.Columns("Spunta").Index
            griglia.CurrentCell = griglia.Rows(0).Cells(colonna)
            Azienda.ModaliChiuse(Sub() Azienda.Evento(griglia, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(colonna, 0, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))))
        Finally
            Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = progetto
            Azienda.Campo("VariabiliComuni", "Id_StringaFiltro") = filtro
        End Try
        Assert.NotEqual(0, CInt(Azienda.Sql(Ditta.Db, "select Spunta from partitadoppiaextra where IDTransazione = @p0", id).Rows(0)(0)))
    End Sub
End Class
