Imports Xunit

''' <summary>
''' Slips in the ledger exports (Per_excel_mastri), on the company of Contabilita, the
''' branch project 10000002 and a payee's 100 booked in December 2034 and reported in January 2035
''' and its 40 of June 2034.
''' </summary>
Public Class SvisteExcelMastriTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from contatti where IdContatto = 58").Rows.Count = 0 Then
            Azienda.Sql(ditta.Db, "insert into contatti (IdContatto, NomeSocietà) values (58, @p0)", "Fornitore 58")
            For Each r In {New Object() {5801, New Date(2034, 12, 20), New Date(2035, 1, 10), 100}, New Object() {5802, New Date(2034, 6, 1), New Date(2034, 6, 1), 40}}
                Azienda.Sql(ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, IdValuta, IdContatto, ImportoDepositi, ImportoPrelievi, DareRendiconto, AvereRendiconto) values (@p0, 2, @p1, @p2, 100, 10000002, 10000002, 1002, 58, @p3, 0, @p3, 0)", r(0), r(1), r(2), r(3))
            Next
        End If
    End Sub

    ''' <summary>Runs an export of 2035 with an empty first sheet and returns the amount of the first
    ''' row "From previous period" of DettaglioMovimentiPatr; then puts the globals back.</summary>
    Private Shared Function Riporto(esporta As String) As Double
        Dim nomi = {"VariabiliComuni.Id_Progetto", "VariabiliComuni.NomeContabilità", "ModuliUniversali.TblInput"}
        Dim prima = nomi.Select(Function(n) Azienda.Campo(n.Split("."c)(0), n.Split("."c)(1))).ToArray()
        Azienda.Chiama("GestisciExcel", "CreateExcel", "")
        Dim xl As Object = Azienda.Campo("GestisciExcel", "MyXl")
        Try
            xl.Application.Worksheets.Add().Name = "DettaglioMovimentiPatr"
            Azienda.Campo("VariabiliComuni", "Id_Progetto") = 10000002.0
            Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
            Azienda.Campo("ModuliUniversali", "TblInput") = "select * from partitadoppia where 1 = 0"
            Dim date20(19) As Date
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("Per_excel_mastri", esporta, "Foglio1", 0, 1, date20, New Date(2035, 1, 1), New Date(2035, 12, 31)))
            Dim foglio = xl.Application.Worksheets("DettaglioMovimentiPatr")
            Return CDbl(foglio.Cells(Enumerable.Range(9, 30).First(Function(r) CStr(foglio.Cells(r, 6).Value) = "From previous period"), 9).Value)
        Finally
            For i = 0 To nomi.Length - 1
                Azienda.Campo(nomi(i).Split("."c)(0), nomi(i).Split("."c)(1)) = prima(i)
            Next
            xl.Application.DisplayAlerts = False
            xl.Quit()
        End Try
    End Function

    ''' <summary>Crea_Excel_EEP: the carry-forward holds the 40 alone, as the 100 is listed in the
    ''' period (it held 140, counting the 100 twice).</summary>
    <Fact>
    Public Sub IlRiportoNonRipeteIMovimentiDelPeriodo()
        Assert.Equal(40.0, Riporto("Crea_Excel_EEP"))
    End Sub

    ''' <summary>Crea_Excel_Selezione, the payees' part of its second sheet: the same 40 (it held 140 as well).</summary>
    <Fact>
    Public Sub IlRiportoDeiContattiNonRipeteIMovimentiDelPeriodo()
        Assert.Equal(40.0, Riporto("Crea_Excel_Selezione"))
    End Sub
End Class
