Imports Xunit

''' <summary>
''' Slips in 007's shared helpers (ModuliUniversali), on the company of Contabilita: the
''' company's connections of Apri_CsF and Apri_CsRs.
''' </summary>
Public Class SvisteModuliUniversaliTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Apri_CsF: when the company's database does not open (here it is missing from the
    ''' server), the call answers False, not True.</summary>
    <Fact>
    Public Sub UnDatabaseCheNonSiApreDaApriCsFFalso()
        Dim db = Azienda.Campo("ApriDbSede", "Nome_Db")
        Azienda.Campo("ApriDbSede", "Nome_Db") = "ValmeRioMancante"
        Try
            Dim aperto As Object = True
            Azienda.ModaliChiuse(Sub() aperto = Azienda.Chiama("ModuliUniversali", "Apri_CsF"))
            Assert.False(CBool(aperto))
        Finally
            Azienda.Campo("ApriDbSede", "Nome_Db") = db
        End Try
    End Sub

    ''' <summary>Apri_CsRs on the same missing database answers False as well, not True.</summary>
    <Fact>
    Public Sub UnDatabaseCheNonSiApreDaApriCsRsFalso()
        Dim db = Azienda.Campo("ApriDbSede", "Nome_Db")
        Azienda.Campo("ApriDbSede", "Nome_Db") = "ValmeRioMancante"
        Try
            Dim aperto As Object = True
            Azienda.ModaliChiuse(Sub() aperto = Azienda.Chiama("ModuliUniversali", "Apri_CsRs"))
            Assert.False(CBool(aperto))
        Finally
            Azienda.Campo("ApriDbSede", "Nome_Db") = db
        End Try
    End Sub
End Class
