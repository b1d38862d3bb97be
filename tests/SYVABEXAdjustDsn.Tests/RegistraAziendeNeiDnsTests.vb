Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Drives the program's form FormRegistraAziendeNeiDns as a user does (values typed in its
''' fields, Enter in the server fields, a company picked, a click on "Registra le aziende")
''' against the SQL Server stand-in named by C:\coge\NomeServer.txt, from the working folder that
''' holds C:/coge. The DSNs go through unixODBC to a test's own odbc.ini, the "SQL Server" driver
''' being registered with the stand-in shim as its setup library.
''' </summary>
Public Class RegistraAziendeNeiDnsTests
    Private Shared ReadOnly Forma As Type = Assembly.Load("SYVABEXAdjustDsn").GetType("SYVABEXAdjustDsn.FormRegistraAziendeNeiDns")
    Private Shared ReadOnly Server As String = File.ReadAllText("C:/coge/NomeServer.txt").Trim()
    Private Shared ReadOnly OdbcIni As String = Path.Combine(Path.GetTempPath(), "odbc-" & Guid.NewGuid().ToString("N"))

    Shared Sub New()
        Directory.CreateDirectory(OdbcIni)
        Dim shim = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Forma.Assembly.Location), "../../../../stubs/native/libwinapi.so"))
        File.WriteAllText(Path.Combine(OdbcIni, "odbcinst.ini"), "[SQL Server]" & vbLf & "Driver=" & shim & vbLf & "Setup=" & shim & vbLf)
        Environment.SetEnvironmentVariable("ODBCSYSINI", OdbcIni)
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(OdbcIni, "odbc.ini"))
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

    Private Shared Sub Scrivi(f As Form, campo As String, testo As String)
        f.Controls.Find(campo, True)(0).Text = testo
        Evento(f, campo & "_KeyPress", campo, New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Opens the form; the local instance then the shared server, each ended by Enter.</summary>
    Private Shared Function Apri() As Form
        Dim f = CType(Activator.CreateInstance(Forma, True), Form)
        f.Show()
        Application.DoEvents()
        Scrivi(f, "ServerLocale", Server)
        Scrivi(f, "TxtServer", Server)
        Return f
    End Function

    <Fact>
    Public Sub IlServerElencaLeAziendeEUnaSiSceglie()
        Apri().Close()
        Dim a = Azienda("Alfa"), b = Azienda("Beta")
        Dim f = Apri()
        Dim elenco = CType(f.Controls.Find("txtDatabase", True)(0), ComboBox)
        Dim nomi = CType(elenco.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("dbname"))).ToList()
        Assert.Contains(a, nomi)
        Assert.Contains(b, nomi)
        elenco.SelectedIndex = nomi.IndexOf(b)
        Evento(f, "txtDatabase_SelectionChangeCommitted", "txtDatabase", EventArgs.Empty)
        Assert.Equal("Beta", f.Controls.Find("Nome_Az", True)(0).Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub RegistrareUnAziendaAggiornaLaRigaEScriveIDsn()
        Apri().Close()
        Dim db = Azienda("Gamma")
        Dim f = Apri()
        f.Controls.Find("txtDatabase", True)(0).Text = db
        f.Controls.Find("Nome_Az", True)(0).Text = "Gamma Srl"
        Evento(f, "cmdCancel_Click", "cmdCancel", EventArgs.Empty)
        ' The program ends here, and with it the company connection that Apri_Sede left open.
        CallByName(Forma.Assembly.GetType("SYVABEXAdjustDsn.ModuliUniversali").GetField("cn").GetValue(Nothing), "Close", CallType.Method)
        Dim riga = Sql("cogedatiazienda", "select id, NomeAzienda from link_programma where dbname = @p0", db)
        Assert.Equal(1, riga.Rows.Count)
        Assert.Equal("Gamma Srl", riga.Rows(0)("NomeAzienda"))
        Assert.Equal(1, CInt(Sql("cogedatiazienda", "select count(*) from link_programmaTerminale where ultimo = @p0", riga.Rows(0)("id")).Rows(0)(0)))
        Dim dsn = File.ReadAllText(Path.Combine(OdbcIni, "odbc.ini"))
        Assert.Contains("[Npw_server]", dsn)
        Assert.Contains("Database=" & db, dsn)
        Assert.Contains("[Npw_Temp]", dsn)
        Assert.Equal(db, Sql("CoGeDatiTemp", "select NomeDB from UltimoServerAperto where Id = 1").Rows(0)(0))
    End Sub
End Class
