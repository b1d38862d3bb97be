Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection

''' <summary>
''' What the tests share: SQL on the SQL Server stand-in (the server named in the working folder's
''' C:\coge settings), a new company database for each test class registered in CoGeDatiAzienda
''' and opened through ApriDbSede.Apri_Sede as the splash opens it, the message boxes a job shows,
''' and the program itself started under the X display.
''' </summary>
Friend Module Ambiente
    Public Const Terminale As String = "TORTARELTEST"
    Private AziendeCreate As Boolean

    ''' <summary>The build folder of the tests (the runner reads them from a shadow copy).</summary>
    Private Function Cartella() As String
        Return Path.GetDirectoryName(New Uri(GetType(Ambiente).Assembly.CodeBase).LocalPath)
    End Function

    Public Function Sql(db As String, testo As String, ParamArray valori() As Object) As DataTable
        If ApriDbSede.Nome_Server = "" Then ApriDbSede.Leggi_Server()
        Using c As New SqlConnection("Server=" & ApriDbSede.Nome_Server & ";User Id=test;Password=test;Database=" & db)
            c.Open()
            Using cm As New SqlCommand(testo, c)
                For i = 0 To valori.Length - 1
                    cm.Parameters.AddWithValue("@p" & i, valori(i))
                Next
                Dim t As New DataTable
                t.Load(cm.ExecuteReader())
                Return t
            End Using
        End Using
    End Function

    ''' <summary>CoGeDatiAzienda made by the suite's own CreaCoGeAzienda.CreaDBAzienda, a new company
    ''' database with the tables of Azienda.sql (or of the schema file named, whose statements end
    ''' with ; or a GO line), its link_programma row, and cn opened on it by Apri_Sede. Returns the
    ''' database name.</summary>
    Public Function NuovaAzienda(Optional schema As String = "Azienda.sql") As String
        ApriDbSede.Leggi_Server()
        ApriDbSede.Leggi_ServerLocal()
        If Not AziendeCreate Then
            Dim trovato As Boolean
            CreaCoGeAzienda.CreaDBAzienda(trovato)
            AziendeCreate = True
        End If
        Dim nome = "TortaRelT" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Sql("master", "CREATE DATABASE [" & nome & "]")
        Dim righe = File.ReadAllLines(Path.Combine(Cartella(), schema))
        For Each istruzione In Text.RegularExpressions.Regex.Split(String.Join(vbLf, righe.Where(Function(r) Not r.StartsWith("--"))), ";|^GO\s*$", Text.RegularExpressions.RegexOptions.Multiline)
            If istruzione.Trim() <> "" Then Sql(nome, istruzione)
        Next
        Dim id = CInt(Sql("CoGeDatiAzienda", "INSERT INTO link_programma (NomeAzienda, dbname, npw_sql) VALUES (@p0, @p0, 'npw_locale_sql.mdb'); SELECT @@IDENTITY", nome).Rows(0)(0))
        ApriDbSede.NomePc = Terminale
        ApriDbSede.Id_Azienda = id
        ModaliChiuse(Sub() ApriDbSede.Apri_Sede(id))
        Return nome
    End Function

    ''' <summary>Runs a job and closes each message box it shows (as a user pressing OK would),
    ''' returning their texts.</summary>
    Public Function ModaliChiuse(lavoro As Action) As List(Of String)
        Dim testi As New List(Of String)
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       Dim campo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       testi.Add(CStr(campo?.GetValue(f)))
                                       f.DialogResult = DialogResult.OK
                                       f.Close()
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
        Return testi
    End Function

    ''' <summary>Disposes every form a test left open, without the Closed handlers that would open
    ''' the next form of the chain, and pumps the messages once: under Mono a closed form's window
    ''' stays on the X screen until then, where the next test that looks for windows finds it.</summary>
    Public Sub ChiudiForm()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Raises one of a control's events through its own On... method, as the user's
    ''' action does (a key, entering it, committing a combo choice).</summary>
    Public Sub Evento(controllo As Control, metodo As String, e As EventArgs)
        controllo.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(controllo, New Object() {e})
    End Sub

    Public Sub Tasto(controllo As Control, tasto As Char)
        Evento(controllo, "OnKeyPress", New KeyPressEventArgs(tasto))
    End Sub

    ''' <summary>Starts the program (TortaRel.exe under mono) from the working folder, on the X
    ''' display the tests run under.</summary>
    Public Function Programma() As Process
        Dim exe = Path.Combine(Cartella(), "TortaRel.exe")
        Dim psi As New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False, .WorkingDirectory = Directory.GetCurrentDirectory()}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(psi)
    End Function

    ''' <summary>Ids of the top-level windows whose title is titolo (xdotool).</summary>
    Public Function Finestre(titolo As String) As String()
        Dim psi As New ProcessStartInfo("xdotool", "search --onlyvisible --name ""^" & titolo & "$""") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(psi)
            Dim s = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s.Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    Public Sub Premi(finestra As String, tasto As String)
        Process.Start(New ProcessStartInfo("xdotool", "key --window " & finestra & " " & tasto) With {.UseShellExecute = False}).WaitForExit()
    End Sub
End Module
