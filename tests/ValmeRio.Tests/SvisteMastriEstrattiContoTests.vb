Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the ledger screens: the ledgers to Excel (PreparaMastriBI), on a transfer
''' from Roma's bank to Nairobi's, and the statements (PreparaEstratticonti) saving their dates.
''' </summary>
Public Class SvisteMastriEstrattiContoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The ledgers form opened on the company's books, with a transfer of 200 between the two
    ''' banks (C.IV.1.1 and C.IV.1.2).</summary>
    Private Function Mastri() As Form
        If Azienda.Sql(Ditta.Db, "select * from partitadoppia where NumeroTransazione = 6001").Rows.Count = 0 Then
            For Each conto In {100, 110}
                Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (6001, 1, @p0, @p0, @p1, 31, 10000001, 10000001, 1001, @p2, @p3, @p2, @p3, @p4, 1, 1)", New Date(2024, 3, 5), conto, If(conto = 100, 0, 200), If(conto = 100, 200, 0), "Giroconto")
            Next
        End If
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Return Apri("PreparaMastriBI")
    End Function

    ''' <summary>An end account picked in the second list ends the range there (the late-bound .text
    ''' on the list's value failed under Resume Next, and the range stayed on the start account).</summary>
    <Fact>
    Public Sub IlContoFinaleSceltoChiudeLIntervallo()
        Dim f = Mastri()
        Scegli(f, "DataCombo1", "C.IV.1.1")
        Scegli(f, "DataCombo2", "C.IV.1.2")
        Assert.StartsWith("C.IV.1.2", CStr(Azienda.Campo("VariabiliComuni", "ContoFine")))
    End Sub

    ''' <summary>The balances (Command1) with an end date that is no date say the date is wrong and
    ''' stop (CDate threw out of the button after the message).</summary>
    <Fact>
    Public Sub UnaDataFinaleSbagliataSiSegnalaNeiSaldi()
        Dim f = Mastri()
        Scegli(f, "DataCombo1", "C.IV.1.1")
        Controllo(f, "DataFine").Text = "31/13/2024"
        Assert.Equal({CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate"))}, Clic(f, "Command1"))
    End Sub

    ''' <summary>Statements: once the form is open, a print button (Command4) saves its dates in
    ''' DateBilancio (the recordset Load read the counter with stayed open, and reopening it threw).</summary>
    <Fact>
    Public Sub GliEstrattiContoSalvanoLeDate()
        If Azienda.Sql(Ditta.Db, "select * from contatorepd").Rows.Count = 0 Then Azienda.Sql(Ditta.Db, "insert into contatorepd (Contatore, iddate) values (0, @p0)", New Date(2023, 12, 31))
        Dim f = Apri("PreparaEstratticonti")
        Controllo(f, "DataInizio1").Text = "01/01/2024"
        Controllo(f, "DataFine").Text = "30/06/2024"
        Azienda.Evento(Controllo(f, "DataFine"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Clic(f, "Command4")
        Assert.Equal(New Date(2024, 6, 30), CDate(Azienda.Sql(Ditta.Db, "select DataFine from DateBilancio").Rows(0)(0)))
    End Sub
End Class
