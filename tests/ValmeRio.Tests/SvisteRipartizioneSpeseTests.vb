Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the cost split (RipartizioneSpese > M_Partitadoppia_Ripartisci), on the
''' company of Contabilita with a cost account and the transit account of the splits.
''' </summary>
Public Class SvisteRipartizioneSpeseTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        If Azienda.Sql(db, "select * from conti where IdConto = 500").Rows.Count = 0 Then
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (60, 'B.7', @p0, 'C', 1)", "Servizi")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 60, 'B.7', 1, 1)", "Cancelleria")
            ' The transit account of the splits (TabellaContiUtili 16).
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (500, @p0, 'D.7.9', 'D.7.9', 10000001, 52, 'D.07', 2, 1)", "Transitorio")
            Azienda.Sql(db, "insert into TabellaContiUtili (ID, IDConto, Description) values (16, 500, @p0)", "Transitorio")
        End If
    End Sub

    ''' <summary>A posting of the cost account 400 (deposits, withdrawals) against the bank.</summary>
    Private Sub Spesa(numero As Integer, depositi As Decimal, prelievi As Decimal)
        For Each riga In {New Object() {400, depositi, prelievi}, New Object() {100, prelievi, depositi}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 60, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)", numero, New Date(2024, 5, 10), riga(0), riga(1), riga(2), "Rimborso")
        Next
    End Sub

    ''' <summary>Opens M_Partitadoppia_Ripartisci on a posting's cost line, as RipartizioneSpese
    ''' (accounting menu, Command2 > Ripartisci Riga) does.</summary>
    Private Shared Function Ripartizione(numero As Integer) As Form
        Apri("Avvio_contabilita")
        Clic(Azienda.Maschera("Avvio_contabilita"), "Command2")
        Dim r = Azienda.Maschera("RipartizioneSpese")
        Controllo(r, "Text1").Text = CStr(numero)
        Scegli(r, "DataCombo1", 1)
        Dim g = CType(Controllo(r, "DataGrid1"), DataGridView)
        g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(x) CInt(x.Cells("numerotransazione").Value) = numero).Cells("numerotransazione")
        Clic(r, "Command1")
        Return Azienda.Maschera("M_Partitadoppia_Ripartisci")
    End Function

    ''' <summary>Enters one share of the split to the Nairobi project, confirmed with Enter,
    ''' answering Yes to "Contabilizzo?".</summary>
    Private Shared Sub Quota(f As Form, importo As String)
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "ComboSede", 2)
        Scegli(f, "DcBItem", 400)
        Controllo(f, "Description").Text = "Rimborso Nairobi"
        Azienda.Evento(Controllo(f, "Description"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Controllo(f, "Data").Text = "10/05/2024"
        Controllo(f, "Data_report").Text = "10/05/2024"
        Controllo(f, "Importo").Text = importo
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then m.DialogResult = DialogResult.Yes : m.Close()
                               Next
                           End Sub
        t.Start()
        Try
            Azienda.Evento(Controllo(f, "Importo"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
            Application.DoEvents()
        Finally
            t.Dispose()
        End Try
    End Sub

    ''' <summary>A refund (a credit of 300 on the cost account) split into shares of 400 and -100:
    ''' each share's entry balances, the -100 share included (its cost leg took the share's
    ''' deposits, 0, and posted nothing).</summary>
    <Fact>
    Public Sub UnRimborsoRipartitoConUnaQuotaNegativaQuadra()
        Spesa(970, 0, 300)
        Dim prima = Ultima()
        Dim f = Ripartizione(970)
        Quota(f, "400")
        Quota(f, "-100")
        Dim righe = Azienda.Sql(Ditta.Db, "select idconto, eurodepositi - europrelievi from partitadoppia where numerotransazione > @p0 order by numerotransazione, idconto", prima)
        Assert.Equal("400:300 500:-300 400:-400 500:400 400:100 500:-100", String.Join(" ", righe.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & CDec(x(1)).ToString("0"))))
    End Sub

    ''' <summary>Entering the origin report date with the origin entry date cleared tells the date
    ''' is wrong (the empty date's conversion raised).</summary>
    <Fact>
    Public Sub LaDataReportSenzaDataOrigineAvverte()
        Spesa(978, 300, 0)
        Dim f = Ripartizione(978)
        Controllo(f, "DataOrigine").Text = ""
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DatareportOrigine"), "OnEnter", EventArgs.Empty))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
    End Sub

    ''' <summary>Import from Excel (Command14) of two shares, the second without its date: the
    ''' import tells of the second row's failure (from the first row on, errors were skipped
    ''' silently).</summary>
    <Fact>
    Public Sub LImportDiUnaRigaSenzaDataAvverte()
        Spesa(980, 300, 0)
        Dim f = Ripartizione(980)
        Dim file = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "r")).FullName, "Quote.xlsx")
        Using libro As New ClosedXML.Excel.XLWorkbook()
            Dim s = libro.AddWorksheet("Quote")
            s.Cell(1, 1).Value = "Progetto"
            For Each riga In {New Object() {2, New Date(2024, 5, 10), 200}, New Object() {3, Nothing, 100}}
                Dim r = CInt(riga(0))
                s.Cell(r, 1).Value = "ONG"
                s.Cell(r, 2).Value = "Roma"
                s.Cell(r, 4).Value = "B.7.1"
                If riga(1) IsNot Nothing Then s.Cell(r, 6).Value = CDate(riga(1)) : s.Cell(r, 7).Value = CDate(riga(1))
                s.Cell(r, 8).Value = "Quota " & r
                s.Cell(r, 13).Value = CInt(riga(2))
            Next
            libro.SaveAs(file)
        End Using
        CType(f.GetType().GetProperty("OpenFileDialog1", Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).FileName = file
        ' Yes to "'Quote' is the sheet you are looking for?", as to each box, whose texts are kept.
        Dim messaggi As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then
                                       messaggi.Add(CStr(m.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(m)))
                                       m.DialogResult = DialogResult.Yes : m.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            Salvando(Sub() CType(Controllo(f, "Command14"), Button).PerformClick())
            Application.DoEvents()
        Finally
            t.Dispose()
        End Try
        ' The sheet question, then the failure of the second row's date only.
        Assert.Equal(2, messaggi.Count)
        Assert.Contains("Date", messaggi(1))
    End Sub
End Class
