Imports Xunit

''' <summary>
''' A combo bound to a table (DataSource with DisplayMember and ValueMember): the entry a user picks
''' is what the form stores, not the bound row's type name.
''' </summary>
Public Class CombiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Basic Tables > contact > Birth (Anagrafica_Nato, opened as the contact form opens it
    ''' once the contact is saved): the town picked in its combo is stored as the town's name.</summary>
    <Fact>
    Public Sub IlComuneDiNascitaSceltoSiSalvaColSuoNome()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (90, @p0, 4)", "Mario Rossi")
        Azienda.Sql(Ditta.Db, "insert into comuni (DES_COMUNE, DES_PROVIN) values (@p0, 'RM')", "Anzio")
        Dim id = Azienda.Sql(Ditta.Db, "select IdAutoNumber from comuni where DES_COMUNE = @p0", "Anzio").Rows(0)(0)
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 90
        Dim nato = Apri("Anagrafica_Nato")
        Controllo(nato, "Data_report").Text = "01/02/1980"
        Scegli(nato, "DataCombo1", id)
        Clic(nato, "Command1")
        Assert.Equal("Anzio", Azienda.Sql(Ditta.Db, "select NatoA from contatti where IdContatto = 90").Rows(0)(0))
    End Sub
End Class
