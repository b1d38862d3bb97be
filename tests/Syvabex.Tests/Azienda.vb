Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' A company made on the SQL Server stand-in the suite's way (CreaDBTemp for the company register
''' and CoGeDatiTemp, Sp_CreaTabelle for the company's tables, its head office, its entry in
''' link_programma) and opened as Apri_Sede opens it, once for the tests of a class; and what the
''' tests share: Syvabex's modules and default forms by name, SQL on the stand-in, the message
''' boxes a job shows.
''' </summary>
Public Class Azienda
    Public Shared ReadOnly Programma As Assembly = Assembly.Load("Syvabex")
    Public ReadOnly Db As String = "Sy" & Guid.NewGuid().ToString("N").Substring(0, 10)
    Public ReadOnly Id As Integer

    Shared Sub New()
        ' The program reads and writes dates the Italian way, as its users' machines do.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("it-IT")
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        ' The runner starts in the tests' build folder; the settings are in the working folder.
        Dim lavoro = Environment.GetEnvironmentVariable("PWD")
        If lavoro IsNot Nothing AndAlso Directory.Exists(Path.Combine(lavoro, "C:")) Then Directory.SetCurrentDirectory(lavoro)
    End Sub

    Public Shared Function Chiama(modulo As String, metodo As String, ParamArray argomenti() As Object) As Object
        Return Programma.GetType("Syvabex." & modulo, True, True).GetMethod(metodo, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.IgnoreCase).Invoke(Nothing, argomenti)
    End Function

    Public Shared Property Campo(modulo As String, nome As String) As Object
        Get
            Return Programma.GetType("Syvabex." & modulo, True, True).GetField(nome, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.IgnoreCase).GetValue(Nothing)
        End Get
        Set(valore As Object)
            Programma.GetType("Syvabex." & modulo, True, True).GetField(nome, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.IgnoreCase).SetValue(Nothing, valore)
        End Set
    End Property

    ''' <summary>The program's default instance of a form (My.Forms), as its own code names it.</summary>
    Public Shared Function Maschera(nome As String) As Form
        Dim forms = Programma.GetType("Syvabex.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty(nome, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).GetValue(forms), Form)
    End Function

    ''' <summary>Whether a form of that class shows, without creating it.</summary>
    Public Shared Function Visibile(nome As String) As Boolean
        Return Application.OpenForms.Cast(Of Form).Any(Function(f) String.Equals(f.GetType().Name, nome, StringComparison.OrdinalIgnoreCase) AndAlso f.Visible)
    End Function

    ''' <summary>A control of a form by name, as the designer names it.</summary>
    Public Shared Function Controllo(Of T As Control)(f As Form, nome As String) As T
        Return CType(f.Controls.Find(nome, True)(0), T)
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

    ''' <summary>Runs a job and answers each message box it shows (OK, or the answer given), as a
    ''' user would, returning their texts.</summary>
    Public Shared Function ModaliChiuse(lavoro As Action, Optional risposta As DialogResult = DialogResult.OK) As List(Of String)
        Dim testi As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       testi.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)))
                                       f.DialogResult = risposta
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            lavoro()
            Application.DoEvents()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return testi
    End Function

    ''' <summary>Raises one of a control's events through its own On... method, as the user's action
    ''' does.</summary>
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
                Sql("master", "CREATE DATABASE [" & Db & "]")
                Dim cnSynchro = Campo("ModuliUniversali", "cn_Synchro")
                If CInt(CallByName(cnSynchro, "State", CallType.Get)) <> 0 Then CallByName(cnSynchro, "Close", CallType.Method)
                CallByName(cnSynchro, "Open", CallType.Method, Campo("ApriDbSede", "ConnServer") & "database=" & Db)
                Chiama("CreaTabelle_14", "Sp_CreaTabelle", Db)
                CallByName(cnSynchro, "Close", CallType.Method)
            End Sub)
        Sql(Db, "insert into sede (IdSede, Città, IdStato) values (1, @p0, 1)", "Roma")
        Sql("cogedatiazienda", "insert into link_programma (NomeAzienda, dbname) values (@p0, @p1)", "Azienda " & Db, Db)
        Id = CInt(Sql("cogedatiazienda", "select id from link_programma where dbname = @p0", Db).Rows(0)(0))
    End Sub

    ''' <summary>Opens the company as Apri_Sede does for this computer's terminal.</summary>
    Public Sub Apri()
        Campo("ApriDbSede", "NomeUserNpw") = ""
        Campo("ApriDbSede", "NomePc") = Environment.MachineName.Split("."c)(0)
        ModaliChiuse(Sub() Chiama("ApriDbSede", "Apri_Sede", Id))
    End Sub
End Class
