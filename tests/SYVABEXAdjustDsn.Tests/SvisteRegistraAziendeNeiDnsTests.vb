Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Slips of FormRegistraAziendeNeiDns, seen as a user meets them: fields
''' typed and ended by Enter in the form's tab order, against the SQL Server stand-in.
''' </summary>
Public Class SvisteRegistraAziendeNeiDnsTests
    Private Shared ReadOnly Forma As Type = Assembly.Load("SYVABEXAdjustDsn").GetType("SYVABEXAdjustDsn.FormRegistraAziendeNeiDns")
    Private Shared ReadOnly Server As String = File.ReadAllText("C:/coge/NomeServer.txt").Trim()

    Private Shared Sub Sql(db As String, testo As String, ParamArray valori() As Object)
        Using c As New SqlConnection("Server=" & Server & ";Database=" & db & ";User Id=test;Password=test")
            c.Open()
            Using cm As New SqlCommand(testo, c)
                For i = 0 To valori.Length - 1
                    cm.Parameters.AddWithValue("@p" & i, valori(i))
                Next
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Sub Evento(f As Form, metodo As String, controllo As String, e As EventArgs)
        Forma.GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f.Controls.Find(controllo, True)(0), e})
    End Sub

    Private Shared Sub Scrivi(f As Form, campo As String, testo As String)
        f.Controls.Find(campo, True)(0).Text = testo
        Evento(f, campo & "_KeyPress", campo, New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>The shared server (Enter), a company picked in the list, the local server (Enter),
    ''' then Enter again in the company field: the company's name is read back from the register,
    ''' not looked up on the local server's string without a database.</summary>
    <Fact>
    Public Sub InvioSullAziendaDopoIlServerLocaleRileggeIlNome()
        Dim f = CType(Activator.CreateInstance(Forma, True), Form)
        f.Show()
        Application.DoEvents()
        Scrivi(f, "TxtServer", Server)
        Dim db = "Dsn" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Sql("cogedatiazienda", "insert into link_programma (NomeAzienda, dbname, npw_sql) values (@p0, @p1, 'npw_locale_sql.mdb')", "Delta", db)
        Scrivi(f, "TxtServer", Server)
        Dim elenco = CType(f.Controls.Find("txtDatabase", True)(0), ComboBox)
        elenco.SelectedIndex = CType(elenco.DataSource, DataTable).Rows.Cast(Of DataRow).ToList().FindIndex(Function(r) CStr(r("dbname")) = db)
        Evento(f, "txtDatabase_SelectionChangeCommitted", "txtDatabase", EventArgs.Empty)
        Scrivi(f, "ServerLocale", Server)
        f.Controls.Find("Nome_Az", True)(0).Text = ""
        Evento(f, "txtDatabase_KeyPress", "txtDatabase", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("Delta", f.Controls.Find("Nome_Az", True)(0).Text)
        f.Close()
    End Sub
End Class
