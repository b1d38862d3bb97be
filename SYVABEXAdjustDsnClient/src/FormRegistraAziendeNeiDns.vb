' Registers a company database on a shared SQL Server and prepares the local machine to use it.
' The form tests the shared server and the local server by opening ODBC connection strings built
' from its text boxes, keeping them in ConnRemota and ConnLocale. It fills the database combo from
' link_programma in cogedatiazienda. On confirmation it saves the company row and this terminal's
' row, and writes the connection strings to text files under C:\Coge. It then adds or updates two
' user ODBC data sources and rebuilds the bookkeeping tables in CoGeDatiTemp. The connections and
' recordsets cn, cn_Aziende, cs, cn_temp and rrcd1 are shared between handlers, so each handler
' opens and closes them within its own run.
Imports System.Runtime.InteropServices

Friend Class FormRegistraAziendeNeiDns
    Inherits System.Windows.Forms.Form
    Const SQL_SUCCESS As Integer = 0
    Const SQL_FETCH_NEXT As Integer = 1

    ''' <summary>
    ''' Holds the connection string most recently built by ControllaS, ControllaSL, ControllaDb or
    ''' Apri_Cs1Azienda. The first three build ODBC text that starts with Driver=, while
    ''' Apri_Cs1Azienda builds SqlClient text with a database, so the format depends on which of
    ''' them ran last.
    ''' </summary>
    Dim sConnect As String
    ''' <summary>
    ''' Holds the ODBC string for the shared server, set by ControllaS or ControllaDb or taken from
    ''' ApriDbSede on load. It ends with ';', so callers append "database=cogedatiazienda" straight
    ''' onto it.
    ''' </summary>
    Dim ConnRemota As String
    ''' <summary>
    ''' Holds the ODBC string for the local server, set by ControllaSL or copied from
    ''' ApriDbSede.ConnServerLocale on load; the confirm handler refuses to proceed while it is
    ''' empty.
    ''' </summary>
    Dim ConnLocale As String
    ''' <summary>
    ''' Holds the Id of the row picked in the TxtDatabase combo, whose ValueMember is ID. It is
    ''' reset to 0 once registration completes.
    ''' </summary>
    Dim C_id As Double

    ' Declared as in 004: under Mono a Declare passes its strings by reference as narrow text,
    ' not as the UTF-16 that this entry point reads.
    <DllImport("ODBCCP32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function SQLConfigDataSourceW(ByVal hwndParent As IntPtr, ByVal fRequest As RequestFlags, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Boolean
    End Function

    ''' <summary>
    ''' Holds the values passed as fRequest to SQLConfigDataSourceW. Numbering starts at 1 and each
    ''' following member adds one, so ODBC_CONFIG_DSN is 2 and ODBC_ADD_SYS_DSN is 4; the UShort
    ''' base matches the WORD type of that argument.
    ''' </summary>
    Private Enum RequestFlags As UShort
        ODBC_ADD_DSN = 1
        ODBC_CONFIG_DSN
        ODBC_REMOVE_DSN
        ODBC_ADD_SYS_DSN
        ODBC_CONFIG_SYS_DSN
        ODBC_REMOVE_SYS_DSN
        ODBC_REMOVE_DEFAULT_DSN
    End Enum

    ''' <summary>
    ''' Callers pass a string already filled with 255 spaces plus its size, then cut the returned
    ''' text at the first Chr(0) to get the computer name.
    ''' </summary>
    Private Declare Function GetComputerName Lib "kernel32.dll" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    ''' <summary>
    ''' Builds the attribute list that SQLConfigDataSource expects: key=value pairs, each ended by a
    ''' null character, with the marshalled string adding the final null that closes the list. For
    ''' example, NomeDsn "Npw_Temp", server "PC1" and database "CogeDatiTemp" give
    ''' DSN=Npw_Temp\0Description=...\0Trusted_Connection=Yes\0Server=PC1\0Database=CogeDatiTemp\0.
    ''' The data source is added per user with the "SQL Server" driver and Windows authentication.
    ''' </summary>
    Private Function CreateDSN(ByVal NomeDsn As String, ByVal Server_Name As String, ByVal NomedataB As String) As Boolean
        Dim Dsn As String
        Dim Server As String
        Dim DataB As String
        Dim Str As String
        Dsn = NomeDsn
        Server = Server_Name
        DataB = NomedataB
        Str = "DSN=" & Dsn & Convert.ToChar(0)
        Str = Str & "Description=Database Npw" & Convert.ToChar(0)
        Str = Str & "Trusted_Connection=Yes" & Convert.ToChar(0)
        Str = Str & "Server=" & Server & Convert.ToChar(0)
        Str = Str & "Database=" & DataB & Convert.ToChar(0)

        ' A zero parent window means no setup dialog appears. Failure is not reported here,
        ' because the confirm handler always follows with UpdateDSN on the same name, so the data
        ' source ends up with these attributes whether it is new or already existed.
        If SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_ADD_DSN, "SQL Server", Str) = False Then
        End If
    End Function

    ''' <summary>
    ''' Sends the same attribute list as CreateDSN but with ODBC_CONFIG_DSN, which reconfigures the
    ''' existing data source named by DSN=. Unlike CreateDSN, it shows a message when the call
    ''' fails.
    ''' </summary>
    Private Function UpdateDSN(ByVal NomeDsn As String, ByVal Server_Name As String, ByVal NomedataB As String) As Boolean
        Dim Dsn As String
        Dim Server As String
        Dim DataB As String
        Dim Str As String
        Dsn = NomeDsn
        Server = Server_Name
        DataB = NomedataB
        Str = "DSN=" & Dsn & Convert.ToChar(0)
        Str = Str & "Description= Database Npw" & Convert.ToChar(0)
        Str = Str & "Trusted_Connection=Yes" & Convert.ToChar(0)
        Str = Str & "Server=" & Server & Convert.ToChar(0)
        Str = Str & "Database=" & DataB & Convert.ToChar(0)

        If SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_CONFIG_DSN, "SQL Server", Str) = False Then
            MessageBox.Show("Failed to update ODBC data source!!")
        End If
    End Function

    Private Sub CboDrivers_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CboDrivers.Click

        ' The server box is re-enabled only when no driver text is present; On Error Resume Next
        ' keeps a failed Focus from raising an error.
        If Not IsNt(CboDrivers.Text) Then
            TxtServer.Enabled = True
            On Error Resume Next
            TxtServer.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Acts as the confirm button. The checks run in order: database name, company name, shared
    ''' connection, local connection, and finally the database must not be exactly "CogeDati". The
    ''' first failing check puts focus on its field and nothing is saved. Past the checks, the
    ''' handler saves the company and terminal rows, writes the configuration files, sets up both
    ''' data sources and rebuilds the CoGeDatiTemp tables before closing the form.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Dim Appo_Nometerminale As String
        Dim r As Integer
        Dim WPcname As String
        Dim NomeDSN As String
        Dim NomeDsnLocal As Boolean
        Dim AppoDatabaseTemp As Boolean
        Dim AppoServerAzienda As Boolean
        Dim AppoServerLocal As Boolean
        NomeFolderTemp = "C:\Coge\Files"
        If IsNt(TxtDatabase.Text) Then
            TxtDatabase.Focus()
        Else
            If IsNt(Nome_Az.Text) Then
                Nome_Az.Focus()
            Else
                If IsNt(ConnRemota) Then
                    TxtServer.Focus()
                Else
                    If IsNt(ConnLocale) Then
                        ServerLocale.Focus()
                    Else
                        If TxtDatabase.Text = "CogeDati" Then
                            TxtDatabase.Focus()
                        Else
                            ' Probes the shared server: cn is closed first with errors ignored, in
                            ' case it was left open, then ConnRemota is opened and closed again. A
                            ' failure jumps to the label below.
                            On Error Resume Next
                            cn.Close()
                            On Error GoTo errCMdUscirMagazzino
                            cn.Open(ConnRemota)
                            cn.Close()
errCMdUscirMagazzino:
                            If Err.Number <> 0 Then
                                MsgBox(Err.Description)
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                Exit Sub
                            Else
                                cn.Open(ConnServer & "DATABASE=cogedatiazienda")
                                On Error GoTo ErrRegistra
                                ' Single quotes are doubled so the typed name stays one SQL
                                ' literal. LIKE gets no added wildcards, so it matches the exact
                                ' name unless the user types % or _. The keyset cursor with
                                ' optimistic locking allows AddNew and Update on the result.
                                rrcd1.Open("Select * from link_programma where dbname like '" & Replace(TxtDatabase.Text, "'", "''") & "' ORDER BY dbname", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                                Dim Appo_id As Integer
                                ' Acts as an upsert: the first matching row is overwritten,
                                ' otherwise a new row is appended.
                                If Not rrcd1.EOF Then
                                    rrcd1.MoveFirst()
                                Else
                                    rrcd1.AddNew()
                                End If
                                Dim Rs As New ADODB.Recordset
                                With rrcd1
                                    .Fields("Nserver").Value = TxtServer.Text
                                    .Fields("dbname").Value = TxtDatabase.Text
                                    ' Stringa_connessione_sql receives the same value as dbname,
                                    ' not a connection string.
                                    .Fields("Stringa_connessione_sql").Value = .Fields("dbname").Value
                                    .Fields("NomeAzienda").Value = Nome_Az.Text
                                    .Fields("nRoot").Value = ""
                                    .Fields("nPassw").Value = PWD.Text
                                    .Update()
                                    ' Id is read after Update, once the row has been saved, so it
                                    ' is also available for a newly added row.
                                    Appo_id = .Fields("Id").Value
                                    .Close()
                                End With
                                NomePc = Space(255)
                                WPcname = Space(255)
                                r = GetComputerName(WPcname, 255)
                                ' Cuts at the first null character, e.g. "PC01" & Chr(0) & padding
                                ' gives InStr 5, so Left takes 4 characters and returns "PC01".
                                ' NomePc and NomePcOri get the same value.
                                NomePc = Strings.Left(WPcname, InStr(WPcname, Chr(0)) - 1)
                                NomePcOri = Strings.Left(WPcname, InStr(WPcname, Chr(0)) - 1)
                                NomeLink = NomePcOri
                                Stringa = Controlla_Likestringa(NomePc)

                                sql = "Select * from link_programmaTerminale"

                                sql = sql & vbCrLf
                                sql = sql & " where  "
                                sql = sql & vbCrLf & " nometerminale like '" & Stringa & "'"
                                ' The terminal row is written only when both the company Id and
                                ' the pattern pass IsNt. If no row matches the pattern, one is
                                ' created with the plain computer name (NomeLink). Ultimo is then
                                ' set to the company just saved, recording the last company
                                ' registered from this terminal.
                                If Not IsNt(Appo_id) And Not IsNt(Stringa) Then
                                    With Rs
                                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                                        If .EOF Then
                                            .AddNew()
                                            .Fields("nometerminale").Value = NomeLink
                                        End If
                                        .Fields("Ultimo").Value = Appo_id
                                        .Update()
                                        .Close()
                                    End With
                                End If
                                ' From here errors are ignored, so an unreachable local server or
                                ' missing rights does not stop the remaining steps.
                                On Error Resume Next
                                cn.Close()
                                cn.Open(ConnLocale)
                                ' Runs one batch on the local server. sp_configure shows 'min
                                ' memory per query (KB)' only while 'show advanced options' is 1,
                                ' so the batch turns that option on, sets the value, applies it
                                ' with RECONFIGURE, then turns advanced options off again.
                                sql = "EXEC sys.sp_configure N'show advanced options', N'1'  RECONFIGURE WITH OVERRIDE"
                                sql = sql & vbCrLf & " EXEC sys.sp_configure N'min memory per query (KB)', N'10485760'"
                                sql = sql & vbCrLf & " RECONFIGURE WITH OVERRIDE "
                                sql = sql & vbCrLf & " EXEC sys.sp_configure N'show advanced options', N'0'  RECONFIGURE WITH OVERRIDE"
                                cn.Execute(sql)
                                cn.Close()
                                Dim Nome_File_Src As String
                                ' Saves the shared connection string to two files and the server
                                ' name to a third, the same three files TxtServer_KeyPress writes.
                                ' The local server's string and name follow below.
                                Nome_File_Src = "C:\Coge\IndirizzoServer.txt"
                                GestioneTxt.ScritturaTesto(Nome_File_Src, ConnRemota)
                                Nome_File_Src = "C:\Coge\Leggi_Server.txt"
                                GestioneTxt.ScritturaTesto(Nome_File_Src, ConnRemota)
                                Nome_File_Src = "C:\coge\NomeServer.txt"
                                GestioneTxt.ScritturaTesto(Nome_File_Src, TxtServer.Text)


                                Nome_File_Src = "C:\Coge\Leggi_ServerLocal.txt"
                                GestioneTxt.ScritturaTesto(Nome_File_Src, ConnLocale)
                                Nome_File_Src = "C:\Coge\IndirizzoServerLocal.txt"
                                GestioneTxt.ScritturaTesto(Nome_File_Src, ConnLocale)

                                ' Runs before cn_temp opens CoGeDatiTemp further down.
                                CreaDataBaseTemp.CreaDBTemp()
                                Nome_File_Src = "C:\Coge\NomeServerLocal.txt"
                                GestioneTxt.ScritturaTesto(Nome_File_Src, ServerLocale.Text)

                                If IsNt(Appo_id) Then Exit Sub
                                AccessProcessKill()
                                Apri_Sede(ApriDbSede.Id_Azienda)
                                NomeContabilità = "Partitadoppia"
                                ' These globals are set before the data source calls below, which
                                ' read Nome_Db, Nome_Server and Nome_ServerLocal.
                                Nome_Db = TxtDatabase.Text
                                Nome_Server = TxtServer.Text
                                Nome_ServerLocal = ServerLocale.Text
                                On Error Resume Next
                                ' Each data source is added and then reconfigured, so it ends up
                                ' pointing at the current server and database whether or not it
                                ' existed. Npw_Temp always targets CogeDatiTemp on the local
                                ' server. Npw_server targets the company database on the shared
                                ' server and is set only when a database name is present. The
                                ' Nome_Odbc box does not supply these names.
                                NomeDSN = "Npw_Temp"
                                NomeDsnLocal = CreateDSN(NomeDSN, Nome_ServerLocal, "CogeDatiTemp")
                                AppoDatabaseTemp = UpdateDSN(NomeDSN, Nome_ServerLocal, "CogeDatiTemp")

                                If Not IsNt(Nome_Db) Then
                                    On Error Resume Next
                                    NomeDSN = "Npw_server"
                                    AppoServerAzienda = CreateDSN(NomeDSN, Nome_Server, Nome_Db)
                                    AppoServerLocal = UpdateDSN(NomeDSN, Nome_Server, Nome_Db)
                                End If
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                                On Error Resume Next
                                ' Errors are ignored here because Close_rrcd or cn_temp.Close may
                                ' hit objects that are already closed.
                                Call Close_rrcd()
                                cn_temp.Close()
                                ' ErrRegistra only does Resume Next, so from here any failing
                                ' statement is skipped and the next one runs. This covers dropping
                                ' IndirizziServers when it does not exist and creating ConnAsync
                                ' or UltimoServerAperto when they already exist.
                                On Error GoTo ErrRegistra
                                cn_temp.Open(ConnServerLocale & "database=CoGeDatiTemp")
                                ' IndirizziServers is dropped and recreated on every registration.
                                ' ConnAsync and UltimoServerAperto are never dropped: their CREATE
                                ' fails when the table exists, so existing rows are kept and then
                                ' overwritten.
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
                                sql = "create table ConnAsync  ("
                                sql = sql & vbCrLf & " Id int not null ,"
                                sql = sql & vbCrLf & " NomeServer nvarchar(500) not null,"
                                sql = sql & vbCrLf & " StringaCon nvarchar(500) not null"
                                sql = sql & vbCrLf & ")"
                                cn_temp.Execute(sql)
                                ' ConnAsync is opened by table name and keeps a single row with Id
                                ' 1. The first row is reused, or one is added if the table is
                                ' empty.
                                With rrcd1
                                    .Open("ConnAsync", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                                    If .EOF Then
                                        .AddNew()
                                    End If
                                    .Fields("Id").Value = 1
                                    .Fields("NomeServer").Value = TxtServer.Text
                                    StringaCs = ConnRemota
                                    ' The removals are case-sensitive (vbBinaryCompare) and start
                                    ' at position 1. For example, "Driver=SQL
                                    ' Server;Server=SRV1;UID=;PWD=;Thrusted connection=true;"
                                    ' becomes "Server=SRV1;UID=;PWD=;". Text written in any other
                                    ' form is left as it is.
                                    StringaCs = Replace(StringaCs, "Driver=SQL Server;", "", 1, , vbBinaryCompare)
                                    Appo_Nometerminale = "Thrusted connection=true;"
                                    StringaCs = Replace(StringaCs, Appo_Nometerminale, "", 1, , vbBinaryCompare)

                                    .Fields("StringaCon").Value = StringaCs
                                    .Update()
                                    .Close()
                                End With
                                ' Empties the table before inserting, which matters when the
                                ' earlier drop failed and the old table and its rows remained.
                                cn_temp.Execute("delete from IndirizziServers")
                                sql = "create table UltimoServerAperto  ("
                                sql = sql & vbCrLf & " Id int not null ,"
                                sql = sql & vbCrLf & " Indirizzo nvarchar(50) not null,"
                                sql = sql & vbCrLf & " NomeServer nvarchar(500) not null,"
                                sql = sql & vbCrLf & " NomeDB nvarchar(500) not null"
                                sql = sql & vbCrLf & ")"
                                cn_temp.Execute(sql)
                                ' Adds two rows. Id 1 describes the shared server and Id 2 the
                                ' local one. Both LeggiServer columns are taken from ApriDbSede
                                ' rather than from ConnRemota or ConnLocale, and row 2 uses the
                                ' local string in both.
                                With rrcd1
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
                                    ' Acts as an upsert on the single row Id 1, recording the
                                    ' server and database of the last registration.
                                    .Open("select * from UltimoServerAperto where ID = 1", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                                    If .EOF Then .AddNew()
                                    .Fields("id").Value = 1
                                    .Fields("Indirizzo").Value = "Ultimo accesso al Server"
                                    .Fields("nomeserver").Value = TxtServer.Text
                                    .Fields("NomeDb").Value = TxtDatabase.Text
                                    .Update()
                                    .Close()
                                End With
                                ' C_id is cleared, RefreshLinks runs, and the form closes only on
                                ' this path; every earlier exit leaves the form open.
                                C_id = 0
                                AccessProcessKill()
                                RefreshLinks()
                                Me.Close()
                                Exit Sub
' Resume Next continues with the statement after the one that failed, so registration carries on
' past individual errors.
ErrRegistra:
                                Resume Next
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the form without saving anything.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every input is enabled, then the fields are filled from the ApriDbSede values. ConnRemota is
    ''' taken only when both ConnServer and Nome_Server are non-empty; otherwise the server box is
    ''' left blank or unchanged. Leggi_Server and Leggi_ServerLocal run before those values are
    ''' read. The driver is preset to "SQL Server" and the data source name box to "Npw_Server".
    ''' </summary>
    Private Sub FormRegistraAziendeNeiDns_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        CboDrivers.Enabled = True
        TxtServer.Enabled = True
        TxtDatabase.Enabled = True
        Nome_Odbc.Enabled = True
        Nome_Az.Enabled = True
        TxtDatabase.Enabled = True
        Nome_Az.Enabled = True
        TxtServer.Enabled = True
        CboDrivers.Enabled = True
        Nome_Odbc.Enabled = True

        Stringa = Leggi_Server()
        If Not IsNt(ApriDbSede.ConnServer) Then
            If Not IsNt(ApriDbSede.Nome_Server) Then
                TxtServer.Text = ApriDbSede.Nome_Server
                ConnRemota = ApriDbSede.ConnServer
            Else
                TxtServer.Text = ""
            End If
        End If

        Stringa = Leggi_ServerLocal()
        CboDrivers.Text = "SQL Server"
        Nome_Odbc.Text = "Npw_Server"
        ServerLocale.Text = ApriDbSede.Nome_ServerLocal
        ConnLocale = ApriDbSede.ConnServerLocale

        ' Gets the computer name into NomePc with the same buffer-and-cut steps as the confirm
        ' handler, with errors ignored.
        On Error Resume Next
        Dim WPcname As String
        Dim r As Integer
        NomePc = Space(255)
        WPcname = Space(255)
        r = GetComputerName(WPcname, 255)
        NomePc = Strings.Left(WPcname, InStr(WPcname, Chr(0)) - 1)
        Nome_Az.Text = "Azienda"

        Exit Sub
ControlErr:
        MsgBox(Err.Description & vbCrLf & ConnRemota)
        Resume Next
    End Sub

    ''' <summary>
    ''' Tests whether the folder Stringa accepts a new file: the current sql text is written to
    ''' query.txt there with file number 1, and the file is deleted if Dir finds it. Any error
    ''' leaves through ErrTestFolder.
    ''' </summary>
    Private Function TestFolder(ByRef Stringa As String) As Boolean
        Dim NumFile As Short
        TestFolder = False

        On Error GoTo ErrTestFolder
        NumFile = 1

        FileOpen(NumFile, Stringa & "\query" & ".txt", OpenMode.Output)
        Print(NumFile, sql)
        FileClose(NumFile)
        If Dir(Stringa & "\query" & ".txt") <> "" Then
            Kill(Stringa & "\query" & ".txt")
        End If
        Exit Function

