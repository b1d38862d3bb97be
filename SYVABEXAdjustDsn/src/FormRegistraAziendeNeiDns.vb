' Lets the user point the program at a remote SQL Server and a company database listed in its
' cogedatiazienda catalog, plus a local SQL Server, and then saves that choice. Pressing Enter or
' Tab walks the fields in order. First the remote server is tested and the company list is loaded
' into the database combo. Then the chosen row's Id goes into C_id and its company name into
' Nome_Az, and finally the local server is tested. Each check rebuilds the ODBC strings in
' sConnect and Sconnect1 and copies them into the ConnRemota and ConnLocale boxes, which
' cmdCancel_Click later reads when it writes the catalog rows, the C:\Coge text files, two user
' ODBC DSNs and the tables of the local CoGeDatiTemp database.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Runtime.InteropServices

Friend Class FormRegistraAziendeNeiDns
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	
	''' <summary>
	''' Unicode entry point of the ODBC installer API. fRequest is passed as a 16-bit value to match
	''' the WORD parameter, and the Boolean result is False when the DSN operation fails.
	''' </summary>
	<DllImport("ODBCCP32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
	Private Shared Function SQLConfigDataSourceW(ByVal hwndParent As IntPtr, ByVal fRequest As RequestFlags, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Boolean
	End Function

	''' <summary>
	''' ANSI entry point; a ByVal String in a Declare lets the API write into the caller's buffer,
	''' and nSize goes in as the buffer length and comes back as the number of characters written.
	''' </summary>
	Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
	
	''' <summary>
	''' ODBC installer request codes; the plain ADD/CONFIG/REMOVE codes act on user DSNs and the SYS
	''' codes on system DSNs, and only ODBC_ADD_DSN and ODBC_CONFIG_DSN are used below.
	''' </summary>
	Private Enum RequestFlags As UShort
		ODBC_ADD_DSN = 1
		ODBC_CONFIG_DSN = 2
		ODBC_REMOVE_DSN = 3
		ODBC_ADD_SYS_DSN = 4
		ODBC_CONFIG_SYS_DSN = 5
		ODBC_REMOVE_SYS_DSN = 6
		ODBC_REMOVE_DEFAULT_DSN = 7
	End Enum
	
	Const SQL_SUCCESS As Integer = 0
	Const SQL_FETCH_NEXT As Integer = 1
	''' <summary>
	''' ODBC connection string for the current server without a database key, always ending in ";"
	''' so "database=..." can be appended directly; rebuilt by every check routine.
	''' </summary>
	Dim sConnect As String
	''' <summary>
	''' Usually sConnect plus "database=cogedatiazienda", but Nome_Az_Enter and ControllaSL leave it
	''' equal to sConnect; CaricaAziende refuses to run while it is empty.
	''' </summary>
	Dim Sconnect1 As String
	
	''' <summary>
	''' Database text saved by ControllaS before CaricaAziende rebinds the combo and clears its
	''' text, so the typed name can be put back afterwards.
	''' </summary>
	Dim Nome_DataBase As String
	
	Dim StrincaCon As String
	
	''' <summary>
	''' Id of the link_programma row last committed in the database combo; read by
	''' txtDatabase_KeyPress and reset to 0 once a save completes.
	''' </summary>
	Dim C_id As Double
	
	''' <summary>
	''' Attributes are passed as a block of NUL-separated key=value pairs; the trailing Chr(0) plus
	''' the terminator added by string marshaling gives the double NUL the API needs to find the end
	''' of the list. The DSN uses the "SQL Server" driver with Windows authentication, so no user or
	''' password is stored. Failure returns False without a message.
	''' </summary>
	Private Function CreateDSN(ByVal NomeDsn As String, ByVal Server_Name As String, ByVal NomedataB As String) As Boolean
		'
		' Function: CreateDSN
		'
		' Description: Creates a new data source.
		'
		' Arguments:   NomeDsn     - the name of the new DSN
		'              Server_Name - the target database server
		'              NomedataB   - the target database
		'
		
		Dim nRet As Integer
		Dim sAttributes As String
		Dim sName As String
		Dim sServer As String
		Dim sDB As String
		
		sName = NomeDsn
		sServer = Server_Name
		sDB = NomedataB
		
		'' Specify DSN, Desc, Server and DB as attributes to pass to the API function
		sAttributes = "DSN=" & sName & Chr(0)
        sAttributes = sAttributes & "Description=Database Npw" & Chr(0)
		sAttributes = sAttributes & "Trusted_Connection=Yes" & Chr(0)
		sAttributes = sAttributes & "Server=" & sServer & Chr(0)
		sAttributes = sAttributes & "Database=" & sDB & Chr(0)
		
		'' Call the ODBC API to create a new data source
        nRet = SQLConfigDataSourceW(Nothing, RequestFlags.ODBC_ADD_DSN, "SQL Server", sAttributes)
        If nRet = 0 Then
        End If
        Return nRet <> 0
		
	End Function
	
	''' <summary>
	''' Same attribute block as CreateDSN, but sent with ODBC_CONFIG_DSN so an existing user DSN of
	''' that name is rewritten. Unlike CreateDSN it shows a message box when the call fails.
	''' </summary>
	Private Function UpdateDSN(ByVal NomeDsn As String, ByVal Server_Name As String, ByVal NomedataB As String) As Boolean
		'
		' Function: UpdateDSN
		'	
		' Description: Updates an existing data source.
		'
		' Arguments:   NomeDsn     - the name of the DSN
		'              Server_Name - the target database server
		'              NomedataB   - the target database
		'
		
		Dim nRet As Integer
		Dim sAttributes As String
		Dim sName As String
		Dim sServer As String
		Dim sDB As String
		
		sName = NomeDsn
		sServer = Server_Name
		sDB = NomedataB
		
		'' Specify DSN, Desc, Server and DB as attributes to pass to the API function
		sAttributes = "DSN=" & sName & Chr(0)
        sAttributes = sAttributes & "Description= Database Npw" & Chr(0)
		sAttributes = sAttributes & "Trusted_Connection=Yes" & Chr(0)
		sAttributes = sAttributes & "Server=" & sServer & Chr(0)
		sAttributes = sAttributes & "Database=" & sDB & Chr(0)
		
		'' Call the ODBC API to update the data source
        nRet = SQLConfigDataSourceW(Nothing, RequestFlags.ODBC_CONFIG_DSN, "SQL Server", sAttributes)
        If nRet = 0 Then
            MessageBox.Show("Failed to update ODBC data source!!")
        End If
        ' The Boolean API result is widened into an Integer first, so True arrives as -1 and False
        ' as 0; comparing with zero turns it back into the function result.
        Return nRet <> 0
		
	End Function

    Private Sub cboDrivers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CboDrivers.Click
        ' Enables the remote server box once a driver is chosen; the Focus call runs under Resume
        ' Next so an error in it cannot stop the handler.
        If Not IsNt(CboDrivers.Text) Then
            TxtServer.Enabled = True
            On Error Resume Next
            TxtServer.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Performs the whole registration: validates the four fields, records the database in
    ''' link_programma and this machine's choice in link_programmaTerminale, writes the server
    ''' files, creates the DSNs, rebuilds the tables of CoGeDatiTemp on the local server and closes
    ''' the form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Dim Ritorno As Boolean

        ' ConnRemota and ConnLocale are filled only by the server checks (ControllaS, ControllaDb,
        ' Nome_Az_Enter, ControllaSL), so an empty box sends focus back to the server field that
        ' produces it.
        NomeFolderTemp = "C:\Coge\Files"
        If IsNt(txtDatabase.Text) Then
            txtDatabase.Focus()
            Exit Sub
        End If
        If IsNt(Nome_Az.Text) Then
            Nome_Az.Focus()
            Exit Sub
        End If
        If IsNt(ConnRemota.Text) Then
            TxtServer.Focus()
            Exit Sub
        End If
        If IsNt(ConnLocale.Text) Then
            ServerLocale.Focus()
            Exit Sub
        End If
        ' cn may or may not be open here; closing it under Resume Next ensures the test open below
        ' starts from a closed connection.
        On Error Resume Next
        cn.Close()

        ' Test connection to the remote server without a database. A failure goes to Errori, which
        ' shows the error, restores the cursor and leaves nothing written.
        On Error GoTo Errori
        cn.Open(ConnRemota.Text)
        cn.Close()

        GoTo L1
Errori:
        MsgBox(Err.Description)
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
L1:

        ' ConnRemota ends with ";", so the database key can be appended directly; this open still
        ' uses the Errori handler.
        cn.Open(ConnRemota.Text & "DATABASE=cogedatiazienda")
        ' From here the Multi label falls through to ErroreTemp's Resume Next, so every later
        ' error is skipped and the following statement runs.
        On Error GoTo Multi
        ' Quotes in the name are doubled to keep the literal intact, but LIKE still treats % and _
        ' typed in the name as wildcards. An existing match is updated in place; otherwise a new
        ' row is added.
        rrcd1.Open("Select * from link_programma where dbname like '" & Replace(txtDatabase.Text, "'", "''") & "'" & " ORDER BY dbname", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

        If Not rrcd1.EOF Then
            rrcd1.MoveFirst()
        Else
            rrcd1.AddNew()
        End If


        Dim rsInd As New ADODB.Recordset
        Dim id As Integer
        Dim locale As Integer
        Dim lunghezza As Integer
        Dim dummy As String
        Dim Nomef As String
        With rrcd1
            .Fields("Nserver").Value = TxtServer.Text
            .Fields("dbname").Value = txtDatabase.Text
            .Fields("Stringa_connessione_sql").Value = .Fields("dbname").Value
            .Fields("NomeAzienda").Value = Nome_Az.Text
            .Fields("nRoot").Value = ""
            .Fields("nPassw").Value = ""
            .Update()
            ' The Id of the saved row is read back after Update and later stored as this
            ' terminal's Ultimo value.
            id = .Fields("Id").Value
            .Close()
        End With
        ApriDbSede.NomePc = Space(255)
        dummy = Space(255)
        lunghezza = 255
        ' Machine name through an ANSI buffer of 255 spaces; the API ends the name with a NUL, and
        ' everything before it is kept. For "PC01" followed by Chr(0), InStr returns 5 and Left
        ' keeps 4 characters.
        locale = GetComputerName(dummy, lunghezza)

        NomePcOri = Strings.Left(dummy, InStr(dummy, Chr(0)) - 1)

        ApriDbSede.NomeLink = NomePcOri

        ApriDbSede.NomePc = Strings.Left(dummy, InStr(dummy, Chr(0)) - 1)

        ApriDbSede.Stringa = Controlla_Likestringa(ApriDbSede.NomePc)
        sql = "Select * from link_programmaTerminale"
        sql = sql & vbCrLf & " where  "
        ' One link_programmaTerminale row per terminal name; it is created when missing and its
        ' Ultimo column is set to the company Id saved above.
        sql = sql & vbCrLf & " nometerminale like '" & ApriDbSede.Stringa & "'"
        If (Not (IsNt(id)) And Not (IsNt(ApriDbSede.Stringa))) Then
            With rsInd
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    .AddNew()
                    .Fields("nometerminale").Value = ApriDbSede.NomePc
                End If
                .Fields("Ultimo").Value = id
                .Update()
                .Close()
            End With
        End If

        ' Errors are ignored from here on. Each connection string is written to two files and the
        ' server names to their own files, the same names the server checks write.
        On Error Resume Next
        cn.Close()
        Nomef = "C:\Coge\Leggi_Server.txt"
        ScritturaTesto(Nomef, ConnRemota.Text)
        Nomef = "C:\Coge\IndirizzoServer.txt"
        ScritturaTesto(Nomef, ConnRemota.Text)
        Nomef = "C:\coge\NomeServer.txt"
        ScritturaTesto(Nomef, TxtServer.Text)
        Nomef = "C:\Coge\Leggi_ServerLocal.txt"
        ScritturaTesto(Nomef, ConnLocale.Text)
        Nomef = "C:\Coge\IndirizzoServerLocal.txt"
        ScritturaTesto(Nomef, ConnLocale.Text)
        Nomef = "C:\Coge\NomeServerLocal.txt"
        ScritturaTesto(Nomef, ServerLocale.Text)
        CreaDataBaseTemp.CreaDBTemp()

        ' Without a saved Id the remaining setup is skipped, while the files and the call above
        ' have already run.
        If IsNt(id) Then Exit Sub
        AccessProcessKill()
        ApriDbSede.Apri_Sede(ApriDbSede.Id_Azienda)
        NomeContabilità = "Partitadoppia"
        ApriDbSede.Nome_Db = txtDatabase.Text
        ApriDbSede.Nome_Server = TxtServer.Text
        ApriDbSede.Nome_ServerLocal = ServerLocale.Text
        On Error Resume Next

        Nomef = "Npw_Temp"
        ' Add then update: the update sends the same attributes, so when it succeeds the DSN ends
        ' with these values whether or not the add went through. Npw_Temp targets CogeDatiTemp on
        ' the local server; Npw_server targets the chosen company database on the remote server.
        Ritorno = CreateDSN(Nomef, ApriDbSede.Nome_ServerLocal, "CogeDatiTemp")
        Ritorno = UpdateDSN(Nomef, ApriDbSede.Nome_ServerLocal, "CogeDatiTemp")
        If IsNt(ApriDbSede.Nome_Db) = False Then
            On Error Resume Next
            Nomef = "Npw_server"
            Ritorno = CreateDSN(Nomef, ApriDbSede.Nome_Server, ApriDbSede.Nome_Db)
            Ritorno = UpdateDSN(Nomef, ApriDbSede.Nome_Server, ApriDbSede.Nome_Db)
        End If


        Cursor = System.Windows.Forms.Cursors.Default
        On Error Resume Next
        Call Close_rrcd()
        cn_temp.Close()
        On Error GoTo ErroreTemp
        ' The local connection string from ApriDbSede has the database key appended; failures here
        ' and below fall through to Resume Next.
        cn_temp.Open(ApriDbSede.ConnServerLocale & "database=CoGeDatiTemp")

        ' Dropping first means IndirizziServers is always recreated empty with the current column
        ' layout. If it does not exist, the drop error is skipped.
        cn_temp.Execute("drop table IndirizziServers")

        sql = "create table IndirizziServers  ("
        sql = sql & vbCrLf & " Id int not null ,"
        sql = sql & vbCrLf & " Indirizzo nvarchar(50) not null,"
        sql = sql & vbCrLf & " NomeServer nvarchar(500) not null,"
        sql = sql & vbCrLf & " LeggiServer nvarchar(500) not null,"
        sql = sql & vbCrLf & " NomeServerLocal nvarchar(500) not null,"
        sql = sql & vbCrLf & " LeggiServerLocal nvarchar(500) not null"
        sql = sql & vbCrLf & ")"
        cn_temp.Execute(sql)

        ' If ConnAsync already exists, this CREATE fails and is skipped, and the existing table is
        ' reused: its first row is overwritten, or a row is added when it is empty.
        sql = "create table ConnAsync  ("
        sql = sql & vbCrLf & " Id int not null ,"
        sql = sql & vbCrLf & " NomeServer nvarchar(500) not null,"
        sql = sql & vbCrLf & " StringaCon nvarchar(500) not null"
        sql = sql & vbCrLf & ")"
        cn_temp.Execute(sql)

        With rrcd1
            .Open("ConnAsync", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then .AddNew()
            .Fields("Id").Value = 1
            .Fields("NomeServer").Value = TxtServer.Text
            ' This string carries no Driver key; it is a SqlClient-style string for the remote
            ' server with Windows authentication.
            ApriDbSede.Stringa = "Server=" & TxtServer.Text & ";Trusted_Connection = yes"
            .Fields("StringaCon").Value = ApriDbSede.Stringa
            .Update()
            .Close()

        End With
        cn_temp.Execute("delete from IndirizziServers")
        ' Created only when missing for the same reason as ConnAsync; row ID 1 is then upserted
        ' below so the table keeps a single "last opened" row.
        sql = "create table UltimoServerAperto  ("
        sql = sql & vbCrLf & " Id int not null ,"
        sql = sql & vbCrLf & " Indirizzo nvarchar(50) not null,"
        sql = sql & vbCrLf & " NomeServer nvarchar(500) not null,"
        sql = sql & vbCrLf & " NomeDB nvarchar(500) not null"
        sql = sql & vbCrLf & ")"
        cn_temp.Execute(sql)
        With rrcd1
            ' Two fixed rows: Id 1 is the shared network server and Id 2 is the local server. Each
            ' holds a server name and a connection string for both the main and the local side.
            .Open("indirizziservers", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .AddNew()
            .Fields("Id").Value = 1
            .Fields("Indirizzo").Value = "Server Condiviso in Rete"
            .Fields("nomeserver").Value = TxtServer.Text
            .Fields("nomeserverlocal").Value = ServerLocale.Text
            .Fields("LeggiServer").Value = ApriDbSede.ConnServer
            .Fields("LeggiServerLocal").Value = ApriDbSede.ConnServerLocale
            .Update()
            .AddNew()
            .Fields("Id").Value = 2
            .Fields("Indirizzo").Value = "Server Locale"
            .Fields("nomeserver").Value = ServerLocale.Text
            .Fields("nomeserverlocal").Value = ServerLocale.Text
            .Fields("LeggiServer").Value = ApriDbSede.ConnServerLocale
            .Fields("LeggiServerLocal").Value = ApriDbSede.ConnServerLocale
            .Update()
            .Close()
            .Open("select * from UltimoServerAperto where ID = 1", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then .AddNew()
            .Fields("id").Value = 1
            .Fields("Indirizzo").Value = "Ultimo accesso al Server"
            .Fields("nomeserver").Value = TxtServer.Text
            .Fields("NomeDb").Value = txtDatabase.Text
            .Update()
            .Close()

        End With
        ' Clearing C_id means a later Enter in the database box won't reload the company that was
        ' just saved.
        C_id = 0
        AccessProcessKill()
        StampeBilanci1_14.CreaStampaSerieRegistrazionePdDataTransazione(1, 0, False, 0, 0, 0)
        CollegaTabelleLinked.RefreshLinks()
        Me.Close()
        Exit Sub
Multi:
ErroreTemp:
        Resume Next

    End Sub

    ''' <summary>
    ''' Closes the form without saving anything.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Restores the last saved servers and company into the fields and prepares sConnect and
    ''' Sconnect1 for the stored remote server; all errors up to the Errori section are ignored.
    ''' </summary>
    Private Sub FormRegistraAziendeNeiDns_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim locale As Integer
        Dim dummy As String
        Dim lunghezza As Integer
        On Error Resume Next
        Me.CboDrivers.Enabled = True
        Me.TxtServer.Enabled = True
        Me.txtDatabase.Enabled = True
        Me.Nome_Odbc.Enabled = True
        Me.Nome_Az.Enabled = True

        Me.txtDatabase.Enabled = True


        Me.Nome_Az.Enabled = True

        Me.TxtServer.Enabled = True

        Me.CboDrivers.Enabled = True

        Me.Nome_Odbc.Enabled = True

        ApriDbSede.Stringa = ApriDbSede.Leggi_Server
        ApriDbSede.ConnServer = ApriDbSede.Stringa
        ' The server name is copied only when a stored remote connection exists; otherwise
        ' TxtServer keeps its designer value.
        If IsNt(ApriDbSede.ConnServer) = False Then
            If IsNt(ApriDbSede.Nome_Server) = False Then
                TxtServer.Text = ApriDbSede.Nome_Server
            Else
                TxtServer.Text = ""
            End If
        End If
        ApriDbSede.Stringa = ApriDbSede.Leggi_ServerLocal
        CboDrivers.Text = "SQL Server"
        Nome_Odbc.Text = "Npw_Server"
        ServerLocale.Text = ApriDbSede.Nome_ServerLocal
        On Error Resume Next
        ApriDbSede.NomePc = Space(255)
        dummy = Space(255)
        lunghezza = 255
        locale = GetComputerName(dummy, lunghezza)

        NomePcOri = Strings.Left(dummy, InStr(dummy, Chr(0)) - 1)

        ApriDbSede.NomePc = Strings.Left(dummy, InStr(dummy, Chr(0)) - 1)
        ' With TxtServer "SRV1" this gives "Driver=SQL
        ' Server;Server=SRV1;UID=;PWD=;Trusted_Connection=yes;"; the empty UID and PWD keys plus
        ' the trusted flag select Windows authentication.
        sConnect = ""
        sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
        sConnect = sConnect & "Server=" & TxtServer.Text & ";"
        sConnect = sConnect & "UID=" & ";"
        sConnect = sConnect & "PWD=" & ";"
        Dim sTrusted As String
        sTrusted = "Trusted_Connection=yes;"
        sConnect = sConnect & sTrusted
        Sconnect1 = sConnect & "database=cogedatiazienda"


        On Error Resume Next


        On Error GoTo Errori
        ' Falls back to the literal "Azienda" when no company name is stored.
        If Not IsNt(ApriDbSede.Nome_Azienda) Then
            Nome_Az.Text = ApriDbSede.Nome_Azienda
        Else
            Nome_Az.Text = "Azienda"
        End If
        GoTo Fine
Errori:
        MsgBox(Err.Description)
        Resume Next
Fine:

    End Sub
    ''' <summary>
    ''' Fills the database combo from link_programma on the remote server through a SqlClient
    ''' connection, showing dbname and keeping Id as the value read by
    ''' txtDatabase_SelectionChangeCommitted. Both guards need the server to have been set by Load
    ''' or a server check.
    ''' </summary>
    Private Sub CaricaAziende()


        If IsNt(Sconnect1) Then Exit Sub
        If IsNt(TxtServer.Text) Then Exit Sub
        On Error Resume Next
        ApriDbSede.Nome_Db = "CogedatiAzienda"
        If Apri_Cs1Azienda() = False Then
            GoTo Errori
        End If
        Dim Dt As DataTable = New DataTable
        Dt = New System.Data.DataTable
        Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("Select Id , dbname  from link_programma ORDER BY dbname", cs)
        Dim adp As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)

        Dt.Clear()
        Dt.Load(cm.ExecuteReader())
        With txtDatabase
            .DataSource = Dt
            .DisplayMember = "dbname"
            .ValueMember = "ID"
        End With
        cs.Close()
        ' Binding selects the first row; clearing the text leaves the field empty, which is why
        ' ControllaS saves the typed name first.
        txtDatabase.Text = ""
        Exit Sub
Errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Tries to write the current sql text to query.txt in the given folder and deletes the file if
    ''' it appears; any file error jumps to Err and exits. File number 1 is used directly.
    ''' </summary>
    Private Function TestFolder(ByRef Stringa As String) As Boolean
        TestFolder = False
        On Error GoTo Err
        FileOpen(1, Stringa & "\query.txt", OpenMode.Output)
        Print(1, sql)
        FileClose(1)
        If Dir$(Stringa & "\query.txt") <> "" Then
            Kill(Stringa & "\query.txt")
        End If
        Exit Function
Err:

    End Function

    ''' <summary>
    ''' When focus reaches the company box, looks up the typed database in link_programma and shows
    ''' its company name. It needs both the database and server fields; an empty one gets focus
    ''' instead.
    ''' </summary>
    Private Sub Nome_Az_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome_Az.Enter
        Dim sTrusted As String
        If IsNt(txtDatabase.Text) Then
            txtDatabase.Focus()
            Exit Sub
        End If

        If IsNt(TxtServer.Text) Then
            TxtServer.Focus()
            Exit Sub
        End If



        sConnect = ""
        Sconnect1 = ""
        sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
        sConnect = sConnect & "Server=" & TxtServer.Text & ";"
        Sconnect1 = Sconnect1 & "Driver=" & CboDrivers.Text & ";"
        Sconnect1 = Sconnect1 & "Server=" & TxtServer.Text & ";"
        sConnect = sConnect & "UID=" & ";"
        sConnect = sConnect & "PWD=" & ";"
        Sconnect1 = Sconnect1 & "UID=" & ";"
        Sconnect1 = Sconnect1 & "PWD=" & ";"

        sTrusted = "Trusted_Connection=yes;"
        sConnect = sConnect & sTrusted
        ' Sconnect1 is overwritten with sConnect here, so it ends without a database key.
        Sconnect1 = sConnect

        On Error Resume Next
        cn_Aziende.Close()

        ' A failed connection goes to Multi, which shows the error and resumes at Errori so the
        ' text is still selected; after the open, query errors are simply skipped.
        On Error GoTo Multi
        ConnRemota.Text = sConnect
        cn_Aziende.Open(sConnect & "database=cogedatiazienda;")

        On Error Resume Next
        sql = "Select * from link_programma "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " dbname like '" & Replace(txtDatabase.Text, "'", "''") & "'"

        Dim rsAz As ADODB.Recordset = New ADODB.Recordset
        rsAz.Open(sql, cn_Aziende, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsAz.EOF Then
        Else
            rsAz.MoveFirst()
            If Not IsNt(rsAz.Fields("dbname")) Then
                Nome_Az.Text = rsAz.Fields("NomeAzienda").Value
            End If
        End If
        rsAz.Close()
        cn_Aziende.Close()


' Reached by normal fall-through as well as from Multi; it selects the whole company name so
' typing replaces it.
Errori:
        Nome_Az.SelectionStart = 0
        Nome_Az.SelectionLength = Len(Nome_Az.Text)
        Exit Sub
Multi:
        MsgBox(Err.Description)
        Resume Errori

    End Sub

    Private Sub Nome_Az_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome_Az.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) is swallowed and moves focus on, giving the order DSN name,
        ' company name, local server.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ServerLocale.Focus()
        End If

    End Sub

    Private Sub Nome_Az_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome_Az.Leave
        ' An empty company name is refused by pulling focus back.
        If IsNt(Nome_Az.Text) Then
            MsgBox("Inserire un valore")
            Nome_Az.Focus()
        Else

        End If

    End Sub

    Private Sub Nome_Odbc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome_Odbc.Enter
        Nome_Odbc.SelectionStart = 0
        Nome_Odbc.SelectionLength = Len(Nome_Odbc.Text)

    End Sub

    Private Sub Nome_Odbc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome_Odbc.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Nome_Az.Focus()
        End If

    End Sub

    Private Sub Nome_Odbc_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome_Odbc.Leave
        ' An empty DSN name is refused the same way.
        If IsNt(Nome_Odbc.Text) Then
            MsgBox("Inserire un valore")
            Nome_Odbc.Focus()
        Else

        End If

    End Sub

    Private Sub ServerLocale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ServerLocale.Enter
        ServerLocale.SelectionStart = 0
        ServerLocale.SelectionLength = Len(ServerLocale.Text)

    End Sub

    Private Sub ServerLocale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ServerLocale.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' The save button gets focus, and the local temporary database is prepared, only after
            ' the local server answers.
            If ControllaSL() Then
                cmdCancel.Focus()
                CreaDataBaseTemp.CreaDBTemp()
            Else
                ServerLocale.Focus()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Tests the local server named in ServerLocale with the same trusted ODBC string layout. On
    ''' success it stores the string in ConnLocale and in three local files and returns True; on
    ''' failure it shows the error and returns False.
    ''' </summary>
    Private Function ControllaSL() As Boolean
        ControllaSL = False
        If IsNt(ServerLocale.Text) Then
            MsgBox("Inserire il nome del Server")
            ServerLocale.Focus()
            Exit Function
        End If


        Dim sTrusted As String
        sConnect = ""
        Sconnect1 = ""
        sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
        sConnect = sConnect & "Server=" & ServerLocale.Text & ";"
        sConnect = sConnect & "UID=" & ";"
        sConnect = sConnect & "PWD=" & ";"
        Sconnect1 = Sconnect1 & "UID=" & ";"
        Sconnect1 = Sconnect1 & "PWD=" & ";"
        sTrusted = "Trusted_Connection=yes;"
        sConnect = sConnect & sTrusted
        ' Replaces the partial Sconnect1 built above, so ConnLocale gets the full local string
        ' without a database key.
        Sconnect1 = sConnect

        On Error GoTo Errori
        ConnLocale.Text = Sconnect1

        cn.Open(Sconnect1)
        cn.Close()
        Dim Nomef As String
        Nomef = "C:\Coge\Leggi_ServerLocal.txt"
        ScritturaTesto(Nomef, ConnLocale.Text)
        Nomef = "C:\Coge\IndirizzoServerLocal.txt"
        ScritturaTesto(Nomef, ConnLocale.Text)
        Nomef = "C:\Coge\NomeServerLocal.txt"
        ScritturaTesto(Nomef, ServerLocale.Text)
        ControllaSL = True
        Exit Function
Errori:
        MsgBox("Server" & vbCrLf & Err.Description)

    End Function

    ''' <summary>
    ''' SelectedValue holds the row's Id because of ValueMember. The row is re-read to show its
    ''' dbname and company name, and focus then moves to Nome_Az.
    ''' </summary>
    Private Sub txtDatabase_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDatabase.SelectionChangeCommitted
        If txtDatabase.SelectedValue Is Nothing Then Return

        C_id = txtDatabase.SelectedValue

        ' sConnect must already hold the remote server from Load or a server check, since the
        ' lookup connection is built from it.
        Sconnect1 = sConnect & "DataBase=cogedatiazienda"

        If IsNt(C_id) = False Then
            With txtDatabase
                cn.Open(Sconnect1)
                ' The Id is concatenated as a number, e.g. C_id 12 gives "where id = 12".
                rrcd1.Open("Select * from link_programma where id = " & C_id, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd1.EOF Then
                    txtDatabase.Text = rrcd1.Fields("dbname").Value
                    ApriDbSede.Nome_Azienda = rrcd1.Fields("NomeAzienda").Value

                End If
                rrcd1.Close()
                cn.Close()

            End With

            Nome_Az.Text = ApriDbSede.Nome_Azienda
            Nome_Az.Focus()

        End If


    End Sub

    Private Sub txtDatabase_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDatabase.Enter

        With txtDatabase

            ' An empty field gets back the name saved by ControllaS before the combo was reloaded.
            If IsNt(.Text) Then .Text = Nome_DataBase
            .Select(0, Len(.Text))

        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab reloads the row chosen last from the combo through ConnRemota. The shown text
    ''' is replaced by that row's dbname, even if a different name was typed after the selection.
    ''' </summary>
    Private Sub txtDatabase_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDatabase.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(C_id) Then
                With txtDatabase
                    cn.Open(ConnRemota.Text & "DataBase=cogedatiazienda")
                    rrcd1.Open("Select * from link_programma where id = " & C_id, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd1.EOF Then
                        txtDatabase.Text = rrcd1.Fields("dbname").Value
                        ApriDbSede.Nome_Azienda = rrcd1.Fields("NomeAzienda").Value
                    End If
                    rrcd1.Close()
                    cn.Close()
                End With
                Nome_Az.Text = ApriDbSede.Nome_Azienda
                Nome_Az.Focus()
            End If
        End If


    End Sub
    ''' <summary>
    ''' Rebuilds the remote strings, then looks up the typed database in link_programma and copies
    ''' its company name. It returns True when the lookup ran and False, with a message, when the
    ''' connection or the query fails.
    ''' </summary>
    Private Function ControllaDb() As Boolean
        Dim rsAz As ADODB.Recordset = New ADODB.Recordset


        ControllaDb = False
        If IsNt(txtDatabase.Text) Then Exit Function
        On Error GoTo Errori

        sConnect = ""
        Sconnect1 = ""
        sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
        sConnect = sConnect & "Server=" & TxtServer.Text & ";"
        Sconnect1 = Sconnect1 & "Driver=" & CboDrivers.Text & ";"
        Sconnect1 = Sconnect1 & "Server=" & TxtServer.Text & ";"
        sConnect = sConnect & "UID=" & ";"
        sConnect = sConnect & "PWD=" & ";"
        Sconnect1 = Sconnect1 & "UID=" & ";"
        Sconnect1 = Sconnect1 & "PWD=" & ";"
        Dim sConnect2 As String
        sConnect2 = "Trusted_Connection=yes;"
        sConnect = sConnect & sConnect2
        Sconnect1 = sConnect & "DataBase=cogedatiazienda"

        ConnRemota.Text = sConnect

        cn_Aziende.Open(sConnect & "DataBase=cogedatiazienda")
        On Error GoTo Multi
        sql = "Select * from link_programma "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " dbname like '" & Replace(txtDatabase.Text, "'", "''") & "'"

        rsAz.Open(sql, cn_Aziende, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsAz.EOF Then
        Else
            rsAz.MoveFirst()
            If Not IsNt(rsAz.Fields("dbname")) Then
                Nome_Az.Text = rsAz.Fields("NomeAzienda").Value

            End If
        End If

        rsAz.Close()
        cn_Aziende.Close()
        ControllaDb = True
        Exit Function
Errori:
        MsgBox(Err.Description)
        ControllaDb = False
        Exit Function
Multi:
        MsgBox(Err.Description)
        ControllaDb = False
        Exit Function

    End Function
    ''' <summary>
    ''' Validates the remote server, saves its strings to the server files, reloads the company list
    ''' and puts back the database name typed before the reload. The result is True as soon as the
    ''' bare server connection succeeds.
    ''' </summary>
    Private Function ControllaS() As Boolean
        Dim sTrusted As String
        ControllaS = False
        If IsNt(TxtServer.Text) Then
            MsgBox("Inserire il nome del Server")
            TxtServer.Focus()
            Exit Function
        End If
        Nome_DataBase = txtDatabase.Text
        sConnect = ""
        sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
        sConnect = sConnect & "Server=" & TxtServer.Text & ";"
        sConnect = sConnect & "UID=" & ";"
        sConnect = sConnect & "PWD=" & ";"
        sTrusted = "Trusted_Connection=yes;"
        sConnect = sConnect & sTrusted
        Sconnect1 = sConnect & "database=cogedatiazienda"
        ConnRemota.Text = sConnect
        On Error GoTo Errori
        ' Only this test connection decides the result; the file writes, list reload and lookup
        ' below can fail without changing the True set next.
        cn.Open(sConnect)
        cn.Close()
        ControllaS = True
        On Error Resume Next
        Dim Nomef As String
        Nomef = "C:\Coge\Leggi_Server.txt"
        ScritturaTesto(Nomef, ConnRemota.Text)
        Nomef = "C:\Coge\IndirizzoServer.txt"
        ScritturaTesto(Nomef, ConnRemota.Text)
        Nomef = "C:\coge\NomeServer.txt"
        ScritturaTesto(Nomef, TxtServer.Text)
        CreaDataBaseTemp.CreaDBTempServer()
        CaricaAziende()

        Dim rsAz As ADODB.Recordset = New ADODB.Recordset
        On Error GoTo Multi
        ' Multi shows the error and resumes, so a failed open or lookup still reaches the final
        ' close.
        cn_Aziende.Open(Sconnect1)
        If IsNt(Nome_DataBase) = False Then
            txtDatabase.Text = Nome_DataBase
            sql = "Select * from link_programma "
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " dbname like '" & Replace(Nome_DataBase, "'", "''") & "'"

            rsAz.Open(sql, cn_Aziende, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rsAz.EOF Then
            Else
                rsAz.MoveFirst()
                If Not IsNt(rsAz.Fields("dbname").Value) Then
                    Nome_Az.Text = rsAz.Fields("NomeAzienda").Value

                End If
            End If

            rsAz.Close()

        End If
        On Error Resume Next
        cn_Aziende.Close()
        Exit Function
Errori:
        MsgBox("Server" & vbCrLf & vbCrLf & vbCrLf & Err.Description)
        Exit Function
Multi:
        MsgBox("DB Aziende" & vbCrLf & vbCrLf & vbCrLf & vbCrLf & Err.Description)
        Resume Next

    End Function


    Private Sub TxtServer_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtServer.Enter
        TxtServer.SelectionStart = 0
        TxtServer.SelectionLength = Len(TxtServer.Text)

    End Sub

    ''' <summary>
    ''' Enter or Tab validates the server before moving on to the database combo; on failure focus
    ''' stays here.
    ''' </summary>
    Private Sub TxtServer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtServer.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If ControllaS() Then
                txtDatabase.Focus()
            Else
                TxtServer.Focus()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Opens the shared SqlClient connection cs on cogedatiazienda with Windows authentication,
    ''' closing any previous instance first. It returns True when the open succeeds and shows the
    ''' error otherwise.
    ''' </summary>
    Private Function Apri_Cs1Azienda() As Boolean
        Apri_Cs1Azienda = False
        On Error GoTo Errori
        If Not cs Is Nothing Then
            cs.Close()
        End If

        Dim stringa As String
        stringa = "Server=" & TxtServer.Text & ";" & "database=cogedatiazienda" & ";Trusted_Connection = yes"
        cs = New SqlConnection(stringa)
        cs.Open()
        Apri_Cs1Azienda = True

        Exit Function
Errori:
        MsgBox(Err.Description)
        Exit Function

    End Function

    ''' <summary>
    ''' Checks the remote server and then its cogedatiazienda database. A failed server connection
    ''' shows the error and returns False. A failed database connection instead calls
    ''' CreaDataBaseTemp.CreaDBTempServer and still returns True.
    ''' </summary>
    Private Function ControllaDbAzienda() As Boolean
        Dim rsAz As ADODB.Recordset = New ADODB.Recordset

        ControllaDbAzienda = False
        If IsNt(TxtServer.Text) Then
            MsgBox("Inserire il nome del Server")
            TxtServer.Focus()
            Exit Function
        End If

        sConnect = ""
        sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
        sConnect = sConnect & "Server=" & TxtServer.Text & ";"
        sConnect = sConnect & "UID=" & ";"
        sConnect = sConnect & "PWD=" & ";"
        Dim sConnect2 As String
        sConnect2 = "Trusted_Connection=yes;"
        sConnect = sConnect & sConnect2


        ConnRemota.Text = sConnect
        On Error GoTo Errori
        cn.Open(sConnect)
        cn.Close()
        On Error Resume Next
        Dim Nomef As String
        Nomef = "C:\Coge\Leggi_Server.txt"
        ScritturaTesto(Nomef, ConnRemota.Text)
        Nomef = "C:\Coge\IndirizzoServer.txt"
        ScritturaTesto(Nomef, ConnRemota.Text)
        Nomef = "C:\coge\NomeServer.txt"
        ScritturaTesto(Nomef, TxtServer.Text)
        Sconnect1 = sConnect & "database=cogedatiazienda"

        On Error GoTo NoDB
        cn.Open(Sconnect1)
        cn.Close()

        ControllaDbAzienda = True
        Exit Function
NoDB:
        CreaDataBaseTemp.CreaDBTempServer()
        ControllaDbAzienda = True
        On Error Resume Next
        Exit Function
Errori:
        MsgBox("Server" & vbCrLf & vbCrLf & vbCrLf & Err.Description)
        On Error Resume Next
        cn.Close()
        Exit Function

    End Function

End Class
