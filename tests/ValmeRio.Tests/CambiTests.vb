Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The currency menu Avvio_Cambi on the company of Contabilita, with the currencies KSH and USD
''' beside KES and an exchange-difference account: its buttons open their forms as a click does,
''' and the replacement of a currency (CambiaIsoValuta, Button1) re-tags the postings after its date.
''' </summary>
Public Class CambiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        Azienda.Sql(db, "insert into valute (Id, Descrizione) select 1003, @p0 where not exists (select 1 from valute where Id = 1003)", "KSH")
        Azienda.Sql(db, "insert into valute (Id, Descrizione) select 1004, @p0 where not exists (select 1 from valute where Id = 1004)", "USD")
        Azienda.Sql(db, "insert into conti (IdConto, NomeConto, IdProgetto, idgruppi, IdMastro) select 300, @p0, 10000001, 'E.01', 4 where not exists (select 1 from conti where IdConto = 300)", "Differenze cambio")
    End Sub

    ''' <summary>A posting of the Nairobi project on its bank in the given currency.</summary>
    Private Sub Movimento(numero As Integer, data As Date, valuta As Integer)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, IdConto, IdValuta, IdProgetto, ImportoDepositi) values (@p0, @p1, 110, @p2, 10000002, 100)", numero, data, valuta)
    End Sub

    Private Function Valuta(numero As Integer) As Integer
        Return CInt(Azienda.Sql(Ditta.Db, "select IdValuta from partitadoppia where NumeroTransazione = @p0", numero).Rows(0)(0))
    End Function

    ''' <summary>Opens CambiaIsoValuta from the menu's Button1 and fills it: the old currency, the new
    ''' one (KSH), the date, the rate and the exchange-difference account.</summary>
    Private Shared Function Sostituzione(vecchia As Integer, data As String) As Form
        Clic(Apri("Avvio_Cambi"), "Button1")
        Assert.True(Azienda.Visibile("CambiaIsoValuta"))
        Dim f = Azienda.Maschera("CambiaIsoValuta")
        Scegli(f, "DCValute0", vecchia)
        Scegli(f, "DCValute1", 1003)
        Controllo(f, "DataInizio").Text = data
        Controllo(f, "Tasso").Text = "1,000000"
        Scegli(f, "DCBItem", 300)
        Return f
    End Function

    ''' <summary>Clicks the form's Command1 answering Yes to its question, OK to the other messages.</summary>
    Private Shared Function ConfermaSi(f As Form) As List(Of String)
        Dim testi As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If m.GetType().Name = "MessageBoxForm" Then
                                       testi.Add(CStr(m.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(m)))
                                       m.DialogResult = DialogResult.Yes
                                       m.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            CType(Controllo(f, "Command1"), Button).PerformClick()
            Application.DoEvents()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return testi
    End Function

    <Fact>
    Public Sub LaSostituzioneDellaValutaRiassegnaIMovimentiDopoLaData()
        Movimento(9001, New Date(2024, 4, 15), 1002)
        Dim messaggi = ConfermaSi(Sostituzione(1002, "01/04/2024"))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_Salvo")), messaggi)
        Assert.Equal(1003, Valuta(9001))
    End Sub

    <Fact>
    Public Sub UnaDataNelPeriodoChiusoNonSostituisceLaValuta()
        Movimento(9002, New Date(2024, 5, 10), 1004)
        Dim messaggi = ConfermaSi(Sostituzione(1004, "15/12/2023"))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Assert.Equal(1004, Valuta(9002))
    End Sub

    <Fact>
    Public Sub IlCambioFissoAValutaSiImportaDaUnFoglioExcel()
        Dim foglio = IO.Path.GetFullPath("CambiFissi.xlsx")
        Using libro As New ClosedXML.Excel.XLWorkbook()
            Dim righe = libro.Worksheets.Add("Cambi")
            righe.Cell(1, 1).Value = "Progetto"
            righe.Cell(2, 1).Value = "Pozzi Kenya"
            righe.Cell(2, 2).Value = "Euro"
            righe.Cell(2, 3).Value = "KES"
            righe.Cell(2, 5).Value = New Date(2024, 1, 1)
            righe.Cell(2, 6).Value = New Date(2024, 12, 31)
            righe.Cell(2, 7).Value = 140
            libro.SaveAs(foglio)
        End Using
        Dim f = Apri("Avvio_Cambi")
        ' The user picks the sheet in the form's file dialog and presses Open.
        Dim campi = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim dialogo = CType(f.GetType().GetProperty("OpenFileDialog1", campi).GetValue(f), FileDialog)
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               Dim finestra = CType(GetType(FileDialog).GetField("form", campi).GetValue(dialogo), Form)
                               If finestra Is Nothing OrElse Not finestra.Visible Then Return
                               CType(GetType(FileDialog).GetField("fileNameComboBox", campi).GetValue(dialogo), ComboBox).Text = foglio
                               GetType(FileDialog).GetMethod("OnClickOpenSaveButton", campi).Invoke(dialogo, {dialogo, EventArgs.Empty})
                           End Sub
        t.Start()
        Try
            Clic(f, "Button4")
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Dim cambio = Azienda.Sql(Ditta.Db, "select IdSede, IdValuta, IdValutaReport, Tasso, Inizio from Cambifissi where IdProgetto = 10000002")
        Assert.Equal(1, cambio.Rows.Count)
        Assert.Equal({2, 1002, 1001}, {CInt(cambio.Rows(0)(0)), CInt(cambio.Rows(0)(1)), CInt(cambio.Rows(0)(2))})
        Assert.Equal(140D, CDec(cambio.Rows(0)(3)))
        Assert.Equal(New Date(2024, 1, 1), CDate(cambio.Rows(0)(4)))
    End Sub
End Class