ErrTestFolder:
        Exit Function

    End Function

    ''' <summary>
    ''' Entering the company name requires a database name and a server first; if either is missing,
    ''' focus goes back to it. The company name for the typed database is then looked up on the
    ''' shared server with errors ignored, so a failed connection or a missing row leaves the
    ''' existing text. Finally the whole text is selected.
    ''' </summary>
    Private Sub Nome_Az_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome_Az.Enter
        If IsNt(TxtDatabase.Text) Then
            TxtDatabase.Focus()
            Exit Sub
        End If

        If IsNt(TxtServer.Text) Then
            TxtServer.Focus()
            Exit Sub
        End If
        On Error Resume Next
Riprova:
        On Error Resume Next
        sConnect = ConnRemota
        ' Relies on ConnRemota ending with ';' so that the database key can be appended directly.
        cn_Aziende.Open(sConnect & "database=cogedatiazienda;")
        On Error Resume Next

        sql = "Select * from link_programma "
        sql = sql & vbCrLf
        sql = sql & " where  "
        sql = sql & vbCrLf & " dbname like '" & Replace(TxtDatabase.Text, "'", "''") & "'"

        Dim RsAziende As New ADODB.Recordset
        RsAziende.Open(sql, cn_Aziende, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RsAziende.EOF Then
        Else
            If Not IsNt(RsAziende.Fields("NomeAzienda")) Then Nome_Az.Text = RsAziende.Fields("NomeAzienda").Value
        End If
        RsAziende.Close()
        cn_Aziende.Close()
Fine:

        Nome_Az.SelectionStart = 0
        Nome_Az.SelectionLength = Len(Nome_Az.Text)
        Exit Sub
ErrTxtDatabase_Name:
        MsgBox(Err.Description)
        Resume Fine
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) is consumed and moves focus along the chain PWD, TxtServer,
    ''' TxtDatabase, Nome_Az, ServerLocale, cmdCancel; Nome_Odbc leads to Nome_Az. The server boxes
    ''' move on only after their connection test succeeds.
    ''' </summary>
    Private Sub Nome_Az_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome_Az.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ServerLocale.Focus()
        End If
    End Sub

    Private Sub Nome_Az_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome_Az.Leave
        ' An empty company name shows a message and takes focus back, so the field cannot be left
        ' blank.
        If IsNt(Nome_Az.Text) Then
            MsgBox("Inserire un valore")
            Nome_Az.Focus()
            Exit Sub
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

        If IsNt(Nome_Odbc) Then
            MsgBox("Inserire un valore")
            Nome_Odbc.Focus()
            Exit Sub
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
            ' Enter validates the local server, and only a successful connection moves on to the
            ' confirm button.
            If ControllaSL() = True Then
                cmdCancel.Focus()
            Else
                ServerLocale.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the local ODBC string from the combo's driver, with empty UID and PWD and Windows
    ''' authentication. For example, server "PC1" gives "Driver=SQL
    ''' Server;Server=PC1;UID=;PWD=;Trusted_Connection=yes;". ConnLocale is assigned before the test
    ''' open, so it holds this string even when the open fails. The function returns True only when
    ''' the open and close both succeed.
    ''' </summary>
    Private Function ControllaSL() As Boolean
        Dim Appo_Nometerminale As String
        ControllaSL = False
        If IsNt(ServerLocale.Text) Then
            MsgBox("Inserire il nome del Server")
            ServerLocale.Focus()
            Exit Function
        End If

        sConnect = ""
        sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
        sConnect = sConnect & "Server=" & ServerLocale.Text & ";"
        sConnect = sConnect & "UID=" & ";"
        sConnect = sConnect & "PWD=" & ";"
        Appo_Nometerminale = "Trusted_Connection=yes;"
        sConnect = sConnect & Appo_Nometerminale
        On Error GoTo ControlErr
        ConnLocale = sConnect
        cn.Open(sConnect)
        cn.Close()
        ControllaSL = True
        Exit Function
