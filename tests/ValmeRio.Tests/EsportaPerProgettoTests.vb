Imports System.Windows.Forms
Imports Xunit

Partial Public Class ModelliExcelTests
    ''' <summary>Utilities > Command9 (PreparaFilesExcel) on a project with a posting, the year confirmed
    ''' with Enter: the spending pass over its GROUP BY recordset ends with the account's spending in one
    ''' summary row (the ByRef copy-backs into the recordset's fields kept it turning, as did the view
    ''' StringaLoco left unclosed for a project with no office abroad), and the export
    ''' writes its workbook.</summary>
    <Fact>
    Public Sub LEsportazionePerProgettoFinisceEScriveIlFile()
        Azienda.Sql(Ditta.Db, "update progetti set Description = @p0, IdDateStart = @p1, IdDateProroga = @p2 where ID = 10000002", "Pozzi", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (410, @p0, 'L01.8', 'L01.8', 10000002, 52, 'D.07', 4, 1)", "Trivelle")
        For Each riga In {New Object() {410, 52, 300, 0}, New Object() {110, 31, 0, 300}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (985, 1, @p0, @p0, @p1, @p2, 10000002, 10000002, 1001, @p3, @p4, @p3, @p4, @p5, 2, 2)", New Date(2024, 3, 4), riga(0), riga(1), riga(2), riga(3), "Trivella")
        Next
        Clic(Apri("avvio_utilities"), "Command9")
        Dim f = Azienda.Maschera("PreparaFilesExcel")
        Scegli(f, "DcProgetto", 10000002)
        Dim anno = Controllo(f, "anno")
        anno.Text = "2024"
        ' A pass that does not end ends the run: its loop's On Error would swallow an abort.
        Using New Threading.Timer(Sub()
                                      Console.Error.WriteLine("PreparaFilesExcel: the spending pass did not end")
                                      Environment.Exit(1)
                                  End Sub, Nothing, 120000, Threading.Timeout.Infinite)
            Azienda.Evento(anno, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        End Using
        Dim r = Azienda.Sql("CoGeDatiTemp", "select Attivita, SpesoAnno from TabellaRiepilogoProgetti where IdConto = 410").Rows.Cast(Of DataRow).Single()
        Assert.Equal("Trivelle 300", r(0) & " " & CDec(r(1)).ToString("0"))
        Controllo(f, "TxtTesto").Text = "Pozzi2024"
        Dim cartella = Salvando(Sub() Clic(f, "CmdExp"))
        Assert.True(IO.File.Exists(IO.Path.Combine(cartella, "Pozzi2024.xlsx")))
    End Sub
End Class
