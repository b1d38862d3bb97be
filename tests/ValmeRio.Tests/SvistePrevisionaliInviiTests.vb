Imports Xunit

''' <summary>
''' Slips in the planned transfers of the forecast exports (PerExcel_Previsionali), on
''' the company of Contabilita: project 10000002 reports in Euro (1001), KES is 1002.
''' </summary>
Public Class SvistePrevisionaliInviiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Runs an export of the office 7 transfers of project 10000002 for a year onto row
    ''' 20 of a new sheet and gives the planned figure of months 1 and 3 (columns 9 and 19).</summary>
    Private Function Invii(metodo As String, anno As Integer) As Double()
        Dim prima = {Azienda.Campo("PerExcel_Previsionali", "Rig"), Azienda.Campo("PerExcel_Previsionali", "Col")}
        Azienda.Chiama("GestisciExcel", "CreateExcel", "")
        Dim xl As Object = Azienda.Campo("GestisciExcel", "MyXl")
        Try
            Azienda.Campo("PerExcel_Previsionali", "Rig") = 20.0
            Azienda.Campo("PerExcel_Previsionali", "Col") = 9.0
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("PerExcel_Previsionali", metodo, 7.0, 10000002.0, anno))
            Return {CDbl(xl.Application.Cells.Item(20, 9).Value), CDbl(xl.Application.Cells.Item(20, 19).Value)}
        Finally
            Azienda.Campo("PerExcel_Previsionali", "Rig") = prima(0)
            Azienda.Campo("PerExcel_Previsionali", "Col") = prima(1)
            xl.Application.DisplayAlerts = False
            xl.Quit()
        End Try
    End Function

    Private Sub Trasferimento(anno As Integer, valuta As Integer, tasso As Decimal, mese1 As Decimal, mese3 As Decimal)
        Azienda.Sql(Ditta.Db, "insert into ProgettiTransfers (IdProgetto, Anno, IdValuta, IdSedeInvio, Tasso, Mese1, Mese3) values (10000002, @p0, @p1, 7, @p2, @p3, @p4)", anno, valuta, tasso, mese1, mese3)
    End Sub

    ''' <summary>ExpInviiPrevE: 100 planned in Euro at rate 1 and 100 in KES at rate 2 give 150
    ''' for January (only the first currency's row was read).</summary>
    <Fact>
    Public Sub GliInviiPrevistiSommanoOgniValuta()
        Trasferimento(2041, 1001, 1, 100, 0)
        Trasferimento(2041, 1002, 2, 100, 0)
        Assert.Equal(150.0, Invii("ExpInviiPrevE", 2041)(0))
    End Sub

    ''' <summary>ExpInviiPrev: a KES plan with 10 in January, none in February and 30 in March
    ''' writes March at three times January (the empty February aborted the export).</summary>
    <Fact>
    Public Sub UnMeseVuotoInValutaNonFermaGliInvii()
        Trasferimento(2042, 1002, 1, 10, 30)
        Dim m = Invii("ExpInviiPrev", 2042)
        Assert.True(m(0) > 0)
        Assert.Equal(3 * m(0), m(1), 6)
    End Sub
End Class
