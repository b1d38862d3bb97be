Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Makes a company on the SQL Server stand-in with the program's own routines (CreaDBTemp for the
''' company register and CoGeDatiTemp, Sp_CreaTabelle for the tables of the company database)
''' and registers it in link_programma, once for the tests of a class. Also what the tests share:
''' the program's modules and default forms by name, SQL on the stand-in, the message boxes a job
''' shows.
''' </summary>
Public Class Azienda
    Public Shared ReadOnly Programma As Assembly = Assembly.Load("ValmeRio")
    Public ReadOnly Db As String = "Vr" & Guid.NewGuid().ToString("N").Substring(0, 10)
    Public ReadOnly Id As Integer

    Shared Sub New()
        ' The program reads and writes dates the Italian way (dd/mm/yyyy), as its users' machines do.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("it-IT")
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        ' The runner starts in the tests' build folder; the settings are in the working folder.
        Dim lavoro = Environment.GetEnvironmentVariable("PWD")
        If lavoro IsNot Nothing AndAlso Directory.Exists(Path.Combine(lavoro, "C:")) Then Directory.SetCurrentDirectory(lavoro)
    End Sub

    Public Shared Function Modulo(nome As String) As Type
        Return Programma.GetType("ValmeRio." & nome, True, True)
    End Function

    Public Shared Function Chiama(modulo As String, metodo As String, ParamArray argomenti() As Object) As Object
        Return Azienda.Modulo(modulo).GetMethod(metodo, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.IgnoreCase).Invoke(Nothing, argomenti)
    End Function

    Public Shared Property Campo(modulo As String, nome As String) As Object
        Get
            Return Azienda.Modulo(modulo).GetField(nome, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.IgnoreCase).GetValue(Nothing)
        End Get
        Set(valore As Object)
            Azienda.Modulo(modulo).GetField(nome, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.IgnoreCase).SetValue(Nothing, valore)
        End Set
    End Property

    ''' <summary>The program's default instance of a form (My.Forms), as its own code names it.</summary>
    Public Shared Function Maschera(nome As String) As Form
        Dim forms = Programma.GetType("ValmeRio.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty(nome, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).GetValue(forms), Form)
    End Function

    ''' <summary>Whether the default instance of a form exists and shows, without creating it.</summary>
    Public Shared Function Visibile(nome As String) As Boolean
        Return Application.OpenForms.Cast(Of Form).Any(Function(f) String.Equals(f.GetType().Name, nome, StringComparison.OrdinalIgnoreCase) AndAlso f.Visible)
    End Function

    ''' <summary>Runs a statement on the stand-in, values as parameters @p0, @p1 ...</summary>
    Public Shared Function Sql(db As String, testo As String, ParamArray valori() As Object) As DataTable
        Using c As New SqlConnection("Server=" & File.ReadAllText("C:/coge/NomeServer.txt").Trim() & ";Database=" & db & ";User Id=test;Password=test")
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

    ''' <summary>Runs a job and closes each message box it shows, as a user pressing OK would,
    ''' returning their texts. As a user waits for a window to come up, it waits until the window
    ''' manager has given a shown form the focus and its Activated has run: on a slow machine that
    ''' comes late, and the next step finds the form unfilled (Avvio_budget fills its list of
    ''' projects there).</summary>
    Public Shared Function ModaliChiuse(lavoro As Action) As List(Of String)
        Dim testi As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       testi.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)))
                                       f.DialogResult = DialogResult.OK
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            lavoro()
            Application.DoEvents()
            Dim fine = Date.Now.AddSeconds(10)
            While (Form.ActiveForm Is Nothing OrElse Not Form.ActiveForm.Visible) AndAlso Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible) AndAlso Date.Now < fine
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            ' The focus is there; the Activated that it raises is still in the queue.
            Application.DoEvents()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return testi
    End Function

    ''' <summary>Raises one of a control's events through its own On... method, as the user's
    ''' action does (a key, committing a combo choice).</summary>
    Public Shared Sub Evento(controllo As Control, metodo As String, e As EventArgs)
        controllo.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(controllo, New Object() {e})
    End Sub

    ''' <summary>Disposes every form a test left open, without the Closed handlers that would open
    ''' the next form of the chain.</summary>
    Public Shared Sub ChiudiForm()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
    End Sub

    Public Sub New()
        ModaliChiuse(
            Sub()
                Chiama("ApriDbSede", "Leggi_Server")
                Chiama("ApriDbSede", "Leggi_ServerLocal")
                Chiama("CreaDataBaseTemp", "CreaDBTemp")
                ' The company database, then its tables made as CreaArchivio makes an archive's.
                Sql("master", "CREATE DATABASE [" & Db & "]")
                Dim cnSynchro = Campo("ModuliUniversali", "cn_Synchro")
                If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
                CallByName(cnSynchro, "Open", CallType.Method, Campo("ApriDbSede", "ConnServer") & "database=" & Db)
                Chiama("CreaTabelle_14", "Sp_CreaTabelle", Db)
                CallByName(cnSynchro, "Close", CallType.Method)
            End Sub)
        ' The company's own office, which the installer writes and IdSedeGlobal reads.
        Sql(Db, "insert into sede (IdSede, Città, IdStato) values (1, @p0, 1)", "Roma")
        Sql("cogedatiazienda", "insert into link_programma (NomeAzienda, dbname) values (@p0, @p1)", "Azienda " & Db, Db)
        Id = CInt(Sql("cogedatiazienda", "select id from link_programma where dbname = @p0", Db).Rows(0)(0))
    End Sub
End Class
