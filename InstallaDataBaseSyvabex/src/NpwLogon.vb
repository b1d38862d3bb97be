' Registers or reconfigures an ODBC data source for a SQL Server database with Windows
' authentication, and opens a connection to a temporary database on a remote server. CreateDSN and
' UpdateDSN build the same null-separated attribute list and differ only in the request flag
' passed to SQLConfigDataSourceW. Both show a message box and return False on failure.
' Apri_DbTempRemoto first opens the server-level connection string as a test, then reopens it with
' a database name appended, using cn_temp and S_C_Temp shared with the rest of the class.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class NpwLogon
    Inherits System.Windows.Forms.Form


    Private Function CreateDSN(ByVal NomeDsn As String, Server_Name As String, ByVal NomedataB As String) As Boolean
        CreateDSN = False

        Dim DsnName As String
        Dim serverName As String

        DsnName = NomeDsn
        serverName = Server_Name
        Dim connectstring As String
        ' Each keyword=value pair ends with a null character, the separator the ODBC installer API
        ' expects between attributes; the driver name is passed separately in the call.
        connectstring = "DSN=" & DsnName & Convert.ToChar(0)
        connectstring = connectstring & "Description=Database Npw" & Convert.ToChar(0)
        connectstring = connectstring & "Trusted_Connection=Yes" & Convert.ToChar(0)
        connectstring = connectstring & "Server=" & serverName & Convert.ToChar(0)
        connectstring = connectstring & "Database=" & NomedataB & Convert.ToChar(0)
        Dim created As Boolean
        created = SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_ADD_DSN, "SQL Server", connectstring)
        If Not created Then
            MessageBox.Show("Failed to create ODBC data source!!")
            Exit Function
        End If
        CreateDSN = True
    End Function

    Private Function UpdateDSN(ByVal NomeDsn As String, Server_Name As String, ByVal NomedataB As String) As Boolean
        UpdateDSN = False
        Dim DsnName As String
        Dim serverName As String

        DsnName = NomeDsn
        serverName = Server_Name
        Dim connectstring As String
        connectstring = "DSN=" & DsnName & Convert.ToChar(0)
        connectstring = connectstring & "Description= Database Npw" & Convert.ToChar(0)
        connectstring = connectstring & "Trusted_Connection=Yes" & Convert.ToChar(0)
        connectstring = connectstring & "Server=" & serverName & Convert.ToChar(0)
        connectstring = connectstring & "Database=" & NomedataB & Convert.ToChar(0)

        Dim created As Boolean
        ' ODBC_CONFIG_DSN changes the data source named by the DSN= attribute rather than adding a
        ' new one.
        created = SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_CONFIG_DSN, "SQL Server", connectstring)


        If Not created Then
            MessageBox.Show("Failed to update ODBC data source!!")
            Exit Function
        End If
        UpdateDSN = True
    End Function

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' The typed database name is appended to Sconnect even on cancel, with no separator added
        ' before it.
        Sconnect = Sconnect & "database=" & newDatabase.Text
        main_Renamed.Close()
        Close()
    End Sub


    Private Sub Apri_DbTempRemoto()
        If IsNothing.IsNt(ApriDbSede.ConnTempServerRemoto) Then Exit Sub
        ' Lets Close on a connection that is not open go on without raising an error.
        On Error Resume Next
        cn_temp.Close()

        S_C_Temp = ApriDbSede.ConnTempServerRemoto
        On Error GoTo L1
        cn_temp.Open(ApriDbSede.ConnTempServerRemoto)
        cn_temp.Close()
        ' The name is concatenated directly, so the remote connection string must already end
        ' where a new key can start.
        S_C_Temp = S_C_Temp & "database=" & "CoGeDatiTemp"
        On Error GoTo L0
        cn_temp.Open(S_C_Temp)
        Exit Sub
L0:
        MsgBox("Nessun accesso al DataBase Temp," & " impossibile continuare")
        Exit Sub
' If the server itself cannot be reached, the form closes; a failure at L0 only shows the message.
L1:
        MsgBox("Nessun accesso al DataBase Temp," & " impossibile continuare")
        Close()
    End Sub


End Class
