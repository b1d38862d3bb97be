Imports Xunit

''' <summary>
''' Slips in the geographic areas' forms (AreeGeografiche, Frm_ZoneGeo): the main branch's own row,
''' the id of an area typed by its name, and the zones that the list keeps.
''' </summary>
Public Class SvisteAreeGeograficheTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>An area linking the main branch Roma to the branch Nairobi (the branch's pick saves)
    ''' also gets Roma's own row, main branch and branch both Roma (the check found the row just
    ''' saved for Nairobi and added none).</summary>
    <Fact>
    Public Sub LaSedePrincipaleHaLaSuaRigaNellArea()
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Kenya")
        Azienda.Sql(Ditta.Db, "update elencosedi set IdStato = (select max(IdStato) from stati)")
        Dim f = Apri("AreeGeografiche")
        Controllo(f, "DataArea").Text = "Africa Est"
        Azienda.ModaliChiuse(Sub()
                                 Scegli(f, "DataSede2", 1)
                                 Scegli(f, "DataSede3", 2)
                             End Sub)
        Dim r = Azienda.Sql(Ditta.Db, "select IdSede from AreeGeografiche where Descrizione = @p0 and IdSedePrincipale = 1 order by IdSede", "Africa Est")
        Assert.Equal({1, 2}, r.Rows.Cast(Of DataRow).Select(Function(x) CInt(x(0))))
    End Sub

    ''' <summary>The name of an area already saved (Africa Ovest, id 5) typed, not picked from the
    ''' list, and the offices picked: the new link takes that area's id, 5 (it took 0).</summary>
    <Fact>
    Public Sub UnAreaGiaSalvataScrittaPerNomeTieneIlSuoNumero()
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0)", "Kenya")
        Azienda.Sql(Ditta.Db, "update elencosedi set IdStato = (select max(IdStato) from stati)")
        Azienda.Sql(Ditta.Db, "insert into AreeGeografiche (IdAreaGeo, Descrizione, IdSedePrincipale, IdSede) values (5, @p0, 2, 2)", "Africa Ovest")
        Dim f = Apri("AreeGeografiche")
        Controllo(f, "DataArea").Text = "Africa Ovest"
        Azienda.ModaliChiuse(Sub()
                                 Scegli(f, "DataSede2", 2)
                                 Scegli(f, "DataSede3", 1)
                             End Sub)
        Assert.Equal(5, CInt(Azienda.Sql(Ditta.Db, "select IdAreaGeo from AreeGeografiche where IdSedePrincipale = 2 and IdSede = 1").Rows(0)(0)))
    End Sub

    ''' <summary>The list of geographic zones (Frm_ZoneGeo) opened with a stored zone "(Nord) Kenya"
    ''' and an empty one: only the empty one is purged (every description sorting before "0", such as
    ''' one starting with a bracket, was deleted too).</summary>
    <Fact>
    Public Sub UnaZonaCheIniziaConUnaParentesiRestaInElenco()
        Azienda.Sql(Ditta.Db, "insert into ZoneGeografiche (Descrizione) values (@p0)", "(Nord) Kenya")
        Azienda.Sql(Ditta.Db, "insert into ZoneGeografiche (Descrizione) values (@p0)", "")
        Apri("Frm_ZoneGeo")
        Dim zone = Azienda.Sql(Ditta.Db, "select Descrizione from ZoneGeografiche")
        Assert.Equal({"(Nord) Kenya"}, zone.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Sub
End Class
