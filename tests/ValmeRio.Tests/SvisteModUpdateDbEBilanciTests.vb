Imports Xunit

''' <summary>
''' Slips in 007's start-up updates (ModUpdateDb) and in the balance-sheet report
''' (ModuleBilanci).
''' </summary>
Public Class SvisteModUpdateDbEBilanciTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>ModUpdateDb.SubApertura, run at each start, on a label that the dictionary holds
    ''' twice keeps one copy with its translation (every copy was deleted, so the label was lost).</summary>
    <Fact>
    Public Sub UnaVoceDoppiaDelDizionarioNeTieneUna()
        For n = 1 To 2
            Azienda.Sql(Ditta.Db, "insert into dizionario (budgetitem, NomeTabella, Italiano, Inglese) values ('Z.54', 'GruppiCoge', @p0, @p1)", "Crediti diversi", "Other receivables")
        Next
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModUpdateDb", "SubApertura"))
        Dim r = Azienda.Sql(Ditta.Db, "select Inglese from dizionario where budgetitem = 'Z.54' and NomeTabella = 'GruppiCoge'")
        Assert.Equal({"Other receivables"}, r.Rows.Cast(Of DataRow).Select(Function(x) CStr(x(0))))
    End Sub

    ''' <summary>ModUpdateDb.SostituisciPL on a partner's line of the partners' credit account,
    ''' where the partner's kind of contact has no group or account of its own: the line keeps its
    ''' group and account (both were overwritten with NULL).</summary>
    <Fact>
    Public Sub LaRigaDelPartnerSenzaContiTieneGruppoEConto()
        Azienda.Sql(Ditta.Db, "delete from tipoanagrafica where IdTipoAnagrafica = 22")
        Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe) values (22, @p0)", "Partner")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica, IdSede, Badge) values (9541, @p0, 22, 1, 'PL0954100')", "Partner Nairobi")
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, IdConto, IdGruppo, IdContatto, IdProgetto, EuroDepositi) values (95401, 1, 10150540, 31, 9541, 10000001, 10)")
        Azienda.Campo("Identificasede", "V_vellalor") = True
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModUpdateDb", "SostituisciPL"))
        Finally
            Azienda.Campo("Identificasede", "V_vellalor") = False
        End Try
        Dim r = Azienda.Sql(Ditta.Db, "select IdGruppo, IdConto from partitadoppia where NumeroTransazione = 95401")
        Assert.Equal({"31", "10150540"}, r.Rows(0).ItemArray.Select(Function(v) Convert.ToString(v)))
    End Sub

    ''' <summary>ModUpdateDb's renumbering of the 118 accounts (Sostituisci118, then
    ''' Sostituisci118Irak and Sostituisci118IrakBis) on a purchase whose code of the old range has
    ''' no account saved under it: the purchase keeps its code (it was overwritten with NULL), while
    ''' one on a renumbered account takes the new number.</summary>
    <Fact>
    Public Sub UnCodiceSenzaContoSalvatoResta()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, IdProgetto, idSedeLocale) values (1189300003, @p0, 10000001, 1)", "Cassa")
        For Each conto In {1189300001, 1189300003}
            Azienda.Sql(Ditta.Db, "insert into Acquisti (IdAcquisto, IDConto) values (9331, @p0)", conto)
        Next
        Dim sede = Azienda.Campo("Identificasede", "Id_SedeGlobale")
        Azienda.Campo("Identificasede", "Id_SedeGlobale") = 2.0
        Try
            For Each lavoro In {"Sostituisci118", "Sostituisci118Irak", "Sostituisci118IrakBis"}
                Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModUpdateDb", lavoro))
            Next
        Finally
            Azienda.Campo("Identificasede", "Id_SedeGlobale") = sede
        End Try
        Dim r = Azienda.Sql(Ditta.Db, "select IDConto from Acquisti where IdAcquisto = 9331 order by IdAutonumber")
        Assert.Equal({"1189300001", "19436196"}, r.Rows.Cast(Of DataRow).Select(Function(x) Convert.ToString(x(0))))
    End Sub

    ''' <summary>ModuleBilanci.TotaleQuadro closing the assets section of two lines, 100 and 50,
    ''' writes their sum, 150, as the section total (the formula named the Italian SOMMA, which
    ''' the sheet does not know).</summary>
    <Fact>
    Public Sub IlTotaleDellaSezioneESommato()
        Azienda.Chiama("GestisciExcel", "CreateExcel", "")
        Dim xl As Object = Azienda.Campo("GestisciExcel", "MyXl")
        Try
            xl.Application.Cells.Item(8, 3).Value = 100
            xl.Application.Cells.Item(9, 3).Value = 50
            Azienda.Campo("ModuleBilanci", "memoryQuadro") = "Patrimonio Attivo"
            Azienda.Campo("ModuleBilanci", "RigaInizioQuadro") = 8
            Azienda.Campo("VariabiliComuni", "i") = 10
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModuleBilanci", "TotaleQuadro"))
            Assert.Equal(150.0, CDbl(xl.Application.Cells.Item(10, 5).Value))
        Finally
            xl.Application.DisplayAlerts = False
            xl.Quit()
        End Try
    End Sub
End Class
