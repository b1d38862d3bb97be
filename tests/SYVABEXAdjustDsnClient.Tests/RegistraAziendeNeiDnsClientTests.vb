Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Drives the client program's form FormRegistraAziendeNeiDns as a user does (password typed,
''' Enter in the server fields, the company list opened, a click on "Registra le aziende")
''' against the SQL Server stand-in named by C:\coge\NomeServer.txt, from the working folder that
''' holds C:/coge. The DSNs go through unixODBC to a test's own odbc.ini, the "SQL Server" driver
''' being registered with the stand-in shim as its setup library.
''' </summary>
Public Class RegistraAziendeNeiDnsClientTests
    Implements IDisposable

    Private Shared ReadOnly Forma As Type = Assembly.Load("SYVABEXAdjustDsnClient").GetType("SYVABEXAdjustDsnClient.FormRegistraAziendeNeiDns")
    Private Shared ReadOnly Server As String = File.ReadAllText("C:/coge/NomeServer.txt").Trim()
    Private Shared ReadOnly OdbcIni As String = Path.Combine(Path.GetTempPath(), "odbc-" & Guid.NewGuid().ToString("N"))
    ' The program rewrites the settings with the client login; they are put back after each test.
    Private ReadOnly Impostazioni As Dictionary(Of String, String) = Directory.GetFiles("C:/coge", "*.txt").ToDictionary(Function(n) n, Function(n) File.ReadAllText(n))

    Shared Sub New()
        Directory.CreateDirectory(OdbcIni)
        Dim shim = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Forma.Assembly.Location), "../../../../stubs/native/libwinapi.so"))
        File.WriteAllText(Path.Combine(OdbcIni, "odbcinst.ini"), "[SQL Server]" & vbLf & "Driver=" & shim & vbLf & "Setup=" & shim & vbLf)
        Environment.SetEnvironmentVariable("ODBCSYSINI", OdbcIni)
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(OdbcIni, "odbc.ini"))
        ' The client program finds the company register made by the server's installer.
        If Sql("master", "select name from master.dbo.sysdatabases where name = 'CoGeDatiAzienda'").Rows.Count = 0 Then
            Sql("master", "CREATE DATABASE [CoGeDatiAzienda]")
            Sql("CoGeDatiAzienda", "CREATE TABLE [link_programma] ([id] [int] IDENTITY (1, 1) NOT NULL, [NomeAzienda] [varchar] (255) NULL, " &
                "[Stringa_connessione_sql] [nvarchar] (255) NULL, [npw_access] [nvarchar] (255) NULL, [npw_sql] [nvarchar] (255) NULL, " &
                "[wzzip] [nvarchar] (255) NULL, [wzunzip] [nvarchar] (50) NULL, [Nserver] [nvarchar] (250) NULL, [dbname] [nvarchar] (50) NULL, " &
                "[nRoot] [nvarchar] (50) NULL, [Npassw] [nvarchar] (50) NULL, [ultimo] bit not null default '0', " &
                "[IndirizzoMdf] [nvarchar] (255) NULL, [IndirizzoLdf] [nvarchar] (255) NULL, [nometerminale] [nvarchar] (255) NULL)")
            Sql("CoGeDatiAzienda", "create table link_programmaTerminale (idAutonumber int NOT NULL IDENTITY (1, 1), Nometerminale nvarchar(255) null, ultimo int not null default 0)")
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Impostazioni
            File.WriteAllText(f.Key, f.Value)
        Next
    End Sub

    Private Shared Function Sql(db As String, testo As String, ParamArray valori() As Object) As DataTable
        Using c As New SqlConnection("Server=" & Server & ";Database=" & db & ";User Id=test;Password=test")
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

    ''' <summary>A company database, registered in link_programma as the installer leaves it.</summary>
    Private Shared Function Azienda(nome As String) As String
        Dim db = "Dsn" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Sql("master", "CREATE DATABASE [" & db & "]")
        Sql("cogedatiazienda", "insert into link_programma (NomeAzienda, dbname, npw_sql) values (@p0, @p1, 'npw_locale_sql.mdb')", nome, db)
        Return db
    End Function

    Private Shared Sub Evento(f As Form, metodo As String, controllo As String, e As EventArgs)
        Forma.GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f.Controls.Find(controllo, True)(0), e})
    End Sub

    ''' <summary>Opens the form, types the password and the two servers, each ended by Enter.</summary>
    Private Shared Function Apri(password As String) As Form
        Dim f = CType(Activator.CreateInstance(Forma, True), Form)
        f.Show()
        Application.DoEvents()
        f.Controls.Find("PWD", True)(0).Text = password
        For Each campo In {"TxtServer", "ServerLocale"}
            f.Controls.Find(campo, True)(0).Text = Server
            Evento(f, campo & "_KeyPress", campo, New KeyPressEventArgs(ChrW(13)))
        Next
        Return f
    End Function

    <Fact>
    Public Sub LaListaMostraLeAziendeDiLinkProgramma()
        Dim a = Azienda("Alfa"), b = Azienda("Beta")
        Dim f = Apri("segreta")
        Evento(f, "TxtDatabase_Enter", "TxtDatabase", EventArgs.Empty)
        Dim elenco = CType(CType(f.Controls.Find("TxtDatabase", True)(0), ComboBox).DataSource, DataTable)
        Dim nomi = elenco.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("dbname"))).ToList()
        Assert.Contains(a, nomi)
        Assert.Contains(b, nomi)
        f.Close()
    End Sub

    <Fact>
    Public Sub LaPasswordDigitataFinisceInNPasswEIDsnSonoScritti()
        Dim db = Azienda("Gamma")
        Dim f = Apri("segreta")
        f.Controls.Find("TxtDatabase", True)(0).Text = db
        f.Controls.Find("Nome_Az", True)(0).Text = "Gamma Srl"
        Evento(f, "CmdCancel_Click", "cmdCancel", EventArgs.Empty)
        ' The program ends here, and with it the company connection that Apri_Sede left open.
        CallByName(Forma.Assembly.GetType("SYVABEXAdjustDsnClient.ModuliUniversali").GetField("cn").GetValue(Nothing), "Close", CallType.Method)
        Dim riga = Sql("cogedatiazienda", "select NomeAzienda, nPassw from link_programma where dbname = @p0", db)
        Assert.Equal(1, riga.Rows.Count)
        Assert.Equal("Gamma Srl", riga.Rows(0)("NomeAzienda"))
        Assert.Equal("segreta", riga.Rows(0)("nPassw"))
        Assert.Contains("User Id=ClientNPW;Password=segreta;", CStr(Sql("CoGeDatiTemp", "select StringaCon from ConnAsync where Id = 1").Rows(0)(0)))
        Dim dsn = File.ReadAllText(Path.Combine(OdbcIni, "odbc.ini"))
        Assert.Contains("[Npw_server]", dsn)
        Assert.Contains("Database=" & db, dsn)
    End Sub
End Class
