Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports Xunit

''' <summary>
''' 002's own jobs on the Excel and grid stand-ins, against the SQL Server stand-in on 127.0.0.1,
''' from the working folder that holds C:/coge (with the templates in C:/coge/Files).
''' </summary>
Public Class StandInsTests
    Private Shared ReadOnly Programma As Assembly = Assembly.Load("TortaRel")

    ' The runner moves into the tests' build folder; the jobs' C:\Coge paths are the working
    ' folder's (the shell's), where the start script laid them out.
    Shared Sub New()
        Dim lavoro = Environment.GetEnvironmentVariable("PWD")
        If lavoro IsNot Nothing AndAlso Directory.Exists(Path.Combine(lavoro, "C:")) Then Directory.SetCurrentDirectory(lavoro)
    End Sub

    ''' <summary>A module of 002 (Friend outside its own tests), reached by name.</summary>
    Private Shared Function Modulo(nome As String) As Type
        Return Programma.GetType("TortaRel." & nome, True)
    End Function

    Private Shared Function Chiama(nomeModulo As String, metodo As String, ParamArray argomenti() As Object) As Object
        Return Modulo(nomeModulo).GetMethod(metodo).Invoke(Nothing, argomenti)
    End Function

    Private Shared Function Campo(nomeModulo As String, nome As String) As FieldInfo
        Return Modulo(nomeModulo).GetField(nome)
    End Function

    ' The stand-in the working folder's settings name, as the programs read it.
    Private Shared ReadOnly Server As String = File.ReadAllText("C:/coge/NomeServer.txt").Trim()

    Private Shared Function Sql(db As String, testo As String) As DataTable
        Using c As New SqlConnection("Server=" & Server & ";User Id=test;Password=test;Database=" & db)
            c.Open()
            Using cm As New SqlCommand(testo, c)
                Dim t As New DataTable
                t.Load(cm.ExecuteReader())
                Return t
            End Using
        End Using
    End Function

    ''' <summary>A new database with three ledger rows.</summary>
    Private Shared Function NuovoDb() As String
        Dim nome = "OfficeT" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Sql("master", "CREATE DATABASE [" & nome & "]")
        Sql(nome, "CREATE TABLE Righe (Conto nvarchar(20), Importo float, Data datetime)")
        Sql(nome, "INSERT INTO Righe (Conto, Importo, Data) VALUES ('Banca', 10.5, '2023-01-31'), ('Cassa', 20, '2023-02-28'), ('Banca', 7, '2023-03-31')")
        Return nome
    End Function

    ''' <summary>The company connection cn of ModuliUniversali, opened on db as Apri_Sede opens it.</summary>
    Private Shared Sub ApriCn(db As String)
        Dim cn As New ADODB.Connection
        cn.Open("Driver=SQL Server;Server=" & Server & ";DATABase=" & db & ";UID=;PWD=;")
        Campo("ModuliUniversali", "cn").SetValue(Nothing, cn)
    End Sub

    ''' <summary>Runs a job, pressing the default button of each dialog it opens (Save in a file
    ''' dialog, OK in a message box) as a user would; returns the dialogs' titles and texts.</summary>
    Private Shared Function ConDialoghi(lavoro As Action) As List(Of String)
        Dim visti As New List(Of String)
        Dim attese As New Dictionary(Of Form, Integer)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' A file dialog fills its folder list from a thread of its own, which fails
                                   ' the run if the dialog closes first: each dialog stays open a second.
                                   If f.Modal Then attese(f) = If(attese.ContainsKey(f), attese(f), 0) + 1
                                   If f.Modal AndAlso attese(f) > 5 Then
                                       Dim testo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
                                       visti.Add(f.Text & If(testo Is Nothing, "", ": " & CStr(testo)))
                                       If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            lavoro()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return visti
    End Function

    <Fact>
    Public Sub UnaQueryEsportataInExcelSiSalvaInUnaCartellaLeggibile()
        Dim db = NuovoDb()
        ApriCn(db)
        ' A folder of its own: the Save dialog lists the folder it opens on, and a crowded temp
        ' folder makes Mono's list too large for the X server (BadAlloc).
        Dim uscita = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), db)).FullName, db & ".xlsx")

        Dim dialoghi = ConDialoghi(Sub()
                                       Chiama("GestisciExcel", "GetExcel", "C:\Coge\Files\ExpForm.xlsx")
                                       Chiama("GestisciExcel", "FocusSheet", "ExpForm")
                                       Chiama("GestisciExcel", "ExportRsetInXls", "A2", "SELECT Conto, Importo, Data FROM Righe ORDER BY Data")
                                       Chiama("GestisciExcel", "SalvaXls", uscita)
                                   End Sub)

        Assert.Equal({"Save As"}, dialoghi)
        Assert.Equal(3, CInt(Campo("ModuliUniversali", "N_RigheRset").GetValue(Nothing)))
        Assert.Equal(3, CInt(Campo("ModuliUniversali", "N_ColRset").GetValue(Nothing)))
        Using cartella As New XLWorkbook(uscita)
            Dim foglio = cartella.Worksheet("ExpForm")
            Assert.Equal("Banca", foglio.Cell("A2").GetString())
            Assert.Equal(10.5, foglio.Cell("B2").GetDouble())
            Assert.Equal(New Date(2023, 2, 28), foglio.Cell("C3").GetDateTime())
            Assert.Equal("Banca", foglio.Cell("A4").GetString())
            Assert.True(foglio.Cell("A5").IsEmpty())
        End Using
    End Sub

    <Fact>
    Public Sub UnaQuerySenzaRigheNonScriveNullaENonSegnalaErrori()
        ApriCn(NuovoDb())

        Dim dialoghi = ConDialoghi(Sub()
                                       Chiama("GestisciExcel", "GetExcel", "C:\Coge\Files\ExpForm.xlsx")
                                       Chiama("GestisciExcel", "FocusSheet", "ExpForm")
                                       Chiama("GestisciExcel", "ExportRsetInXls", "A2", "SELECT Conto FROM Righe WHERE Importo > 100")
                                   End Sub)

        Assert.Empty(dialoghi)
        Assert.Equal(0, CInt(Campo("ModuliUniversali", "N_RigheRset").GetValue(Nothing)))
        Dim excel = CType(Campo("GestisciExcel", "MyXl").GetValue(Nothing), Microsoft.Office.Interop.Excel.Application)
        Assert.Null(excel.Cells(2, 1).Value)
        Chiama("GestisciExcel", "CloseExcel")
    End Sub

    <Fact>
    Public Sub LaGrigliaSiFiltraDallIntestazioneEToglieIlFiltro()
        Dim db = NuovoDb()
        Campo("ApriDbSede", "Nome_Server").SetValue(Nothing, Server)
        Campo("ApriDbSede", "Nome_ServerLocal").SetValue(Nothing, Server)
        Campo("ApriDbSede", "Nome_Db").SetValue(Nothing, "")
        Dim f As New Form With {.Width = 600, .Height = 300}
        Dim griglia As New DataGridView With {.Dock = DockStyle.Fill}
        f.Controls.Add(griglia)
        f.Show()
        Chiama("CaricaValoriControlli", "CaricaDGridView", griglia, "SELECT Conto, Importo FROM [" & db & "].dbo.Righe", Nothing, Nothing)
        Application.DoEvents()
        Dim righe = Function() griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).ToList()
        Assert.Equal(3, righe().Count)

        ' A click on the header's drop-down button lists the column's values; the user picks one.
        Dim intestazione = griglia.GetCellDisplayRectangle(0, -1, False)
        Clic(griglia, New MouseEventArgs(MouseButtons.Left, 1, intestazione.Right - 8, intestazione.Top + intestazione.Height \ 2, 0))
        Dim elenco = griglia.Controls.OfType(Of ListBox).Single()
        Assert.Equal({"(All)", "(Blanks)", "(NonBlanks)", "Banca", "Cassa"}, elenco.Items.Cast(Of String).ToArray())
        elenco.SelectedItem = "Banca"
        Clic(elenco, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Application.DoEvents()
        Assert.Equal({"Banca", "Banca"}, righe().Select(Function(r) CStr(r.Cells(0).Value)).ToArray())

        Chiama("DataGridViewAutoFilterColumnHeaderCell", "RemoveFilter", griglia)
        Application.DoEvents()
        Assert.Equal(3, righe().Count)
        f.Close()
    End Sub

    Private Shared Sub Clic(c As Control, e As MouseEventArgs)
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub
End Class
