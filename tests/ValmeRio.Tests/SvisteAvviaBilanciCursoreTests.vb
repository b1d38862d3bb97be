Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the balance launcher (Avvia_Bilanci).
''' </summary>
Public Class SvisteAvviaBilanciCursoreTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>L/A/S.Account Currency (Command62) with the area Sede chosen and the project Pozzi
    ''' Kenya, which stands in the area Progetti: no report, and the form's cursor is back to the
    ''' arrow (it kept the wait cursor).</summary>
    <Fact>
    Public Sub UnProgettoDiUnAltraAreaRimetteIlCursore()
        Azienda.Sql(Ditta.Db, "insert into AreeBilanci (IdAreaBil, Descrizione) values (1, @p0), (2, @p1)", "Sede", "Progetti")
        Azienda.Sql(Ditta.Db, "insert into AreaBilProgetti (Idprogetto, IdAreaBil) values (10000002, 2)")
        Dim f = Apri("Avvia_Bilanci")
        Try
            Controllo(f, "DataInizio").Text = "01/01/2024"
            Controllo(f, "DataFine").Text = "31/12/2024"
            Scegli(f, "DcAreaBil", 1)
            Scegli(f, "DataProgetto", 10000002)
            Clic(f, "Command62")
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Area") = 0.0
        End Try
        Assert.Equal(Cursors.Default, f.Cursor)
    End Sub
End Class
