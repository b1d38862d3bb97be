' Part of a logon form that stores SQL Server connection settings in a scratch database and lets
' the user pick a server and a database name. On Shown it reads the shared and local server
' settings and creates the IndirizziServers and UltimoServerAperto tables when they are missing.
' It then writes rows 1 (shared network server) and 2 (local server) and fills the DcServer combo
' from them. Entering a local server name repeats that save, while double-clicking either grid or
' choosing in the combo sets C_server to a row ID and reloads the server name from that row. The
' handlers share variables such as C_server, Str_server, sql, rrcd1 and cn_temp, and each query
' block opens cn_temp through Apri_SCTemp and closes it afterward.
Option Strict Off
Option Explicit On
Imports ADODB

Partial Friend Class NpwLogon
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Win32 ANSI call that writes the computer name into a buffer the caller allocates; nSize
	''' passes the buffer length in and receives the name length back.
	''' </summary>
	Private Declare Function GetComputerName Lib "kernel32.dll" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
	
	''' <summary>
	''' Declared to match the Win32 STARTUPINFO layout, so field order and widths must stay as they
	''' are for the API to read it correctly.
	''' </summary>
	Private Structure STARTUPINFO
		Dim cb As Integer
		Dim lpReserved As String
		Dim lpDesktop As String
		Dim lpTitle As String
		Dim dwX As Integer
		Dim dwY As Integer
		Dim dwXSize As Integer
		Dim dwYSize As Integer
		Dim dwXCountChars As Integer
		Dim dwYCountChars As Integer
		Dim dwFillAttribute As Integer
		Dim dwFlags As Integer
		Dim wShowWindow As Short
		Dim cbReserved2 As Short
		Dim lpReserved2 As Integer
		Dim hStdInput As Integer
		Dim hStdOutput As Integer
		Dim hStdError As Integer
	End Structure
	''' <summary>
	''' Matches the Win32 PROCESS_INFORMATION layout, which holds the process and thread handles and
	''' IDs filled in by the API.
	''' </summary>
	Private Structure PROCESS_INFORMATION
		Dim hProcess As Integer
		Dim hThread As Integer
		Dim dwProcessId As Integer
		Dim dwThreadId As Integer
	End Structure
	''' <summary>
	''' Request codes of the ODBC installer call SQLConfigDataSource: 1 to 3 act on user data
	''' sources, 4 to 6 on system ones, and 7 removes the default.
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

	''' <summary>
	''' On Enter (13) or Tab (9) it validates the typed local server, tests its connection string,
	''' stores both server definitions and refreshes the combo; other keys do nothing here.
	''' </summary>
	Private Sub TXTServerLocale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TXTServerLocale.KeyPress
        Dim ret As Boolean
		Dim c2, c As ADODB.Recordset
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' A failed check clears the box and stops before anything is saved.
            ret = controllaST()
            If ret = False Then
                TXTServerLocale.Text = ""
                Exit Sub
            End If
            ' Both reads run in sequence, and Stringa keeps only the second return value.
            Stringa = Leggi_Server()
            Stringa = Leggi_ServerLocal()

            ' The connection is opened and closed at once only to test it; on failure the handler
            ' shows the error and Resume Next carries on with the save.
            Sconnect = ConnServerLocale
            On Error GoTo ErrorHandlerserv
            cn.Open(Sconnect)
            cn.Close()
            DcServer.Text = "Server Condiviso in Rete"
            C_server = 1

            ' These run before Apri_SCTemp, which opens cn_temp for the writes below.
            CreaDBAziendaTemp()
            CreaDBTemp()
            Apri_SCTemp()
            c = rrcd1
            On Error GoTo ErrorHandlerserv
            ' This replaces the handler set on the line above, so from here on a failing statement
            ' is skipped with no message.
            On Error Resume Next
            ' A keyset cursor with pessimistic locking lets the row be edited in place, and AddNew
            ' on EOF turns this into an upsert of row 1, the shared network server.
            c.Open("Select * FROM indirizziservers where ID = 1", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If c.EOF Then
                c.AddNew()
            End If
            c.Fields("id").Value = 1
            c.Fields("Indirizzo").Value = "Server Condiviso in Rete"
            ' The table columns are declared not null, so values that IsNt flags are written as
            ' empty strings instead.
            If Not IsNt(Nome_Server) Then
                c.Fields("nomeserver").Value = Nome_Server
            Else
                c.Fields("nomeserver").Value = ""
            End If
            If Not IsNt(Nome_ServerLocal) Then
                c.Fields("nomeserverlocal").Value = Nome_ServerLocal
            Else
                c.Fields("nomeserverlocal").Value = ""
            End If
            If Not IsNt(ConnServer) Then
                c.Fields("LeggiServer").Value = ConnServer
            Else
                c.Fields("LeggiServer").Value = ""
            End If
            If Not IsNt(ConnServerLocale) Then
                c.Fields("LeggiServerLocal").Value = ConnServerLocale
            Else
                c.Fields("LeggiServerLocal").Value = ""
            End If
            c.Update()
            c.Close()
            ' Row 2, the local server, takes the local name and local connection string in both
            ' the shared and the local columns.
            c.Open("Select * FROM indirizziservers where ID = 2", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If c.EOF Then
                c.AddNew()
            End If
            c.Fields("id").Value = 2
            c.Fields("Indirizzo").Value = "Server Locale"
            If Not IsNt(Nome_ServerLocal) Then
                c.Fields("nomeserver").Value = Nome_ServerLocal
                c.Fields("nomeserverlocal").Value = Nome_ServerLocal
            Else
                c.Fields("nomeserver").Value = ""
                c.Fields("nomeserverlocal").Value = ""
            End If
            If Not IsNt(ConnServerLocale) Then
                c.Fields("LeggiServer").Value = ConnServerLocale
                c.Fields("LeggiServerLocal").Value = ConnServerLocale
            Else
                c.Fields("LeggiServer").Value = ""
                c.Fields("LeggiServerLocal").Value = ""
            End If
            c.Update()
            c.Close()
            c = Nothing
            cn_temp.Close()

            ' Rebinds the combo to the table just written, showing Indirizzo with ID as the value,
            ' so the selected value equals a row ID.
            Call caricacbt(DcServer, "Select Id, Indirizzo from IndirizziServers order by ID", "Indirizzo", "ID", "cogedatiTemp")
            If Not IsNt(C_server) Then
                ' C_server was set to 1 above, so this reads back the shared server row to show
                ' its address and server name.
                sql = "Select Id, Indirizzo, NomeServer from IndirizziServers  where id = " & C_server
                Apri_SCTemp()
                c2 = rrcd1
                c2.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                DcServer.Text = c2.Fields("Indirizzo").Value
                TXTServer.Text = c2.Fields("NomeServer").Value
                c2.Close()
                c2 = Nothing
                cn_temp.Close()
            End If
            DcServer.Focus()
        End If
        Exit Sub

' Shows the error and resumes at the statement after the one that failed.
ErrorHandlerserv: 
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Picking a database in the first grid selects the shared server (row 1), copies the filename
    ''' and name cells into the form and reads the server name from row 1.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        Dim c2 As ADODB.Recordset
        Me.Cursor = Windows.Forms.Cursors.Default
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("name").Value) Then
            Exit Sub
        End If
        DcServer.Text = "Server Condiviso in Rete"
        C_server = 1
        newDatabase.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("filename").Value
        Nome.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("name").Value
        sql = "Select Id, Indirizzo, NomeServer from IndirizziServers  where id = 1"
        Apri_SCTemp()
        c2 = rrcd1
        c2.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        DcServer.Text = c2.Fields("Indirizzo").Value
        Str_server = DcServer.Text
        TXTServer.Text = c2.Fields("NomeServer").Value
        c2.Close()
        c2 = Nothing
        cn_temp.Close()

        ' Replace is case-sensitive by default, so both spellings are removed; for example,
        ' "CogeDatiABC" becomes "ABC".
        Nome.Text = Replace(Nome.Text, "CogeDati", "")
        Nome.Text = Replace(Nome.Text, "Cogedati", "")
        Nome.Focus()
    End Sub
	

    ''' <summary>
    ''' Works like the first grid but for the local server (row 2); here both newDatabase and Nome
    ''' take the name cell.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
        Dim c2 As ADODB.Recordset
        Me.Cursor = Windows.Forms.Cursors.Default
        If IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("name").Value) Then
            Exit Sub
        End If
        C_server = 2
        newDatabase.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("name").Value
        Nome.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("name").Value
        sql = "Select Id, Indirizzo, NomeServer from IndirizziServers  where id = 2"
        Apri_SCTemp()
        c2 = rrcd1
        c2.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        DcServer.Text = c2.Fields("Indirizzo").Value
        Str_server = DcServer.Text
        TXTServer.Text = c2.Fields("NomeServer").Value
        c2.Close()
        c2 = Nothing
        cn_temp.Close()

        Nome.Text = Replace(Nome.Text, "CogeDati", "")
        Nome.Text = Replace(Nome.Text, "Cogedati", "")
        Nome.Focus()
    End Sub
	
    ''' <summary>
    ''' When C_server is unset it falls back to row 1, then refreshes the address and server name
    ''' from that row, but only when a local connection string is set.
    ''' </summary>
    Private Sub DcServer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcServer.GotFocus
        Dim c2 As ADODB.Recordset
        If IsNt(C_server) Then
            DcServer.Text = "Server Condiviso in Rete"
            C_server = 1
        End If
        If Not IsNt(C_server) Then
            If Not IsNt(ConnServerLocale) Then
                sql = "Select Id, Indirizzo, NomeServer from IndirizziServers  where id = " & C_server
                Apri_SCTemp()
                c2 = rrcd1
                c2.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                DcServer.Text = c2.Fields("Indirizzo").Value
                TXTServer.Text = c2.Fields("NomeServer").Value
                c2.Close()
                c2 = Nothing
                cn_temp.Close()
            End If
        End If
        ' Selecting all the text lets typing replace the current entry.
        With DcServer
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' Commits a combo choice: the selected value is the row ID bound by caricacbt and becomes
    ''' C_server, and an unset result falls back to row 1.
    ''' </summary>
    Private Sub DcServer_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcServer.SelectionChangeCommitted
        Dim c2 As ADODB.Recordset
        If DcServer.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_server = CDbl(DcServer.SelectedValue)
        DcServer.Text = DcServer.GetItemText(DcServer.SelectedItem)
        If Not IsNt(C_server) Then
        Else
            C_server = 1
            DcServer.Text = "Server Condiviso in Rete"
        End If
        If Not IsNt(ConnServerLocale) Then
            sql = "Select Id, Indirizzo, NomeServer from IndirizziServers  where id = " & C_server
            Apri_SCTemp()
            c2 = rrcd1
            c2.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            DcServer.Text = c2.Fields("Indirizzo").Value
            TXTServer.Text = c2.Fields("NomeServer").Value
            c2.Close()
            c2 = Nothing
            cn_temp.Close()
        End If

        ' Enables Nome so the database name can be typed next.
        Nome.Enabled = True
        Nome.Focus()
    End Sub

    ''' <summary>
    ''' Same steps as DcServer_GotFocus, run on click.
    ''' </summary>
    Private Sub DcServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcServer.Click
        Dim c2 As ADODB.Recordset
        If IsNt(C_server) Then
            DcServer.Text = "Server Condiviso in Rete"
            C_server = 1
        End If
        If Not IsNt(C_server) Then
            If Not IsNt(ConnServerLocale) Then
                sql = "Select Id, Indirizzo, NomeServer from IndirizziServers  where id = " & C_server
                Apri_SCTemp()
                c2 = rrcd1
                c2.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                DcServer.Text = c2.Fields("Indirizzo").Value
                TXTServer.Text = c2.Fields("NomeServer").Value
                c2.Close()
                c2 = Nothing
                cn_temp.Close()
            End If
        End If
        With DcServer
            .Select(0, Len(.Text))
        End With
    End Sub
	
    ''' <summary>
    ''' Reads the server settings and the SQL version for the version label, then stores the machine
    ''' name.
    ''' </summary>
    Private Sub PrirenoLogon_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Leggi_Server()
        VerSql = F_SqlVersion()
        lblVersion.Text = F_Versione() & " SQL Ver. " & VerSql
        ' GetComputerName writes into a preallocated buffer, and 255 spaces match the size passed
        ' to it.
        NomePc = Space(255)
        CompName = Space(255)
        Dim retval As Integer = GetComputerName(CompName, 255)
        ' The name ends at the first Chr(0) the API writes; for example, "PC01" followed by Chr(0)
        ' gives InStr 5 and a length of 4.
        NomePcOri = Strings.Left(CompName, InStr(CompName, Chr(0)) - 1)
        NomeLink = NomePcOri
        NomePc = Strings.Left(CompName, InStr(CompName, Chr(0)) - 1)
        VerSql = F_SqlVersion()
    End Sub

    ''' <summary>
    ''' Runs after the form appears. If either server name is missing, it prefills the boxes with
    ''' the local SQLEXPRESS instance and stops. Otherwise it prepares the scratch tables, saves
    ''' both server rows and selects the current server.
    ''' </summary>
    Private Sub PrirenoLogon_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim c As ADODB.Recordset
        Dim c2 As ADODB.Recordset
        Me.Cursor = Windows.Forms.Cursors.Default
        TXTServer.Enabled = True
        TXTServerLocale.ReadOnly = False
        TXTServerLocale.Enabled = True
        TXTServer.ReadOnly = False
        Stringa = Leggi_Server()
        If Not IsNt(Nome_Server) Then
            TXTServer.Text = Nome_Server
        Else
            ' C_server 0 means no server is selected, and nothing is written in this branch; focus
            ' moves to the box so it can be filled in.
            C_server = 0
            TXTServer.Enabled = True
            TXTServerLocale.Enabled = True
            TXTServer.ReadOnly = False
            TXTServerLocale.ReadOnly = False
            TXTServer.BackColor = System.Drawing.SystemColors.Window
            TXTServerLocale.BackColor = System.Drawing.SystemColors.Window
            ' Defaults to the SQL Server Express named instance on this PC, for example
            ' "PC01\SQLEXPRESS".
            TXTServer.Text = NomePc & "\SQLEXPRESS"
            TXTServerLocale.Text = NomePc & "\SQLEXPRESS"
            TXTServer.Focus()
            Exit Sub
        End If
        Stringa = Leggi_ServerLocal()
        If Not IsNt(Nome_ServerLocal) Then
            TXTServerLocale.Text = Nome_ServerLocal
        Else
            C_server = 0
            TXTServer.Enabled = True
            TXTServer.ReadOnly = False
            TXTServerLocale.Enabled = True
            TXTServerLocale.ReadOnly = False
            TXTServer.BackColor = System.Drawing.SystemColors.Window
            TXTServerLocale.BackColor = System.Drawing.SystemColors.Window
            TXTServerLocale.Text = NomePc & "\SQLEXPRESS"
            TXTServerLocale.Focus()
            Exit Sub
        End If
        Ridimensiona()


        CreaDBAzienda()
        Apri_SCTemp()

        On Error GoTo ErrorHandlerveff
        ' The IF NOT EXISTS guard lets table creation run on every start, and all columns are not
        ' null, which is why empty strings are written where values are missing.
        sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[IndirizziServers]') AND type in (N'U'))"
        sql = sql & " create table IndirizziServers  ("
        sql = sql & " Id int not null ,"
        sql = sql & " Indirizzo nvarchar(50) not null,"
        sql = sql & " NomeServer nvarchar(500) not null,"
        sql = sql & " LeggiServer nvarchar(500) not null,"
        sql = sql & " NomeServerLocal nvarchar(500) not null,"
        sql = sql & " LeggiServerLocal nvarchar(500) not null"
        sql = sql & ")"
        On Error GoTo ErrorHandlerveff
        cn_temp.Execute(sql)
        sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[UltimoServerAperto]') AND type in (N'U'))"
        sql = sql & " create table UltimoServerAperto  ("
        sql = sql & " Id int not null ,"
        sql = sql & " Indirizzo nvarchar(50) not null,"
        sql = sql & " NomeServer nvarchar(500) not null,"
        sql = sql & " NomeDB nvarchar(500) not null"
        sql = sql & ")"
        cn_temp.Execute(sql)
        c = rrcd1
        ' Upserts row 1 with the shared server values: AddNew runs only when no row with ID 1
        ' exists, otherwise the existing row is overwritten.
        c.Open("Select * FROM indirizziservers where ID = 1", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If c.EOF Then
            c.AddNew()
        End If
        c.Fields("id").Value = 1
        c.Fields("Indirizzo").Value = "Server Condiviso in Rete"
        c.Fields("nomeserver").Value = Nome_Server
        c.Fields("nomeserverlocal").Value = Nome_ServerLocal
        c.Fields("LeggiServer").Value = ConnServer
        c.Fields("LeggiServerLocal").Value = ConnServerLocale

        c.Update()
        c.Close()


        c.Open("Select * FROM indirizziservers where ID = 2", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If c.EOF Then
            c.AddNew()
        End If
        c.Fields("id").Value = 2
        c.Fields("Indirizzo").Value = "Server Locale"
        ' Row 2 depends on ConnServerLocale for both the name and the connection columns, so with
        ' no local connection string all four are stored empty.
        If Not IsNt(ConnServerLocale) Then
            c.Fields("nomeserver").Value = Nome_ServerLocal
            c.Fields("nomeserverlocal").Value = Nome_ServerLocal
        Else
            c.Fields("nomeserver").Value = ""
            c.Fields("nomeserverlocal").Value = ""
        End If
        If Not IsNt(ConnServerLocale) Then
            c.Fields("LeggiServer").Value = ConnServerLocale
            c.Fields("LeggiServerLocal").Value = ConnServerLocale
        Else
            c.Fields("LeggiServer").Value = ""
            c.Fields("LeggiServerLocal").Value = ""
        End If
        c.Update()
        c.Close()
        ' The last-opened record is inserted only when missing and is not overwritten here, so
        ' later starts keep whatever was stored first.
        c.Open("select * from UltimoServerAperto where ID = 1", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If c.EOF Then
            c.AddNew()
            c.Fields("id").Value = 1
            c.Fields("Indirizzo").Value = "Ultimo accesso al Server"
            If Not IsNt(Nome_Server) Then
                c.Fields("nomeserver").Value = Nome_Server
            Else
                c.Fields("nomeserver").Value = ""
            End If
            If Not IsNt(NomeDataBase) Then
                c.Fields("NomeDb").Value = NomeDataBase
            Else
                c.Fields("NomeDb").Value = ""
            End If
            c.Update()
        End If
        c.Close()
        c = Nothing
        cn_temp.Close()

        ' Reloads the combo from the rows just saved before showing C_server's row.
        Call caricacbt(DcServer, "Select Id, Indirizzo from IndirizziServers order by ID", "Indirizzo", "ID", "cogedatiTemp")
        If Not IsNt(C_server) Then
            sql = "Select Id, Indirizzo, NomeServer from IndirizziServers  where id = " & C_server
            Apri_SCTemp()
            c2 = rrcd1
            c2.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            DcServer.Text = c2.Fields("Indirizzo").Value
            Str_server = DcServer.Text
            TXTServer.Text = c2.Fields("NomeServer").Value
            c2.Close()
            c2 = Nothing
            cn_temp.Close()
        End If
        ' Str_server holds the row address when C_server was set; otherwise it keeps its earlier
        ' value.
        DcServer.Text = Str_server
        DcServer.Focus()
        Exit Sub

' Each error shows a message and execution continues with the next statement, so later setup steps
' still run.
ErrorHandlerveff: 
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
