Imports Xunit

''' <summary>
''' The workstation's language, which F_Lingua keeps in CoGeDatiTemp (table LinguaClient) for the
''' splash and the main menus' language box: a language chosen is the one the next call reads.
''' </summary>
<Collection("Programma")>
Public Class LinguaTests
    <Fact>
    Public Sub LaLinguaSceltaRestaAllaChiamataSeguente()
        ApriDbSede.Leggi_ServerLocal()
        Try
            Assert.Equal("EN", F_Lingua("EN"))
            Assert.Equal("EN", F_Lingua(""))
        Finally
            F_Lingua("IT")
        End Try
    End Sub
End Class
