' Restores a training company database from a SQL Server backup file that the user picks, then
' registers it for the rest of the program. The user types a company name starting with "training"
' and presses Enter or Tab. That tests the server connection and clears ErroreConnsessione, and
' cmdOK_Click refuses to run while the flag is set. The OK handler makes sure a local temp
' database opens (Apri_Temp), drops any existing training database, and restores the last backup
' set with its data and log files relocated. It then writes rows in link_programma,
' directorybackup, IndirizziServers, UltimoServerAperto and contatorepd. The shared connections
' cn_master and cn_temp and the recordsets rrcd0 and rrcd1 are opened and closed in turn for each
' of these steps.
Option Strict Off
Option Explicit On

Friend Class CaricaTrainingBak
    Inherits System.Windows.Forms.Form
    Dim PP As Double
    Dim P As Double
    Dim pos As Double
    ''' <summary>
    ''' Query text buffer; in the code shown it is only filled by F_AreaBil.
    ''' </summary>
    Dim sSql As String
    ''' <summary>
    ''' Target database name. The name field's Enter handler sets it to the training name, and
    ''' cmdOK_Click assigns the same name again before the restore and registration SQL that
    ''' concatenate it.
    ''' </summary>
    Dim NomeDataBase As String
    ''' <summary>
    ''' Backup path returned by the file dialog. It stays empty when the user cancels the dialog but
    ''' chooses to continue. Verify_Backup receives this field, while the RESTORE statement uses the
    ''' local nomebak copy.
    ''' </summary>
    Dim NomeFileBak As String
    Private Declare Function SetFileAttributes Lib "kernel32.dll"  Alias "SetFileAttributesA"(ByVal lpFileName As String, ByVal dwFileAttributes As Integer) As Integer
    Private Declare Function OpenProcess Lib "kernel32.dll" (ByVal dwAccess As Integer, ByVal fInherit As Short, ByVal hObject As Integer) As Integer
    Const SYNCHRONIZE As Integer = &H100000
    Const NORMAL_PRIORITY_CLASS As Integer = &H20

	Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer
	Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
	''' <summary>
	''' Field order and widths follow the Win32 STARTUPINFO layout, so reordering or retyping fields
	''' would break marshaling to native process calls.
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
    ''' Mirrors the Win32 PROCESS_INFORMATION layout, which receives the new process and thread
    ''' handles and ids.
    ''' </summary>
    Private Structure PROCESS_INFORMATION
        Dim hProcess As Integer
        Dim hThread As Integer
        Dim dwProcessId As Integer
        Dim dwThreadId As Integer
    End Structure
    Dim verofalso As Boolean
	'questa roba serve per le api ODBC
	Const SQL_SUCCESS As Integer = 0
	Const SQL_FETCH_NEXT As Integer = 1
	Dim Nome_odbc As String
	Dim cboDrivers As String
	Dim sDAOConnect As String
	Dim sADOConnect As String
	Dim Sconnect As String
	Dim sDSN As String
	Dim name1 As String
	Dim Nome_folder As String
	'devo introdurre questa variabile per capire se ci sono errori nella
	'connessione perchè se ci sono errori impedisco l'esecuzione di questo programma
	Dim ErroreConnsessione As Boolean
	Private Declare Function SQLDataSources Lib "ODBC32.DLL" (ByVal henv As Integer, ByVal fDirection As Short, ByVal szDSN As String, ByVal cbDSNMax As Short, ByRef pcbDSN As Short, ByVal szDescription As String, ByVal cbDescriptionMax As Short, ByRef pcbDescription As Short) As Short
	Private Declare Function SQLAllocEnv Lib "ODBC32.DLL" (ByRef env As Integer) As Short
	''' <summary>
	''' The ANSI GetComputerName fills a caller-sized buffer and updates nSize. The Load handler
	''' trims the result at the first null character.
	''' </summary>
	Private Declare Function GetComputerName Lib "kernel32"  Alias "GetComputerNameA"(ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
	''' <summary>
	''' Checking the box only moves focus back to the name field; any focus error is ignored.
	''' </summary>
	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		On Error Resume Next
		Nome_Azienda.Focus()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

    ''' <summary>
    ''' Makes sure the local temp database CoGeDatiTemp can be opened, creating it at most once. It
    ''' first proves the local server answers through ConnServerLocale, then opens the local
    ''' connection string with the database clause appended. On the first failure it calls
    ''' CreaDataBaseTemp.CreaDBTemp and jumps back to SeSql2000, which rebuilds S_C_Temp from
    ''' scratch so the database clause is not appended twice. A second failure, or a failure
    ''' reaching the server, sets ErroreConnsessione, shows the error and closes the form;
    ''' cmdOK_Click checks that flag right after calling this.
    ''' </summary>
    Private Sub Apri_Temp()
        Dim creato As Boolean
SeSql2000:
        ApriDbSede.S_C_Temp = "Driver=SQL Server;Server=" & ApriDbSede.Nome_ServerLocal & ";UID=;PWD=;Trusted_Connection=yes;"
        ' Closing a connection that is not open raises an error, so the error is ignored here.
        On Error Resume Next
        cn_temp.Close()
        On Error GoTo err_sql
        cn_temp.Open(ApriDbSede.ConnServerLocale)
        cn_temp.Close()

        ApriDbSede.S_C_Temp = ApriDbSede.S_C_Temp & "database=CoGeDatiTemp"

        On Error GoTo err_Apri_Temp
        cn_temp.Open(ApriDbSede.S_C_Temp)
        cn_temp.Close()
        Exit Sub
err_Apri_Temp:
        ' creato records that creation was already tried, so the loop runs at most twice: the
        ' first failure creates the database, the second gives up.
        If creato Then GoTo err_sql
        creato = True
        ' Resume, unlike GoTo, clears the pending error so that the handler set on the next line
        ' can catch a failure inside CreaDBTemp.
        Resume crea_temp
crea_temp:
        On Error GoTo err_sql
        CreaDataBaseTemp.CreaDBTemp()
        GoTo SeSql2000
err_sql:
        ErroreConnsessione = True
        MsgBox(Err.Description & vbCrLf & "Sql non installato, impossibile continuare")
        Me.Close()
    End Sub

	''' <summary>
	''' Runs the whole installation. The flow is: guard checks, choice of the backup file, temp
	''' database check, existence test of the training database, drop and restore, registration in
	''' the shared tables, and reset of the restored counters. The CmdPlay_Click/CmdStop_Click pair
	''' from CaricaValoriControlli brackets the long work, and most failures jump to err_any.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If ErroreConnsessione Then
			MsgBox("Errore Connessione al DataBase")
			Exit Sub
		End If
		
		'se il programma continua vuol dire che posso interrogare il server online
		If IsNothing.IsNt(NomeDataBase) Then
			Nome_Azienda.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(Nome_Azienda.Text) Then
			Nome_Azienda.Focus()
			Exit Sub
		End If
		' Like with a trailing * is a prefix test, and LCase makes it case-insensitive. For
		' example "Training Nord" passes and "Demo" fails.
		If LCase(Nome_Azienda.Text) Like "training*" = False Then
			MsgBox("Nome azienda errato!!!")
			Nome_Azienda.Focus()
			Exit Sub
		End If
		
		' Suffix test. The "CogeDatiTraining" value set when the name field gains focus passes it.
		If LCase(NomeDataBase) Like "*training" = False Then
			MsgBox("Nome DB errato!!!")
			Exit Sub
		End If
		
		If MsgBox("Installo i dati sul server?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
			Exit Sub
		End If
        Dim nomebak As String = ""
		Dim trovatibak As Boolean

        Height = 470

		trovatibak = False
		NomeFileBak = ""
        'chiedo la localizzazione del file bak
        If LoadBakControl(CommonDialog1, nomebak) Then
            NomeFileBak = nomebak
        ElseIf MsgBox("Se decidi di uscire dal programma di installazione i dati non" & vbCrLf & _
                        "saranno presenti nei DB. Sei sicuro di voler uscire ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Me.Close()
            Exit Sub
        End If

        Me.Refresh()
        Apri_Temp()
        If ErroreConnsessione Then Exit Sub

        Sconnect = ApriDbSede.ConnServer
        ApriDbSede.S_C_sql = Sconnect

        ' Opening without a database only proves the server is reachable; a failure goes to salta,
        ' which re-enables the name field.
        On Error GoTo salta
        cn_master.Open(Sconnect)
        cn_master.Close()
        ' Opening the training database itself tests whether it exists. If it opens, the user is
        ' asked whether to replace it. If it fails, no_db resumes at SeSql2000 inside the Else
        ' branch, so a missing database goes straight to the restore with no question.
        On Error GoTo no_db
        NomeDataBase = "CoGeDatiTraining"

        Sconnect = Sconnect & "database=" & NomeDataBase
        cn_master.Open(Sconnect)

        If MsgBox("Il Db Esiste già, vuoi sostituirlo?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            MsgBox("Aborted!!!")
            cn_master.Close()
            Exit Sub
        Else
            cn_master.Close()
SeSql2000:
            ' Started here; every later exit through salta, err_any or the backup checks calls
            ' CmdStop_Click.
            CaricaValoriControlli.CmdPlay_Click((Me))
            Sconnect = ApriDbSede.ConnServer


            lblSteps.Text = "installazione DB....."
            Me.Refresh()

            NomeDataBase = "CoGeDatiTraining"


            ApriDbSede.Apri_SCTemp()

            'questa è la verifica della presenza dei file fisici da controllare prima del ripristino
            ApriDbSede.Verify_Backup(NomeDataBase, NomeFileBak)
            ' The shared error flag is reset before leaving so that the next attempt does not stop
            ' at once.
            If ApriDbSede.Errore Then
                ApriDbSede.Errore = False
                Exit Sub
            End If

            ' Both logical file names are needed for the MOVE clauses of the restore, so an empty
            ' one stops the install.
            If IsNothing.IsNt(ApriDbSede.F_OrigineMdf) Then
                CaricaValoriControlli.CmdStop_Click((Me))
                MsgBox("Errore nel Backup")
                Exit Sub
            End If

            If IsNothing.IsNt(ApriDbSede.F_OrigineLdf) Then
                CaricaValoriControlli.CmdStop_Click((Me))
                MsgBox("Errore nel Backup")
                Exit Sub
            End If

            Dim posizione As Integer

            ' The row with the highest Position is read, so the restore uses the last backup set
            ' in the file. For example, with sets at positions 1, 2 and 3, FILE = 3. An empty
            ' table leaves posizione at 0 for the check below.
            With rrcd1
                .Open("select * from HeaderListOnly order by position desc", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                posizione = 0
                If Not .EOF Then
                    posizione = .Fields("Position").Value
                End If
                .Close()
            End With

            If IsNothing.IsNt(posizione) Then
                CaricaValoriControlli.CmdStop_Click((Me))
                MsgBox("Errore nel Backup")
                Exit Sub
            End If

            cn_temp.Close()
            Dim dataDirectory As String
            Sconnect = ApriDbSede.ConnServer

            On Error GoTo err_any
            cn_master.Open(Sconnect)
            NomeDataBase = "CoGeDatiTraining"

camp:
            On Error GoTo camp
            ' Single-user mode with immediate rollback disconnects other sessions so that the DROP
            ' can proceed. Both statements carry IF EXISTS, and failures here are ignored.
            sql = "" & vbCrLf & " IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & NomeDataBase & "') ALTER DATABASE [" & NomeDataBase & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE"
            sql = sql & vbCrLf & "IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & NomeDataBase & "') DROP DATABASE [" & NomeDataBase & "]"

            On Error Resume Next
            cn_master.Execute(sql)

            On Error Resume Next
            ' Default data folder. It is replaced only when VerSql matches one of the listed year
            ' or numeric pairs; any other value keeps the default.
            dataDirectory = "C:\Coge\Sedi\"


            If VerSql = "2016" Or VerSql = "130" Then
                dataDirectory = "C:\Coge\Sedi2016\"
            ElseIf VerSql = "2019" Or VerSql = "150" Then
                dataDirectory = "C:\Coge\Sedi2019\"
            ElseIf VerSql = "2022" Or VerSql = "160" Then
                dataDirectory = "C:\Coge\Sedi2022\"
            End If




            ' When Verify_Backup supplied a folder for the data file, both files are moved there.
            ' F_IndirizzoMdf is joined straight to the file name, so it has to end with a path
            ' separator.
            If Not IsNothing.IsNt(ApriDbSede.F_IndirizzoMdf) Then

                'io ho trovato una directory dove mettere i miei files quindi       
                sql = "RESTORE DATABASE [" & NomeDataBase & "]"
                ' Doubling single quotes keeps a path containing an apostrophe inside the N'...'
                ' literal.
                sql = sql & vbCrLf & " From DISK = N'" & Replace(nomebak, "'", "''") & "' "
                sql = sql & vbCrLf & " WITH  "
                sql = sql & vbCrLf & " FILE = " & posizione & ",  " & vbCrLf
                ' MOVE gives the physical files the target database's name, whatever the names in
                ' the source backup.
                sql = sql & vbCrLf & " MOVE N'" & ApriDbSede.F_OrigineMdf & "' "
                sql = sql & vbCrLf & " TO N'" & ApriDbSede.F_IndirizzoMdf & NomeDataBase & ".mdf'  ," & vbCrLf
                sql = sql & vbCrLf & " MOVE N'" & ApriDbSede.F_OrigineLdf & "' "
                sql = sql & vbCrLf & " TO N'" & ApriDbSede.F_IndirizzoMdf & NomeDataBase & ".LDF',   "
                sql = sql & vbCrLf & " NOUNLOAD,  STATS = 10"

                On Error GoTo err_any
                cn_master.Execute(sql)
                GoTo AddRec
            End If
            ' With no folder from Verify_Backup, the version-based dataDirectory chosen above is
            ' used.
            sql = "RESTORE DATABASE [" & NomeDataBase & "]"
            sql = sql & vbCrLf & " From DISK = N'" & Replace(nomebak, "'", "''") & "' "
            sql = sql & vbCrLf & " WITH  "
            sql = sql & vbCrLf & " FILE = " & posizione & ",  " & vbCrLf
            sql = sql & vbCrLf & " MOVE N'" & ApriDbSede.F_OrigineMdf & "' "
            sql = sql & vbCrLf & " TO N'" & dataDirectory & NomeDataBase & ".mdf'  ," & vbCrLf
            sql = sql & vbCrLf & " MOVE N'" & ApriDbSede.F_OrigineLdf & "' "
            sql = sql & vbCrLf & " TO N'" & dataDirectory & NomeDataBase & ".LDF',   "
            sql = sql & vbCrLf & " NOUNLOAD,  STATS = 10"

            On Error GoTo err_any
            cn_master.Execute(sql)
AddRec:
            ' Returns the database to multi-user access so that other sessions can connect after
            ' the restore.
            sql = vbCrLf & "ALTER DATABASE [" & NomeDataBase & "] SET MULTI_USER"
            cn_master.Execute(sql)
            cn_master.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default

            On Error GoTo err_any
            Sconnect = ApriDbSede.ConnServer
            Sconnect = Sconnect & "database=cogedatiazienda"

            cn_master.Open(Sconnect)

            ' These two names would never be registered as companies; they skip straight past the
            ' registration steps.
            If LCase(NomeDataBase) = "cogedatiazienda" Then
                GoTo nn_c
            ElseIf LCase(NomeDataBase) = "cogedatitemp" Then
                GoTo nn_c
            End If


            ' Looks up the registration row by database name. A new row gets default npw file
            ' names, an existing one is updated in place, and the fields below are written either
            ' way.
            sql = "select * from link_programma "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " dbname like '"
            sql = sql & NomeDataBase
            sql = sql & "' "

            rrcd1.Open(sql, cn_master, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
                rrcd1.Fields("npw_access").Value = "npw_locale_sql.mdb"
                rrcd1.Fields("npw_sql").Value = "npw_locale_sql.mdb"
            Else

                rrcd1.MoveFirst()

            End If

            With rrcd1
                .Fields("Stringa_connessione_sql").Value = NomeDataBase
                .Fields("Nserver").Value = ApriDbSede.Nome_Server
                .Fields("DBname").Value = NomeDataBase

                .Fields("nometerminale").Value = ApriDbSede.NomePc

                .Fields("IndirizzoMdf").Value = ApriDbSede.F_IndirizzoMdf & NomeDataBase & ".mdf"

                ' Unlike the data file path, the log path gets a separator added between the
                ' folder and the file name.
                .Fields("IndirizzoLdf").Value = ApriDbSede.F_IndirizzoLdf() & "\" & NomeDataBase & ".ldf"

                ' The optional fields are written only when non-empty, so values already on an
                ' existing row survive.
                If Not IsNothing.IsNt(Nome_Azienda.Text) Then
                    .Fields("NomeAzienda").Value = Nome_Azienda.Text
                End If
                If Not IsNothing.IsNt(ApriDbSede.Nome_UID) Then
                    .Fields("nRoot").Value = ApriDbSede.Nome_UID
                End If
                If Not IsNothing.IsNt(ApriDbSede.Nome_PWD) Then
                    .Fields("nPassw").Value = ApriDbSede.Nome_PWD
                End If
            End With

            rrcd1.Update()
            rrcd1.Close()

            Me.Refresh()

            cn_master.Close()

            Sconnect = ApriDbSede.ConnServer
            Sconnect = Sconnect & "database=" & NomeDataBase & ";"

            On Error GoTo err_any
            cn_master.Open(Sconnect)

            With rrcd1
                ' A backup-folder row is created only when the restored database has none, using
                ' the site number from CaricaValore and a default folder. NomeFile is set on the
                ' current row in either case.
                .Open("select * from directorybackup", cn_master, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If .EOF Then
                    .AddNew()

                    .Fields("numerosede").Value = CaricaValoriControlli.CaricaValore("sede", "IdSede", "IdSede", 1)

                    .Fields("DirectoryFile").Value = "C:\Coge\Cogedati"
                End If

                .Fields("NomeFile").Value = NomeDataBase
            End With

            rrcd1.Update()
            rrcd1.Close()

nn_c:
        End If

        On Error Resume Next
        cn_master.Close()


        ApriDbSede.Apri_SCTemp()

        On Error GoTo err_any
        ' IF NOT EXISTS lets this run on every install without failing once the table exists in
        ' the temp database.
        sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[IndirizziServers]') AND type in (N'U'))"
        sql = sql & vbCrLf & " create table IndirizziServers  ("
        sql = sql & vbCrLf & " Id int not null ,"
        sql = sql & vbCrLf & " Indirizzo nvarchar(50) not null,"
        sql = sql & vbCrLf & " NomeServer nvarchar(500) not null,"
        sql = sql & vbCrLf & " LeggiServer nvarchar(500) not null,"
        sql = sql & vbCrLf & " NomeServerLocal nvarchar(500) not null,"
        sql = sql & vbCrLf & " LeggiServerLocal nvarchar(500) not null"
        sql = sql & vbCrLf & ")"

        On Error GoTo err_any
        cn_temp.Execute(sql)

        sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[UltimoServerAperto]') AND type in (N'U'))"
        sql = sql & vbCrLf & " create table UltimoServerAperto  ("
        sql = sql & vbCrLf & " Id int not null ,"
        sql = sql & vbCrLf & " Indirizzo nvarchar(50) not null,"
        sql = sql & vbCrLf & " NomeServer nvarchar(500) not null,"
        sql = sql & vbCrLf & " NomeDB nvarchar(500) not null"
        sql = sql & vbCrLf & ")"

        cn_temp.Execute(sql)

        With rrcd1
            ' Rows 1 and 2 are deleted and inserted again, so repeated installs never duplicate
            ' them; rows with other ids are left untouched.
            cn_temp.Execute("delete from IndirizziServers where Id in (1, 2)")
            .Open("indirizziservers", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' Row 1 describes the shared network server and keeps both its remote and local
            ' connection data. Row 2 uses the local server name and connection string in every
            ' field.
            .AddNew()
            .Fields("id").Value = 1
            .Fields("Indirizzo").Value = "Server Condiviso in Rete"
            .Fields("nomeserver").Value = ApriDbSede.Nome_Server
            .Fields("nomeserverlocal").Value = ApriDbSede.Nome_ServerLocal
            .Fields("LeggiServer").Value = ApriDbSede.ConnServer
            .Fields("LeggiServerLocal").Value = ApriDbSede.ConnServerLocale
            .Update()

            .AddNew()
            .Fields("id").Value = 2
            .Fields("Indirizzo").Value = "Server Locale"
            .Fields("nomeserver").Value = ApriDbSede.Nome_ServerLocal
            .Fields("nomeserverlocal").Value = ApriDbSede.Nome_ServerLocal
            .Fields("LeggiServer").Value = ApriDbSede.ConnServerLocale
            .Fields("LeggiServerLocal").Value = ApriDbSede.ConnServerLocale
            .Update()
            .Close()

            ' Update-or-insert of the single row with id 1, recording the server and database last
            ' opened.
            .Open("select * from UltimoServerAperto where ID = 1", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then .AddNew()
            .Fields("id").Value = 1
            .Fields("Indirizzo").Value = "Ultimo accesso al Server"
            .Fields("nomeserver").Value = ApriDbSede.Nome_Server
            .Fields("NomeDb").Value = NomeDataBase
            .Update()
            .Close()


        End With

        cn_temp.Close()


        On Error GoTo err_any
        Sconnect = ApriDbSede.ConnServer
        Sconnect = Sconnect & "database=" & NomeDataBase
        cn_master.Open(Sconnect)
        rrcd0.Open("contatorepd", cn_master, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.Open("select max(Numerotransazione) as Massimo from partitadoppia where idsede = " & Id_SedeLocale, cn_master, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Works on the first counter row, creating it when the table is empty.
        If rrcd0.EOF Then
            rrcd0.AddNew()
        End If

        With rrcd0
            ' The counter resumes from the highest transaction number of this site, so new entries
            ' follow the restored ones. For example, a max of 1520 gives Contatore 1520, and no
            ' rows or NULL gives 0. The page, progressive and totals go back to 0, and
            ' ultimadatalgg copies Iddate from the same row.
            If Not rrcd1.EOF And Not IsDBNull(rrcd1.Fields("Massimo").Value) Then
                .Fields("Contatore").Value = rrcd1.Fields("Massimo").Value
            Else
                .Fields("Contatore").Value = 0
            End If
            .Fields("UltimaPaginaLgg").Value = 0
            .Fields("UltimoProgrLgg").Value = 0
            .Fields("TotaleDare").Value = 0
            .Fields("TotaleAvere").Value = 0
            .Fields("ultimadatalgg").Value = .Fields("Iddate").Value
        End With

        rrcd0.Update()

        rrcd0.Close()
        On Error GoTo err_any
        Identificasede.Id_SedeGlobale = Id_SedeLocale()  'prende l'id della sede che sto aprendo e lo carica nella globale
        On Error GoTo err_any
        cn_master.Close()
        On Error GoTo err_any

        ' Separate connection to the company registry, so this step does not depend on the state
        ' of cn_master.
        Dim Cn_Link As ADODB.Connection = New ADODB.Connection
        If Not IsNothing.IsNt(NomeDataBase) Then


            ApriDbSede.Stringa = ApriDbSede.ConnServer
            ApriDbSede.Stringa = ApriDbSede.Stringa & "database=cogedatiazienda"


            Cn_Link.Open(ApriDbSede.Stringa)

            ' Second registration pass on link_programma, looked up by the same dbname pattern.
            ' When it finds the same row, its empty nRoot and nPassw are the values left after the
            ' whole install.
            sql = " select * from link_programma where dbname like '" & NomeDataBase & "'"



            rrcd1.Open(sql, Cn_Link, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            On Error GoTo err_any

            If rrcd1.EOF Then
                rrcd1.AddNew()

                rrcd1.Fields("npw_access").Value = "Npw_locale_sql.mdb"
                rrcd1.Fields("npw_sql").Value = "Npw_locale_sql.mdb"

            End If


            With rrcd1

                .Fields("DBname").Value = NomeDataBase
                ' Left caps the texts at 255 characters before they are stored.
                .Fields("NomeAzienda").Value = Microsoft.VisualBasic.Left(Nome_Azienda.Text, 255)
                .Fields("Stringa_connessione_sql").Value = Microsoft.VisualBasic.Left(NomeDataBase, 255)
                .Fields("Nserver").Value = ApriDbSede.Nome_Server
                .Fields("nRoot").Value = ""
                .Fields("nPassw").Value = ""
                .Fields("Ultimo").Value = 0

            End With

            rrcd1.Update()
            rrcd1.Close()
            Cn_Link.Close()


        End If
        ' Normal end: recordsets are released, the progress bracket is stopped and the form
        ' closes.
        Close_rrcd()
        CaricaValoriControlli.CmdStop_Click((Me))
        MsgBox("Done")
        Me.Close()
        Exit Sub
no_db:
        ' Reached when the training database cannot be opened; continues inside the restore
        ' branch.
        Resume SeSql2000
salta:
        CaricaValoriControlli.CmdStop_Click((Me))
        MsgBox("La connessione non è valida")
        Nome_Azienda.Enabled = True
        Nome_Azienda.Focus()
        Exit Sub
' Resume Next continues at the statement after the failing one, so the later steps still run after
' the message is shown.
err_any:
        CaricaValoriControlli.CmdStop_Click((Me))
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns idsede of the first Sede row read through ModuliUniversali.cn_master, or 0 when the
    ''' table is empty. The return type is String, so callers get the number as text. Errors are
    ''' ignored.
    ''' </summary>
    Public Function Id_SedeLocale() As String
        On Error Resume Next
        ModuliUniversali.TblInput = "Select * from Sede"
        Dim rr_Renamed As New ADODB.Recordset
        rr_Renamed.Open(ModuliUniversali.TblInput, ModuliUniversali.cn_master, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rr_Renamed.EOF Then

        Else

            rr_Renamed.MoveFirst()
            Id_SedeLocale = rr_Renamed.Fields("idsede").Value
            rr_Renamed.Close()
            Exit Function

        End If
        rr_Renamed.Close()
        Id_SedeLocale = 0
    End Function
    Private Sub Importa_dati()
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Entering the button with either name empty sends focus back to the name field.
    ''' </summary>
    Private Sub cmdOK_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Enter
        If IsNothing.IsNt(NomeDataBase) Then
            Nome_Azienda.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Nome_Azienda.Text) Then
            Nome_Azienda.Focus()
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' TreatForms.Back_Form runs on every close, including closes triggered from error paths inside
    ''' Apri_Temp and cmdOK_Click.
    ''' </summary>
    Private Sub CaricaTrainingBak_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TreatForms.Back_Form()
    End Sub

    ''' <summary>
    ''' Gaining focus marks the connection as unverified again, so cmdOK_Click will refuse until
    ''' Enter or Tab revalidates. The whole text is selected for retyping.
    ''' </summary>
    Private Sub Nome_Azienda_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nome_Azienda.Enter
        ErroreConnsessione = True
        NomeDataBase = "CogeDatiTraining"
        Nome_Azienda.SelectionStart = 0
        Nome_Azienda.SelectionLength = Len(Nome_Azienda.Text)
    End Sub

    Private Sub Nome_Azienda_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome_Azienda.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) and Tab (9) trigger validation; other keys pass through.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If LCase(Nome_Azienda.Text) Like "training*" = False Then
                MsgBox("Nome azienda errato!!!")
                GoTo salta
            End If
            On Error Resume Next
            cn.Close()

            Sconnect = ApriDbSede.ConnServer
            On Error GoTo err_connessione
            cn.Open(Sconnect)

            cn.Close()
            On Error GoTo no_test

            ' Success: the flag is cleared, OK is enabled and the form grows to its middle height.
            ErroreConnsessione = False


            cmdOK.Enabled = True
            Me.Height = 340
            GoTo salta

err_connessione:
            ErroreConnsessione = True
            MsgBox(Err.Description & vbCrLf & "Errore connessione! Controlla il nome del server")
            GoTo salta
no_test:
            ErroreConnsessione = True
salta:
        End If
        ' The key is written back unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Returns the balance area description for a project id, taken from the first row of the join
    ''' between projects and areas. GROUP BY removes repeated title and description pairs. An empty
    ''' id or no match returns a single space.
    ''' </summary>
    Public Function F_AreaBil(ByRef C_Progetto As Double) As String
        Dim appo As String
        appo = " "
        If IsNothing.IsNt(C_Progetto) Then
        Else
            Dim rs_Renamed As New ADODB.Recordset
            With rs_Renamed
                sSql = "SELECT     progetti.TitoloBreve, AreeBilanci.Descrizione"
                sSql = sSql & " FROM         progetti INNER JOIN"
                sSql = sSql & " AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto INNER JOIN"
                sSql = sSql & " AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil"
                sSql = sSql & " where idprogetto = " & C_Progetto
                sSql = sSql & " GROUP BY progetti.TitoloBreve, AreeBilanci.Descrizione"

                .Open(sSql, ModuliUniversali.cn_master, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not .EOF Then

                    appo = .Fields("descrizione").Value

                End If
                .Close()
            End With
        End If
        F_AreaBil = appo
    End Function

    ''' <summary>
    ''' Starts the form at its smallest height, stores the computer name in ApriDbSede.NomePc, sets
    ''' the default of Check1 from the SQL version and closes any connections left open.
    ''' </summary>
    Private Sub CaricaTrainingBak_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Height = 180
        ApriDbSede.NomePc = Space(255)
        Dim Stts As Integer
        Dim Nome As String = Space(255)
        Dim Size As Integer = 255
        Stts = GetComputerName(Nome, Size)
        ' The API writes a null-terminated string into the space-filled buffer. Cutting before the
        ' first null keeps only the name.
        ApriDbSede.NomePc = Microsoft.VisualBasic.Left(Nome, InStr(Nome, Chr(0)) - 1)
        Check1.CheckState = CheckState.Checked
        ' Check1 starts checked and is cleared only when F_SqlVersion exceeds 90.
        If (ApriDbSede.F_SqlVersion > 90) Then
            Check1.CheckState = CheckState.Unchecked
        End If
        ' Closing connections that are already closed raises errors, which are ignored.
        On Error Resume Next
        cn.Close()
        cn_temp.Close()
        cn_master.Close()
    End Sub

End Class
