Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the database that head office builds for one of its offices (Synchro > export,
''' Creadblocale), seen in the database it builds (CoGeDatiLoco).
''' </summary>
Public Class SvisteCreadblocaleTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>Office 2's database built (Command1, Yes): its employee Rossi (contact 7, person 2
    ''' at head office, where person 1 is Bianchi of office 3) keeps his own advance of 100, not
    ''' Bianchi's 50.</summary>
    <Fact>
    Public Sub LAnticipoDelDipendenteRestaAlSuoDipendente()
        Azienda.Sql(Ditta.Db, "insert into elencosedi (IdSede, Città) values (2, @p0), (3, @p1)", "Nairobi", "Kampala")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdSede) values (7, @p0, 2), (8, @p1, 3)", "Mario Rossi", "Luca Bianchi")
        Azienda.Sql(Ditta.Db, "SET IDENTITY_INSERT Personale ON; insert into Personale (idPersona, IdContatto, Cognome, Anno) values (1, 8, @p0, 2024), (2, 7, @p1, 2024); SET IDENTITY_INSERT Personale OFF", "Bianchi", "Rossi")
        Azienda.Sql(Ditta.Db, "insert into PersonaleAcconti (Idpersona, Anticipi) values (1, 50), (2, 100)")
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Creadblocale", True))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Creadblocale"), "Command1").PerformClick(), DialogResult.Yes)
        Dim r = Azienda.Sql("CoGeDatiLoco", "select P.Cognome, A.Anticipi from PersonaleAcconti A inner join Personale P on P.idPersona = A.Idpersona")
        Assert.Equal({"Rossi 100,00"}, r.Rows.Cast(Of DataRow).Select(Function(x) String.Join(" ", x.ItemArray.Select(Function(o) CStr(o)))))
    End Sub
End Class
