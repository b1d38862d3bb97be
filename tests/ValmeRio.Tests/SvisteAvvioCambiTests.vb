Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the currency menu (Avvio_Cambi): the import of the Banca d'Italia rates, one of them
''' with no rate, and the check of the direct rates.
''' </summary>
Public Class SvisteAvvioCambiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>"Tables Import Exchange Rates" (Command19), twice with the same Banca d'Italia file,
    ''' whose currency codes are in double quotes: the rate is stored once, under KES and its id.</summary>
    <Fact>
    Public Sub UnCambioDellaBancaDItaliaReimportatoSiSalvaUnaVoltaColSuoCodice()
        Dim cartella = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "Uic")).FullName
        Dim file = IO.Path.Combine(cartella, "CambiUIC.txt")
        IO.File.WriteAllLines(file, {"idAutoNumber;IsoValuta;Inizio;Fine;Tasso", "1;""KES"";01/03/2024;31/03/2024;142,35"})
        Dim f = Apri("Avvio_Cambi")
        For Each volta In {1, 2}
            BudgetCambiTxtTests.Dialoghi(Sub() Azienda.Evento(Controllo(f, "Command19"), "OnClick", EventArgs.Empty), {file}, DialogResult.No, DialogResult.Yes, DialogResult.No)
        Next
        Dim righe = Azienda.Sql(Ditta.Db, "select IsoValuta, IdValuta from CambiUic")
        Assert.Equal({"KES 1002"}, righe.Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
    End Sub

    ''' <summary>"Tables Import Exchange Rates" (Command19) with a Banca d'Italia file whose second
    ''' line has no rate: the rate that cannot be saved is told to the user, and the UN import is not
    ''' offered as if all went well (the failed save was skipped with no word).</summary>
    <Fact>
    Public Sub UnCambioDellaBancaDItaliaSenzaTassoNonSiSaltaInSilenzio()
        Dim cartella = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "UicSenzaTasso")).FullName
        Dim file = IO.Path.Combine(cartella, "CambiUIC.txt")
        IO.File.WriteAllLines(file, {"idAutoNumber;IsoValuta;Inizio;Fine;Tasso", "1;""KES"";01/04/2024;30/04/2024;142,35", "2;""UGX"";01/04/2024;30/04/2024;"})
        Dim f = Apri("Avvio_Cambi")
        Dim testi = BudgetCambiTxtTests.Dialoghi(Sub() Azienda.Evento(Controllo(f, "Command19"), "OnClick", EventArgs.Empty), {file}, DialogResult.No, DialogResult.Yes, DialogResult.No)
        Dim domanda = CStr(Azienda.Chiama("ModuleTraduzioni", "S_AskImport"))
        Assert.Equal({domanda & " Tab. InforEuro!", domanda & " Tab. Banca d'Italia!"}, testi.Take(2))
        Assert.Equal(3, testi.Count)
        Assert.DoesNotContain(domanda, testi(2))
    End Sub

    ''' <summary>Direct Rates (CheckBox4) with a rate of the Nairobi project entered twice for March
    ''' 2024, and a rate of the table of rates by project (cambi) that has the same id: both rows of
    ''' the double are marked Doubled, and the D key on one of them deletes it, not the other table's
    ''' rate.</summary>
    <Fact>
    Public Sub IlCambioDirettoDoppioESegnatoEIlTastoDLoCancella()
        Dim db = Ditta.Db
        Azienda.Sql(db, "delete from CambiDiretti")
        Azienda.Sql(db, "delete from cambi")
        For Each tasso In {140.0, 141.0}
            Azienda.Sql(db, "insert into CambiDiretti (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede) values (1002, @p0, @p1, @p2, 10000002, 2)", New Date(2024, 3, 1), New Date(2024, 3, 31), tasso)
        Next
        Dim id = CInt(Azienda.Sql(db, "select max(ID) from CambiDiretti").Rows(0)(0))
        Azienda.Sql(db, "SET IDENTITY_INSERT cambi ON; insert into cambi (ID, IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede) values (@p0, 1002, @p1, @p2, 150, 10000002, 2); SET IDENTITY_INSERT cambi OFF", id, New Date(2024, 3, 1), New Date(2024, 3, 31))
        Dim f = Apri("Avvio_Cambi")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "CheckBox4"), "OnClick", EventArgs.Empty))
        Dim g = CType(Controllo(f, "DataGridCambi"), DataGridView)
        Dim righe = g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
        Assert.Equal({"Doubled", "Doubled"}, righe.Select(Function(r) CStr(r.Cells("CheckE").Value)))
        g.CurrentCell = righe.First(Function(r) CInt(r.Cells("id").Value) = id).Cells("Tasso")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnKeyUp", New KeyEventArgs(Keys.D)))
        Assert.Equal({"140"}, Azienda.Sql(db, "select Tasso from CambiDiretti").Rows.Cast(Of DataRow).Select(Function(r) CDbl(r(0)).ToString("0")))
        Assert.Equal(1, CInt(Azienda.Sql(db, "select count(*) from cambi where ID = @p0", id).Rows(0)(0)))
    End Sub
End Class
