Imports Xunit

''' <summary>
''' Slips in the ledger queries of Per_Excel_Conti, on the company of Contabilita with
''' entry 958 of 2039 on the accounts C.IV.1.1 (100) and D.07.1 (210).
''' </summary>
Public Class SvisteExcelContiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    Private Sub Movimento(conto As Integer, valuta As Integer, sede As Integer, euro As Decimal, data As Date)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi) values (958, @p0, @p1, @p1, @p2, 31, 10000001, 10000001, 1, 1, @p3, @p4, 0, @p4, 0)", sede, data, conto, valuta, euro)
    End Sub

    ''' <summary>Runs the query a ledger function builds for 2039 from account C.IV.1.1 of project
    ''' 10000001, with the currency and field office given and no grouping, then puts the globals
    ''' back and takes entry 958 away.</summary>
    Private Function Mastri(funzione As String, valuta As Double, sedeAmm As Double) As DataTable
        Dim nomi = {"ContoInizio", "ContoFine", "Id_Valuta", "Id_SedeAmm", "Id_sede", "Id_Progetto", "NomeContabilità", "RaggruppaProgetto", "RaggruppaSede", "RaggruppaSedeAmm", "RaggruppaValuta"}
        Dim valori = {"C.IV.1.1", "", valuta, sedeAmm, 0.0, 10000001.0, "Partitadoppia", False, False, False, False}
        Dim prima = nomi.Select(Function(n) Azienda.Campo("VariabiliComuni", n)).ToArray()
        Try
            For i = 0 To nomi.Length - 1
                Azienda.Campo("VariabiliComuni", nomi(i)) = valori(i)
            Next
            Return Azienda.Sql(Ditta.Db, CStr(Azienda.Chiama("Per_Excel_Conti", funzione, New Date(2039, 1, 1), New Date(2039, 1, 1), New Date(2039, 12, 31), False)))
        Finally
            For i = 0 To nomi.Length - 1
                Azienda.Campo("VariabiliComuni", nomi(i)) = prima(i)
            Next
            Azienda.Sql(Ditta.Db, "delete from partitadoppia where NumeroTransazione = 958 and DataTransazione > @p0", New Date(2038, 12, 31))
        End Try
    End Function

    ''' <summary>F_StrSaldiMastriBI for account C.IV.1.1 in KES at field office 1 totals only its
    ''' KES line: 10 (the account range and the currency never reached the query, and the office
    ''' alias in GROUP BY made it fail).</summary>
    <Fact>
    Public Sub ISaldiSonoDelContoEDellaValutaScelti()
        Movimento(100, 1002, 1, 10, New Date(2039, 3, 1))
        Movimento(100, 1001, 1, 20, New Date(2039, 3, 1))
        Movimento(210, 1002, 1, 40, New Date(2039, 3, 1))
        Dim r = Mastri("F_StrSaldiMastriBI", 1002, 1)
        Assert.Equal(10D, CDec(Assert.Single(r.Rows)("DareEuro")))
    End Sub

    ''' <summary>F_StrMastriBI lists a line of entry 958 at an office missing from the list
    ''' numbered 958 (the missing office made the number NULL).</summary>
    <Fact>
    Public Sub IMastriNumeranoLeRigheSenzaSede()
        Movimento(100, 1001, 99, 10, New Date(2039, 7, 1))
        Dim r = Mastri("F_StrMastriBI", 0, 0)
        Assert.Equal("958", CStr(Assert.Single(r.Rows)("NumeroTransazione")).Trim())
    End Sub
End Class
