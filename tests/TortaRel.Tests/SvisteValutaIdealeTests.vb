Imports Xunit

''' <summary>
''' Slips in the currency helpers of 002 (ValutaIdeale), through the module's own code on a company
''' with the tables of 007's schema builder: a project's monthly rate periods (Carica_DateIE).
''' </summary>
<Collection("Programma")>
Public Class SvisteValutaIdealeTests
    Private Shared ReadOnly Ditta As String = NuovaAzienda("AziendaCompleta.sql")

    ''' <summary>Carica_DateIE: the periods of the project it is given, January to March, are
    ''' written under that project; the rates of the project open in the program stay as they
    ''' were.</summary>
    <Fact>
    Public Sub IPeriodiVannoAlProgettoIndicato()
        Sql(Ditta, "INSERT INTO progetti (ID, IdSede, IdDateStart, IdDateProroga) VALUES (10, 2, '01/01/2020', '31/12/2020'); INSERT INTO progetti (ID, IdSede, IdDateStart, IdDateProroga) VALUES (20, 2, '01/01/2020', '31/03/2020')")
        Sql(Ditta, "INSERT INTO valute (Id, Descrizione) VALUES (5, 'USD'); INSERT INTO valuteLoco (Id, Descrizione, IdSede) VALUES (5, 'USD', 2)")
        Sql(Ditta, "INSERT INTO cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede, TassoCalcolato) VALUES (5, '01/01/2020', '31/01/2020', 2, 10, 2, 0)")
        variabili.Id_progetto = 10
        Carica_DateIE(20)
        Dim righe = Sql(Ditta, "SELECT IdProgetto, Tasso, Inizio FROM cambi ORDER BY IdProgetto, Inizio").Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1) & " " & CDate(r(2)).ToString("dd/MM/yyyy")).ToArray()
        Assert.Equal({"10 2 01/01/2020", "20 1 01/01/2020", "20 1 01/02/2020", "20 1 01/03/2020"}, righe)
    End Sub
End Class