ControlErr:
        MsgBox("Server" & vbCrLf & Err.Description)
    End Function

    Private Sub TxtDatabase_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtDatabase.SelectionChangeCommitted
        If Me.TxtDatabase.SelectedValue Is Nothing Then Exit Sub

        ' SelectedValue is the Id column, because CaricaAziende binds the combo with ValueMember
        ' "ID".
        C_id = Me.TxtDatabase.SelectedValue
        On Error Resume Next
        On Error GoTo errConnessioneServer
        If Not IsNt(C_id) Then
            With TxtDatabase
                cn.Open(ConnRemota & "database=cogedatiazienda")
                ' Reads the row for the chosen Id from cogedatiazienda. Nome_Azienda takes the
                ' second column by position, Fields(1), rather than by name. Errors resume at the
                ' next statement, so a failed open leaves the fields unchanged.
                rrcd1.Open("Select * from link_programma where id = " & C_id, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd1.EOF Then
                    .Text = rrcd1.Fields("dbname").Value
                    Nome_Azienda = rrcd1.Fields(1).Value
                End If
                rrcd1.Close()
                cn.Close()
            End With
            Nome_Az.Text = ApriDbSede.Nome_Azienda
            Nome_Az.Focus()
        End If
        Exit Sub
errConnessioneServer:
        Resume Next
    End Sub

    Private Sub TxtDatabase_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtDatabase.Enter
        ' ControllaS tests the shared server and rebuilds sConnect and ConnRemota. If it fails,
        ' focus moves to the password box, but the combo and company name are still reloaded.
        If Not ControllaS() Then
            PWD.Focus()
        End If

        CaricaAziende()
        CaricaNomeAzienda()
        With TxtDatabase
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Needs a non-empty sConnect and server name. Nome_Db is set before Apri_Cs1Azienda opens cs,
    ''' which reads its database from ApriDbSede.Nome_Db.
    ''' </summary>
    Private Sub CaricaAziende()
        If IsNt(sConnect) Then Exit Sub
        If IsNt(TxtServer.Text) Then Exit Sub
        On Error Resume Next
        Nome_Db = "CogedatiAzienda"

        If Not Apri_Cs1Azienda() Then
            Exit Sub
        End If
        Dim TmpTB As New DataTable
        TmpTB = New DataTable
Inizio:
        On Error GoTo ErrSelect
        ' Uses the SqlClient connection cs rather than ADODB.
        Dim cmdSelect As New System.Data.SqlClient.SqlCommand("Select Id , dbname  from link_programma ORDER BY dbname", cs)
        Dim SqlDA As New System.Data.SqlClient.SqlDataAdapter(cmdSelect)
        TmpTB.Clear()
        ' The table is cleared before Load so repeated calls do not add duplicate rows. Binding it
        ' with DisplayMember dbname and ValueMember ID makes SelectedValue the row Id.
        TmpTB.Load(cmdSelect.ExecuteReader)
        On Error GoTo ErrCaricamento
        TxtDatabase.DataSource = TmpTB
        TxtDatabase.DisplayMember = "dbname"
        TxtDatabase.ValueMember = "ID"
        cs.Close()
        Exit Sub
' Both handlers show the error and then resume, so a failed query still reaches the binding and
' cs.Close.
ErrSelect:
        MsgBox("Errore apertura Tabella link_programma " & vbCrLf & Err.Description)
        Resume Next
ErrCaricamento:
        MsgBox("Errore Caricamento ComboBox " & vbCrLf & Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' An error opening cn_Aziende with ConnServer goes to ErrSelectaz, which shows the connection
    ''' text and moves focus to the password box. After the open, errors are ignored. When Nome_Db
    ''' is set, it is shown in the combo and its company name is loaded into Nome_Az.
    ''' </summary>
    Private Sub CaricaNomeAzienda()
        On Error GoTo ErrSelectaz
Riprova:
        cn_Aziende.Open(ConnServer & "database=cogedatiazienda")
        Dim Rsaziende As New ADODB.Recordset
        On Error Resume Next
        If Not IsNt(Nome_Db) Then
            TxtDatabase.Text = Nome_Db

            sql = "Select * from link_programma "
            sql = sql & vbCrLf
            sql = sql & " where  "
            sql = sql & vbCrLf & " dbname like '" & Replace(Nome_Db, "'", "''") & "'"

            Rsaziende.Open(sql, cn_Aziende, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Rsaziende.EOF Then
            Else
                If Not IsNt(Rsaziende.Fields("dbname").Value) Then
                    Nome_Az.Text = Rsaziende.Fields("NomeAzienda").Value
                End If
            End If
            Rsaziende.Close()
        End If
Fine:
        cn_Aziende.Close()
        Exit Sub
ErrSelectaz:
        MsgBox("DB Aziende" & vbCrLf & vbCrLf & ConnServer & "database=cogedatiazienda" & vbCrLf & vbCrLf & Err.Description)
        PWD.Focus()
        Exit Sub
    End Sub

    Private Sub TxtDatabase_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtDatabase.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' With an Id selected, Enter reloads dbname and NomeAzienda for that Id through
            ' sConnect, then moves focus to the company name.
            If Not IsNt(C_id) Then
                With TxtDatabase
                    cn.Open(sConnect)
                    rrcd1.Open("Select * from link_programma where id = " & C_id, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd1.EOF Then
                        .Text = rrcd1.Fields("dbname").Value
                        Nome_Azienda = rrcd1.Fields("NomeAzienda").Value
                    End If
                    rrcd1.Close()
                    cn.Close()
                End With
                Nome_Az.Text = Nome_Azienda
                Nome_Az.Focus()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds sConnect and ConnRemota: a fixed user id when CheckBox1 is checked, otherwise empty
    ''' UID and PWD, with Trusted_Connection=yes added in both cases. It then reads the company name
    ''' for the typed database. The result is True only when the connection and query get through;
    ''' any error shows a message and returns False.
    ''' </summary>
    Private Function ControllaDb() As Boolean
        Dim Appo_Nometerminale As String
        ControllaDb = False
        If IsNt(TxtDatabase.Text) Then Exit Function
Riprova:
        On Error GoTo ErrSelectaz
        Dim Rsaziende As New ADODB.Recordset
        If CheckBox1.Checked = True Then
            sConnect = ""
            sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
            sConnect = sConnect & "Server=" & TxtServer.Text & ";"
            sConnect = sConnect & "User Id=ClientNPW" & ";"
            sConnect = sConnect & "Password=" & ";"
        Else

            sConnect = ""
            sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
            sConnect = sConnect & "Server=" & TxtServer.Text & ";"
            sConnect = sConnect & "UID=" & ";"
            sConnect = sConnect & "PWD=" & ";"
        End If
        Appo_Nometerminale = "Trusted_Connection=yes;"
        sConnect = sConnect & Appo_Nometerminale
        ConnRemota = sConnect
        cn_Aziende.Open(sConnect & "DataBase=cogedatiazienda")


        On Error GoTo errConnessioneServer
        sql = "Select * from link_programma "
        sql = sql & vbCrLf
        sql = sql & " where  "
        sql = sql & vbCrLf & " dbname like '" & Replace(TxtDatabase.Text, "'", "''") & "'"

        Rsaziende.Open(sql, cn_Aziende, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rsaziende.EOF Then
        Else
            Rsaziende.MoveFirst()
            If Not IsNt(Rsaziende.Fields("dbname")) Then
                Nome_Az.Text = Rsaziende.Fields("NomeAzienda").Value
            End If
        End If
        Rsaziende.Close()
Fine:
        cn_Aziende.Close()

        ControllaDb = True
        Exit Function
ErrSelectaz:
        MsgBox(Err.Description)
        Exit Function
errConnessioneServer:
        MsgBox(Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Tests the shared server: an empty name is refused. The checkbox chooses a SQL login with the
    ''' fixed user id and the PWD text; otherwise UID and PWD are empty. For example, unchecked with
    ''' server "SRV1" gives "Driver=SQL Server;Server=SRV1;UID=;PWD=;Thrusted connection=true;".
    ''' Both the bare server and cogedatiazienda must open. ConnRemota is set before the test, so it
    ''' holds the string even on failure.
    ''' </summary>
    Private Function ControllaS() As Boolean
        ControllaS = False
        If IsNt(TxtServer.Text) Then
            MsgBox("Inserire il nome del Server")
            TxtServer.Focus()
            Exit Function
        End If

        If CheckBox1.CheckState = CheckState.Checked Then
            sConnect = ""
            sConnect = sConnect & "Driver=SQL Server;"
            sConnect = sConnect & "Server=" & TxtServer.Text & ";"
            sConnect = sConnect & "User Id=ClientNPW" & ";"
            sConnect = sConnect & "Password=" & PWD.Text & ";"
        Else
            sConnect = ""
            sConnect = sConnect & "Driver=" & CboDrivers.Text & ";"
            sConnect = sConnect & "Server=" & TxtServer.Text & ";"
            sConnect = sConnect & "UID=" & ";"
            sConnect = sConnect & "PWD=" & ";"
        End If
        sConnect = sConnect & "Thrusted connection=true;"
        ConnRemota = sConnect
        On Error GoTo ControlErr
        cn.Open(sConnect)
        cn.Close()
        On Error GoTo ControlErr
        cn.Open(sConnect & "database=cogedatiazienda")
        ConnRemota = sConnect
        cn.Close()
        ControllaS = True
        ' CreaDBAzienda runs only after both test connections succeeded.
        CreaCoGeAzienda.CreaDBAzienda(True)
        On Error Resume Next
        Exit Function
ControlErr:
        MsgBox("Server" & vbCrLf & vbCrLf & sConnect & vbCrLf & vbCrLf & Err.Description)
    End Function

    Private Sub TxtServer_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtServer.Enter
        TxtServer.SelectionStart = 0
        TxtServer.SelectionLength = Len(TxtServer.Text)

    End Sub

    Private Sub TxtServer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtServer.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' After a successful test, the shared connection string and server name are saved to
            ' the same three files the confirm handler writes. Leggi_Server is then re-run before
            ' focus moves to the database combo.
            If ControllaS() = True Then
                Dim Nome_File_Src As String
                Nome_File_Src = "C:\Coge\Leggi_Server.txt"
                GestioneTxt.ScritturaTesto(Nome_File_Src, ConnRemota)
                Nome_File_Src = "C:\Coge\IndirizzoServer.txt"
                GestioneTxt.ScritturaTesto(Nome_File_Src, ConnRemota)

                Nome_File_Src = "C:\coge\NomeServer.txt"
                GestioneTxt.ScritturaTesto(Nome_File_Src, TxtServer.Text)
                Stringa = Leggi_Server()
                TxtDatabase.Focus()
            Else
                TxtServer.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub PWD_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PWD.Enter
        PWD.SelectionStart = 0
        PWD.SelectionLength = Len(PWD.Text)

    End Sub

    Private Sub PWD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PWD.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' The password box always leads to the server box, where ControllaS uses the password
            ' when CheckBox1 is checked.
            TxtServer.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Builds a SqlClient string, without Driver=, whose database comes from ApriDbSede.Nome_Db.
    ''' When checked it uses a SQL login with the PWD text; otherwise Trusted_connection=true. Any
    ''' previous cs is closed first with errors ignored. The numeric 0 and 1 assigned to the result
    ''' convert to False and True. Errors show the string and resume at the next statement. This
    ''' overwrites sConnect with the SqlClient form.
    ''' </summary>
    Private Function Apri_Cs1Azienda() As Boolean
        Apri_Cs1Azienda = 0
        On Error Resume Next
        If Not cs Is Nothing Then
            cs.Close()
        End If
        On Error GoTo ErrApri_cs
        Dim StringaCon As String
        StringaCon = ""
        If CheckBox1.Checked = True Then
            sConnect = ""
            sConnect = sConnect & "Server=" & TxtServer.Text & ";"
            sConnect = sConnect & "database=" & ApriDbSede.Nome_Db & ";"
            sConnect = sConnect & "User Id=ClientNPW" & ";"
            sConnect = sConnect & "Password=" & PWD.Text & ";"
        Else
            sConnect = ""
            sConnect = sConnect & "Server=" & TxtServer.Text & ";"
            sConnect = sConnect & "database=" & ApriDbSede.Nome_Db & ";"
            sConnect = sConnect & "Trusted_connection=true;"

        End If

        StringaCon = sConnect
        cs = New System.Data.SqlClient.SqlConnection(StringaCon)
        cs.Open()
        Apri_Cs1Azienda = 1


        Exit Function
ErrApri_cs:
        MsgBox(Err.Description & vbCrLf & "Apri_Cs1Azienda" & vbCrLf & StringaCon & vbCrLf & "Connessione asincrona")
        Resume Next
    End Function

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Checking the box moves focus to the password box, since ControllaS, ControllaDb and
        ' Apri_Cs1Azienda switch to a SQL login while it is checked; unchecking returns focus to
        ' the server box.
        If CheckBox1.Checked = True Then
            PWD.Focus()
        Else
            TxtServer.Focus()
        End If
    End Sub
End Class
