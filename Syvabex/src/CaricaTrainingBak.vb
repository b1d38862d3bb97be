' Restores a SQL Server backup into a training company database and registers it in the
' link_programma table of cogedatiazienda. CmdOK_Click drives the whole job in one pass. It checks
' the fields and the name rules, relies on the ErroreConnsessione flag that Nome_Enter sets, and
' gets the backup path from LoadBakControl. It then tests the server, asks before replacing an
' existing database, checks the backup through Verify_Backup and HeaderListOnly, and finally
' drops, restores and records the database. Nome_KeyPress builds the database name from the
' company name, and the Load handler translates the form and fills in the server.
' AggiornaScadenziari and AggiornaDatiAzienda hold schema-update statements that run on cn and
' skip any statement that fails.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Friend Class CaricaTrainingBak
	Inherits System.Windows.Forms.Form
	Dim C_server As Double
    ''' <summary>
    ''' ANSI GetComputerNameA from kernel32: the caller passes a preallocated string buffer and its
    ''' size by reference, and the API writes the name into the buffer and the copied length back
    ''' into nSize.
    ''' </summary>
    Private Declare Function GetComputerName Lib "kernel32.dll" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    ''' <summary>
    ''' Mirrors the Win32 STARTUPINFO layout field for field, so the members must keep this order
    ''' and these widths for the structure to be passed to native calls.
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
    ''' Mirrors the Win32 PROCESS_INFORMATION layout: the process and thread handles followed by
    ''' their ids.
    ''' </summary>
    Private Structure PROCESS_INFORMATION
        Dim hProcess As Integer
        Dim hThread As Integer
        Dim dwProcessId As Integer
        Dim dwThreadId As Integer
    End Structure
    ''' <summary>
    ''' Target database name, copied from newDatabase.Text before the name rules and again before
    ''' the restore and the registration steps.
    ''' </summary>
    Dim NomeDataBase As String

    ''' <summary>
    ''' Backup path handed to Verify_Backup; a UNC path is rewritten to a C:\ path first, while the
    ''' RESTORE statement itself reads LeggiFileBak as picked.
    ''' </summary>
    Dim NomeFileBak As String
    Dim verofalso As Boolean
    ''' <summary>
    ''' Standard ODBC values for a successful call and for the fetch-next direction.
    ''' </summary>
    Const SQL_SUCCESS As Integer = 0
    Const SQL_FETCH_NEXT As Integer = 1

    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Close()
    End Sub


    ''' <summary>
    ''' Runs the whole install: field guards, name rules, connection flag, file choice, existence
    ''' test, backup verification, drop, restore and registration. Error handling moves between
    ''' labels: L2 for an unreachable server, L0 to skip the replace prompt when the target cannot
    ''' be opened, and L3 to report and continue. Because L3 ends with Resume Next, a failing
    ''' statement after it is armed shows its message and the next statement still runs.
    ''' </summary>
    Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Each guard puts focus on the first field that IsNothing.IsNt flags and stops; the same
        ' three checks run again after the name rules.
        If IsNothing.IsNt(Me.TXTServer.Text) Then
            Me.TXTServer.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Me.newDatabase.Text) Then
            Me.newDatabase.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Me.Nome.Text) Then
            Me.Nome.Focus()
            Exit Sub
        End If
        NomeDataBase = newDatabase.Text
        ' The name must contain training in any letter case. For example, CogeDatiTraining passes,
        ' while the form's default Test is refused and the field is cleared.
        If Not LCase(NomeDataBase) Like "*training*" Then
            MsgBox("Wrong database name !!!!!")
            newDatabase.Text = ""
            newDatabase.Focus()
            Exit Sub
        End If
        ' ErroreConnsessione is cleared only by Nome_Enter after a test open of the server
        ' connection succeeds, so the user must have entered the Nome field while a reachable
        ' server was set.
        If ErroreConnsessione Then
            MsgBox("Errore Connessione al DataBase")
            Exit Sub
        End If
        ' Second name rule: the exact name CogeDati, or any name containing archivio, is refused.
        ' For example, archiviotraining passes the first rule but stops here.
        If NomeDataBase Like "CogeDati" Or NomeDataBase Like "*archivio*" Then
            MsgBox("Wrong database name !!!!!")
            newDatabase.Text = ""
            newDatabase.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Me.TXTServer.Text) Then
            Me.TXTServer.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Me.newDatabase.Text) Then
            Me.newDatabase.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Me.Nome.Text) Then
            Me.Nome.Focus()
            Exit Sub
        End If
        ' Last confirmation before the file dialog or any server work; answering No leaves
        ' everything untouched.
        If MsgBox("Installo i dati ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Dim LeggiFileBak As String
        LeggiFileBak = ""
        ' The wait cursor stays until the restore statements have been sent, and verofalso is
        ' reset for this run.
        Me.Cursor = Cursors.AppStarting
        verofalso = False
        ' When LoadBakControl returns True, LeggiFileBak holds the backup path it produced through
        ' CommonDialog1.
        If LoadBakControl(CommonDialog1, LeggiFileBak) Then


            NomeFileBak = LeggiFileBak

            Dim I As Integer
            ' For \\srv\share\x.bak, the first InStr finds \\ at 1 and the second finds the
            ' backslash after the server name at 6. Len is 17, so Right keeps 11 characters,
            ' share\x.bak, and NomeFileBak becomes C:\share\x.bak.
            I = InStr(1, NomeFileBak, "\\")
            If Not IsNothing.IsNt(I) Then
                Dim trovato As Integer
                I = InStr(3, NomeFileBak, "\")
                trovato = Len(NomeFileBak) - I
                NomeFileBak = VB.Right(NomeFileBak, trovato)
                NomeFileBak = "C:\" & NomeFileBak
            End If
        Else
            ' Yes closes the form; No carries on with the steps below.
            If MsgBox("Se decidi di uscire dal programma di installazione i dati non" & Chr(13) & Chr(10) & "sono presenti nel DB. Sei sicuro di voler uscire ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Me.Close()
                Exit Sub
            End If

        End If

        Me.Refresh()
        ' The fields are checked once more after the dialog, before any connection is made.
        If IsNothing.IsNt(Me.TXTServer.Text) Or IsNothing.IsNt(Me.newDatabase.Text) Or IsNothing.IsNt(Me.Nome.Text) Then Exit Sub
        ' Apri_DbTempRemoto is called before ConnTempServerRemoto is read. Nome_Server, Nome_UID,
        ' Nome_PWD and S_C_sql are program-wide values that this form sets for later use.
        Apri_DbTempRemoto()
        Sconnect = ConnTempServerRemoto

        Nome_Server = TXTServer.Text
        Nome_UID = ""
        Nome_PWD = ""
        S_C_sql = Sconnect

        'vediamo se c'e' il db

        On Error GoTo L2
        ' Opening without a database only tests that the server answers; a failure jumps to L2.
        cn.Open(Sconnect)
        cn.Close()

        ' With database= appended, a failed open means the target is absent, and control goes to
        ' L0, skipping the replace prompt. A successful open means the target exists, and the user
        ' must agree to replace it.
        On Error GoTo L0
        Sconnect = Sconnect + "database=" & newDatabase.Text

        cn.Open(Sconnect)


        If MsgBox("Il Db Esiste già, vuoi sostituirlo?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            MsgBox("Aborted!!!")
            cn.Close()
            Exit Sub
        End If

        cn.Close()

' Both paths meet here with Sconnect reset to the server-only string.
L0:
        Sconnect = ConnTempServerRemoto
        Me.Refresh()

        Apri_DbTempRemoto()

        NomeDataBase = newDatabase.Text

        ' Verify_Backup receives the name and NomeFileBak and reports trouble through the shared
        ' Errore flag. The flag is cleared here before leaving so the next run starts clean.
        Verify_Backup(NomeDataBase, NomeFileBak)

        If Errore Then
            Errore = False
            Exit Sub
        End If
        ' F_OrigineServerMdf and F_OrigineServerLdf feed the two MOVE clauses of the restore, so a
        ' flagged value from either stops the run.
        If IsNothing.IsNt(F_OrigineServerMdf()) Then
            MsgBox("Errore nel Backup")
            Exit Sub
        End If
        If IsNothing.IsNt(F_OrigineServerLdf()) Then
            MsgBox("Errore nel Backup")
            Exit Sub
        End If
        With rrcd1
            ' Sorting HeaderListOnly by position descending puts the highest backup position
            ' first. For example, positions 1, 2 and 3 give pos = 3, used below as FILE = 3. An
            ' empty table leaves pos at 0, which goes through the IsNothing.IsNt check before
            ' cn_temp is closed.
            .Open("select * from HeaderListOnly order by position desc", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        End With
        Dim pos As Integer = 0
        If Not rrcd1.EOF Then
            pos = rrcd1.Fields("Position").Value
        End If
        rrcd1.Close()

        If IsNothing.IsNt(pos) Then
            MsgBox("Errore nel Backup")
            Exit Sub
        End If
        cn_temp.Close()

        Sconnect = ConnTempServerRemoto
        ' From here on, errors go to L3, which shows the message and resumes at the next
        ' statement, so the drop, restore and registration steps keep going after a failure.
        On Error GoTo L3
        cn.Open(Sconnect)

        NomeDataBase = newDatabase.Text

        ' The name is escaped twice: quotes are doubled for the N'' literal compared against
        ' sysdatabases, and closing brackets are doubled for the identifier. A name such as
        ' a]b'training becomes N'a]b''training' and [a]]b'training].
        cn.Execute("IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & Replace(NomeDataBase, "'", "''") & "') DROP DATABASE " & "[" & Replace(NomeDataBase, "]", "]]") & "]")
        ' Dropping a leftover LoadDbBackupAsDatabase procedure fails when none exists, and errors
        ' are ignored for that statement only.
        On Error Resume Next
        sql = "drop procedure LoadDbBackupAsDatabase"
        cn.Execute(sql)
        Dim DirDatabase As String
        DirDatabase = "C:\Coge\Sedi\"
        ' The data folder follows VerSql, which may hold either the year or the compatibility
        ' number: 2016 or 130, 2019 or 150, and 2022 or 160 pick the matching Sedi folder, and
        ' anything else keeps C:\Coge\Sedi\. With VerSql 150 and CogeDatiTraining, the log goes to
        ' C:\Coge\Sedi2019\CogeDatiTraining.LDF.
        If VerSql = "2016" Or VerSql = "130" Then
            DirDatabase = "C:\Coge\Sedi2016\"
        Else
            If VerSql = "2019" Or VerSql = "150" Then
                DirDatabase = "C:\Coge\Sedi2019\"
            Else
                If VerSql = "2022" Or VerSql = "160" Then
                    DirDatabase = "C:\Coge\Sedi2022\"
                End If
            End If
        End If
        ' The RESTORE is wrapped in a procedure that is created, executed and then dropped on the
        ' server-only connection cn.
        sql = "CREATE PROCEDURE LoadDbBackupAsDatabase "
        sql = sql & Chr(13) & Chr(10) & "AS"
        sql = sql & Chr(13) & Chr(10) & "BEGIN"
        sql = sql & Chr(13) & Chr(10) & " RESTORE DATABASE [" & Replace(NomeDataBase, "]", "]]") & "]"
        sql = sql & Chr(13) & Chr(10) & " From DISK = N'" & Replace(LeggiFileBak, "'", "''") & "' "

        sql = sql & Chr(13) & Chr(10) & " WITH  "

        ' FILE selects the backup set at position pos. The MOVE clauses place the data and log
        ' files under DirDatabase, named after the database, and STATS = 10 reports progress every
        ' ten percent.
        sql = sql & " FILE = " & pos & ",  " & Chr(13) & Chr(10)
        sql = sql & " MOVE N'" & F_OrigineServerMdf() & "' "
        sql = sql & " TO N'" & DirDatabase & Replace(NomeDataBase, "'", "''") & ".mdf '  ," & Chr(13) & Chr(10)
        sql = sql & " MOVE N'" & F_OrigineServerLdf() & "' "
        sql = sql & " TO N'" & DirDatabase & Replace(NomeDataBase, "'", "''") & ".LDF',   "
        sql = sql & " NOUNLOAD,  STATS = 10"
        sql = sql & Chr(13) & Chr(10) & "END"

        On Error GoTo L3
        ' Create, execute and drop all run under L3, so a failing restore is reported and the
        ' following statements still run.
        cn.Execute(sql)
        sql = " EXEC LoadDbBackupAsDatabase"
        cn.Execute(sql)
        sql = "drop procedure LoadDbBackupAsDatabase"
        cn.Execute(sql)
        cn.Close()
        Me.Cursor = Cursors.Default
        On Error GoTo L3
        ' The first registration happens in cogedatiazienda through ConnServer. The names
        ' cogedatiazienda and cogedatitemp skip it and jump straight to L1.
        Sconnect = ConnServer + "database=cogedatiazienda"
        cn.Open(Sconnect)
        If LCase(NomeDataBase) = "cogedatiazienda" Then GoTo L1
        If LCase(NomeDataBase) = "cogedatitemp" Then GoTo L1

        ' Looks up the link_programma row for this dbname. If none is found, a new row gets the
        ' npw_locale_sql.mdb defaults; otherwise the first match is updated.
        sql = "select * from link_programma "
        sql = sql + " where "
        sql = sql + " dbname = '" & Replace(NomeDataBase, "'", "''") & "' "


        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        End With


        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("npw_access").Value = "npw_locale_sql.mdb"
            rrcd1.Fields("npw_sql").Value = "npw_locale_sql.mdb"
        Else
            rrcd1.MoveFirst()
        End If
        ' Recomputed with the same VerSql rule, so IndirizzoMdf and IndirizzoLdf record the folder
        ' that the restore used.
        DirDatabase = "C:\Coge\Sedi\"
        If VerSql = "2016" Or VerSql = "130" Then
            DirDatabase = "C:\Coge\Sedi2016\"
        Else
            If VerSql = "2019" Or VerSql = "150" Then
                DirDatabase = "C:\Coge\Sedi2019\"
            Else
                If VerSql = "2022" Or VerSql = "160" Then
                    DirDatabase = "C:\Coge\Sedi2022\"
                End If
            End If
        End If
        With rrcd1
            ' Stringa_connessione_sql and DBname both receive the database name, and nometerminale
            ' receives NomePc. NomeAzienda, nRoot and nPassw are written only when IsNothing.IsNt
            ' does not flag the value; Nome_UID and Nome_PWD were set to empty above.
            .Fields("Stringa_connessione_sql").Value = NomeDataBase
            .Fields("Nserver").Value = Nome_Server
            .Fields("DBname").Value = NomeDataBase
            .Fields("nometerminale").Value = NomePc
            .Fields("IndirizzoMdf").Value = DirDatabase & NomeDataBase & ".mdf"
            .Fields("IndirizzoLdf").Value = DirDatabase & NomeDataBase & ".ldf"

            If Not IsNothing.IsNt(Nome.Text) Then .Fields("NomeAzienda").Value = Nome.Text
            If Not IsNothing.IsNt(Nome_UID) Then .Fields("nRoot").Value = Nome_UID
            If Not IsNothing.IsNt(Nome_PWD) Then .Fields("nPassw").Value = Nome_PWD

            .Update()
        End With

        rrcd1.Close()

        Me.Refresh()
        cn.Close()
        ' cn is opened on the restored database with a trailing semicolon on the string, and it is
        ' closed again at L1 with errors ignored.
        Sconnect = ConnTempServerRemoto
        Sconnect = Sconnect + "database=" & NomeDataBase & ";"
        On Error GoTo L3

        cn.Open(Sconnect)

' Reached by falling through, or by the cogedatiazienda and cogedatitemp jump; closing cn ignores
' the error raised when it is already closed.
L1:
        On Error Resume Next

        cn.Close()


        On Error GoTo L3
        ' A separate connection, CNAz, built from ConnTempServerRemoto plus cogedatiazienda,
        ' performs a second registration. The names that skipped the first registration also reach
        ' it, and an empty database field jumps straight to L5.
        Dim CNAz As ADODB.Connection
        CNAz = New ADODB.Connection
        If IsNothing.IsNt(newDatabase.Text) Then GoTo L5

        Stringa = ConnTempServerRemoto
        Stringa = Stringa & "database=cogedatiazienda"
        CNAz.Open(Stringa)

        ' The row for this dbname is fetched again and, when missing, created with the
        ' Npw_locale_sql.mdb defaults.
        sql = " select * from link_programma where dbname = '" & Replace(newDatabase.Text, "'", "''") & "'"

        rrcd1.Open(sql, CNAz, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        On Error GoTo L3
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("npw_access").Value = "Npw_locale_sql.mdb"
            rrcd1.Fields("npw_sql").Value = "Npw_locale_sql.mdb"
        End If


        With rrcd1
            ' This pass overwrites what the first one wrote. Company name and connection string
            ' are cut to 255 characters, the server comes from TXTServer, nRoot and nPassw become
            ' empty, and Ultimo is reset to 0.
            .Fields("DBname").Value = newDatabase.Text
            .Fields("NomeAzienda").Value = VB.Left(Nome.Text, 255)
            .Fields("Stringa_connessione_sql").Value = VB.Left(newDatabase.Text, 255)
            .Fields("Nserver").Value = Me.TXTServer.Text
            .Fields("nRoot").Value = ""
            .Fields("nPassw").Value = ""
            .Fields("Ultimo").Value = 0
            .Update()
        End With

        rrcd1.Close()

        CNAz.Close()


' Close_rrcd runs at the end of each completed run, before the Done message and the form closing.
L5:

        Close_rrcd()

        MsgBox("Done")
        Me.Close()
        Exit Sub
' Reached only from the server-only test open: the server field is re-enabled and focused, and the
' run stops.
L2:
        MsgBox("La connessione non è valida")
        TXTServer.Enabled = True
        TXTServer.Focus()

        Exit Sub
' Shows the error and resumes with the statement after the one that failed; this handler never
' leaves the Sub by itself.
L3:
        MsgBox(Err.Description)

        Resume Next

    End Sub




    ''' <summary>
    ''' Brings the receivables and RiBa tables reachable through cn to the layout listed here. Every
    ''' statement runs under Resume Next, so one that fails, such as creating a table that exists or
    ''' adding a column already present, is skipped. The statements run in order whatever the
    ''' earlier ones returned.
    ''' </summary>
    Private Sub AggiornaScadenziari()
        On Error Resume Next
        sql = "CREATE TABLE TabellaRiba"
        sql = sql & " ("
        sql = sql & " Id int NULL,"
        sql = sql & " Descrizione nvarchar(50) NULL,"
        sql = sql & " Valore Decimal (18,2) NULL "
        sql = sql & " )"
        cn.Execute(sql)
        '### tabella Ultimo Ri.Ba

        With rrcd1
            ' TabellaRiba holds counters. Rows 1 to 4 are inserted with valore 0 only when
            ' missing, so existing counters keep their values.
            sql = "select * from TabellaRiba where id = 1"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                rrcd1.AddNew()
                .Fields("id").Value = 1
                .Fields("Descrizione").Value = "Ultimo Numero Ri.Ba."
                .Fields("valore").Value = 0
                rrcd1.Update()
            End If
            .Close()
            sql = "select * from TabellaRiba where id = 2"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                rrcd1.AddNew()
                .Fields("id").Value = 2
                .Fields("Descrizione").Value = "Ultimo Numero Pagamento"
                .Fields("valore").Value = 0
                rrcd1.Update()
            End If
            .Close()

            sql = "select * from TabellaRiba where id = 3"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                rrcd1.AddNew()
                .Fields("id").Value = 3
                .Fields("Descrizione").Value = "Ultimo Numero Distinta RiBa"
                .Fields("valore").Value = 0
                rrcd1.Update()
            End If
            .Close()

            sql = "select * from TabellaRiba where id = 4"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                rrcd1.AddNew()
                .Fields("id").Value = 4
                .Fields("Descrizione").Value = "Ultimo Numero Distinta Pagamenti"
                .Fields("valore").Value = 0
                rrcd1.Update()
            End If
            .Close()
        End With

        ' Creating the table with every column serves a fresh database. For an existing table the
        ' CREATE fails, and each ALTER below adds one column, failing and being skipped when that
        ' column is already there.
        sql = "CREATE TABLE [ClientiAnticipoFatture] ("
        sql = sql & Chr(13) & Chr(10) & " [ID] int NOT NULL identity (1,1), "
        sql = sql & Chr(13) & Chr(10) & " [IdScadenziario] int NULL, "
        sql = sql & Chr(13) & Chr(10) & " [IdFornitore] int NULL, "
        sql = sql & Chr(13) & Chr(10) & " [NumeroFattura] nvarchar (50) NULL, "
        sql = sql & Chr(13) & Chr(10) & " [DataFattura] smalldatetime NULL, "
        sql = sql & Chr(13) & Chr(10) & " [NRrate] real NULL, "
        sql = sql & Chr(13) & Chr(10) & " [RataNr] smallint NULL, "
        sql = sql & Chr(13) & Chr(10) & " [DataEmissione] smalldatetime NULL, "
        sql = sql & Chr(13) & Chr(10) & " [DataPresentazione] smalldatetime NULL, "
        sql = sql & Chr(13) & Chr(10) & " [DataScadenza] smalldatetime NULL, "
        sql = sql & Chr(13) & Chr(10) & " [ImportoPagamento] Decimal (18,2) NULL , "
        sql = sql & Chr(13) & Chr(10) & " [IDBanca] int NULL, "
        sql = sql & Chr(13) & Chr(10) & " [Abi] nvarchar (5) NULL, "
        sql = sql & Chr(13) & Chr(10) & " [Cab] nvarchar (5) NULL, "
        sql = sql & Chr(13) & Chr(10) & " [idTransazione] int NULL, "
        sql = sql & Chr(13) & Chr(10) & " [Pagato] bit NOT NULL default 0, "
        sql = sql & Chr(13) & Chr(10) & " [Presentata] bit NOT NULL default 0, "
        sql = sql & Chr(13) & Chr(10) & " [Note] nvarchar(255) NULL, "
        sql = sql & Chr(13) & Chr(10) & " [NumeroRiba] int NULL, "
        sql = sql & Chr(13) & Chr(10) & " [Emetti] bit NOT NULL default 0 "

        sql = sql & Chr(13) & Chr(10) & ")"
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [IdScadenziario] int NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [IdFornitore] int NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [NumeroFattura] nvarchar (50) NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [DataFattura] smalldatetime NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [NRrate] real NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [RataNr] smallint NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [DataEmissione] smalldatetime NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [DataPresentazione] smalldatetime NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [DataScadenza] smalldatetime NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [ImportoPagamento] Decimal (18,2) NULL " & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [IDBanca] int NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [Abi] nvarchar (5) NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [Cab] nvarchar (5) NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add "
        sql = sql & Chr(13) & Chr(10) & " [idTransazione] int NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add"
        sql = sql & Chr(13) & Chr(10) & " [Pagato] bit NOT NULL default 0" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add"
        sql = sql & Chr(13) & Chr(10) & " [Presentata] bit NOT NULL default 0" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add"
        sql = sql & Chr(13) & Chr(10) & " [Note] nvarchar(255) NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add"
        sql = sql & Chr(13) & Chr(10) & " [NumeroRiba] int NULL" & Chr(13) & Chr(10)
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add"
        sql = sql & Chr(13) & Chr(10) & " [Emetti] bit NOT NULL default 0" & Chr(13) & Chr(10)
        cn.Execute(sql)


        ' Riba and Presentata, when present, get a default of 0 here and keep their values; when
        ' missing they are added below.
        sql = "ALTER TABLE ClientiCrediti ADD DEFAULT 0 FOR"
        sql = sql & "      Riba "
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiCrediti ADD DEFAULT 0 FOR"
        sql = sql & "      Presentata "
        cn.Execute(sql)


        ' Columns are added one per statement so that a column already present only fails its own
        ' ALTER.
        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Riba bit not NULL default 0"
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Bloccata bit  NULL "
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      idProgettoRendiconto int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      idProgetto int NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE FornitoriDebiti ADD"
        sql = sql & "      idProgetto int NULL"
        cn.Execute(sql)
        sql = "ALTER TABLE FornitoriDebiti ADD"
        sql = sql & "      idProgettoRendiconto int NULL"
        cn.Execute(sql)

        ' Rebuild of ClientiCrediti: a Tmp table with NOT NULL flag columns is filled from the old
        ' table, the old table is dropped, and Tmp is renamed. IDENTITY_INSERT is on during the
        ' copy so that the existing IdDebito values are kept.
        sql = "CREATE TABLE Tmp_ClientiCrediti"
        sql = sql & " ("
        sql = sql & " IdDebito int NOT NULL IDENTITY (1, 1),"
        sql = sql & " IDFornitore int NULL,"
        sql = sql & " DataEmissione smalldatetime NULL,"
        sql = sql & " ImportoDebito Decimal (18,2) NULL ,"
        sql = sql & " Descrizione nvarchar(50) NULL,"
        sql = sql & " IdPagamento int NULL,"
        sql = sql & " IDBanca int NULL,"
        sql = sql & " idProgettoRendiconto int NULL,"
        sql = sql & " idTransazione int NULL,"
        sql = sql & " idsede int NULL,"
        sql = sql & " DataRegistrazione smalldatetime NULL,"
        sql = sql & " numerofattura nvarchar(50) NULL,"
        sql = sql & " riba bit not null default 0,"
        sql = sql & " Presentata bit not null default 0,"
        sql = sql & " Bloccata  Bit not null default 0 "

        sql = sql & " )"
        cn.Execute(sql)

        sql = "ALTER TABLE Tmp_ClientiCrediti ADD CONSTRAINT"
        sql = sql & " DF_ClientiCrediti_riba DEFAULT 0 FOR riba"
        cn.Execute(sql)
        sql = "ALTER TABLE Tmp_ClientiCrediti ADD CONSTRAINT"
        sql = sql & " DF_ClientiCrediti_Bloccata DEFAULT 0 FOR Bloccata"
        cn.Execute(sql)


        sql = "SET IDENTITY_INSERT Tmp_ClientiCrediti ON"
        cn.Execute(sql)

        ' The INSERT sits inside EXEC, so it is compiled only when the IF runs it, that is, when
        ' ClientiCrediti has rows. ISNULL turns null riba, Presentata and Bloccata into 0 to fit
        ' the NOT NULL columns. HOLDLOCK with TABLOCKX keeps an exclusive lock on the source table
        ' during the copy.
        sql = "IF EXISTS(SELECT * FROM ClientiCrediti)"
        sql = sql & "  EXEC('INSERT INTO Tmp_ClientiCrediti (IdDebito, IDFornitore, DataEmissione, ImportoDebito, Descrizione, IdPagamento, IDBanca, idProgettoRendiconto, idTransazione, idsede, DataRegistrazione, numerofattura, riba,Presentata, Bloccata)"
        sql = sql & "  SELECT IdDebito, IDFornitore, DataEmissione, ImportoDebito, Descrizione, IdPagamento, IDBanca, idProgettoRendiconto, idTransazione, idsede, DataRegistrazione, numerofattura, ISNULL(riba, 0), ISNULL(Presentata, 0), ISNULL(Bloccata, 0) FROM ClientiCrediti (HOLDLOCK TABLOCKX)')"
        cn.Execute(sql)

        sql = "SET IDENTITY_INSERT Tmp_ClientiCrediti OFF"
        cn.Execute(sql)

        ' DROP and sp_rename complete the swap; the constraint names created on Tmp_ClientiCrediti
        ' stay with the renamed table.
        sql = "DROP TABLE ClientiCrediti"
        cn.Execute(sql)

        sql = "EXECUTE sp_rename N'Tmp_ClientiCrediti', N'ClientiCrediti', 'OBJECT'"
        cn.Execute(sql)

        '## parte IncassiDettaglio

        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Riba bit not NULL default 0"
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Bloccata bit not NULL default 0"
        cn.Execute(sql)
        ' Defaults for IdRiba, TipoRecord, Causale and Segno are added below through named
        ' constraints, so they apply to rows inserted without those columns.
        sql = "CREATE TABLE ClientiRibaEmesse"
        sql = sql & " ("
        sql = sql & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & " IdRiba int NOT NULL default 0,"
        sql = sql & " IdContatto int NULL,"
        sql = sql & " Blank char(1) NULL,"
        sql = sql & " TipoRecord char(2) NULL,"
        sql = sql & " IdprogrDistinta int NULL,"
        sql = sql & " DataPagamento smalldatetime NULL,"
        sql = sql & " Causale char(5) NULL,"
        sql = sql & " Importo Decimal (18,2) NULL ,"
        sql = sql & " Segno char(1) NULL,"
        sql = sql & " Abi char(5) NULL,"
        sql = sql & " Cab char(5) NULL,"
        sql = sql & " CCorrente char(12) NULL"
        sql = sql & " )"
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiRibaEmesse ADD CONSTRAINT"
        sql = sql & " DF_ClientiRibaEmesse_IdRiba DEFAULT 0 FOR IdRiba"
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiRibaEmesse ADD CONSTRAINT"
        sql = sql & " DF_ClientiRibaEmesse_TipoRecord DEFAULT (14) FOR TipoRecord"
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiRibaEmesse ADD CONSTRAINT"
        sql = sql & " DF_ClientiRibaEmesse_Causale DEFAULT (30000) FOR Causale"
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiRibaEmesse ADD CONSTRAINT"
        sql = sql & " DF_ClientiRibaEmesse_Segno DEFAULT ('-') FOR Segno"
        cn.Execute(sql)


        sql = "CREATE TABLE ClientiRiba"
        sql = sql & " ("
        sql = sql & " ID int NOT NULL IDENTITY (1, 1),"
        sql = sql & " IdScadenziario int NULL,"
        sql = sql & " IdFornitore int NULL,"
        sql = sql & " NumeroFattura nvarchar(50) NULL,"
        sql = sql & " DataFattura smalldatetime NULL,"
        sql = sql & " NRrate real NULL,"
        sql = sql & " RataNr smallint NULL,"
        sql = sql & " DataEmissione smalldatetime NULL,"
        sql = sql & " DataPresentazione smalldatetime NULL,"
        sql = sql & " DataScadenza smalldatetime NULL,"
        sql = sql & " ImportoPagamento Decimal (18,2) NULL ,"
        sql = sql & " IDBanca int NULL,"
        sql = sql & " Abi nvarchar(5) NULL,"
        sql = sql & " Cab nvarchar(5) NULL,"
        sql = sql & " idTransazione int NULL,"
        sql = sql & " Pagato bit not null default 0,"
        sql = sql & " Presentata bit not null default 0,"
        sql = sql & " Note Nvarchar(50) NULL,"
        sql = sql & " NumeroRiba int NULL,"
        sql = sql & " Emetti bit not NULL default 0"
        sql = sql & " )  "
        cn.Execute(sql)


        sql = "CREATE TABLE RibaDistinte"
        sql = sql & " ("
        sql = sql & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & " NumeroDistinta int NULL,"
        sql = sql & " dataDistinta smalldatetime NULL,"
        sql = sql & " MioABI char(5) NULL,"
        sql = sql & " MioCAB char(5) NULL,"
        sql = sql & " MioCCORRENTE nvarchar(12) NULL,"
        sql = sql & " Miocin nvarchar(3) NULL,"
        sql = sql & " CodiceSia nvarchar(5) NULL,"
        sql = sql & " NumeroRiba int NULL,"
        sql = sql & " IdFornitore int NULL,"
        sql = sql & " NumeroFattura nvarchar(50) NULL,"
        sql = sql & " DataFattura smalldatetime NULL,"
        sql = sql & " DataScadenza smalldatetime NULL,"
        sql = sql & " ImportoRiba Decimal (18,2) NULL ,"
        sql = sql & " ABI char(5) NULL,"
        sql = sql & " CAB char(5) NULL,"
        sql = sql & " CCORRENTE nvarchar(12) NULL,"
        sql = sql & " Cin char(1) NULL,"
        sql = sql & " Banca nvarchar(100) NULL,"
        sql = sql & " NFatture nvarchar(500) NULL,"
        sql = sql & " idBancaSbf int NULL,"
        sql = sql & " NumeroTransazione int NULL"
        sql = sql & " )"
        cn.Execute(sql)


        ' RibaDistinte gets its NumeroTransazione default and its clustered primary key on
        ' IdAutonumber through separate ALTERs after creation.
        sql = "ALTER TABLE RibaDistinte ADD CONSTRAINT"
        sql = sql & " DF_RibaDistinte_NumeroTransazione DEFAULT (0) FOR NumeroTransazione"
        cn.Execute(sql)
        sql = "ALTER TABLE RibaDistinte ADD CONSTRAINT"
        sql = sql & " PK_RibaDistinte PRIMARY KEY CLUSTERED"
        sql = sql & " ("
        sql = sql & " IdAutonumber"
        sql = sql & " )"
        cn.Execute(sql)

        sql = "CREATE TABLE RibaInsolute"
        sql = sql & " ("
        sql = sql & " IDautonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & " IdScadenziario int NULL,"
        sql = sql & " IdContatto int NULL,"
        sql = sql & " NumeroFattura nvarchar(50) NULL,"
        sql = sql & " DataFattura smalldatetime NULL,"
        sql = sql & " NRrate smallint NOT NULL,"
        sql = sql & " RataNr smallint NOT NULL,"
        sql = sql & " DataEmissione smalldatetime NULL,"
        sql = sql & " DataPresentazione smalldatetime NULL,"
        sql = sql & " DataScadenza smalldatetime NULL,"
        sql = sql & " Spese money NOT NULL,"
        sql = sql & " Interessi money NOT NULL,"
        sql = sql & " ImportoPagamento money NOT NULL,"
        sql = sql & " IDBanca int NULL,"
        sql = sql & " Abi nvarchar(5) NULL,"
        sql = sql & " Cab nvarchar(5) NULL,"
        sql = sql & " idTransazione int NOT NULL default 0,"
        sql = sql & " Pagato bit NOT NULL,"
        sql = sql & " Presentata bit NOT NULL,"
        sql = sql & " Note nvarchar(50) NULL,"
        sql = sql & " NumeroRiba int NOT NULL default 0"
        sql = sql & " )  "
        cn.Execute(sql)

        ' NRrate and RataNr default to 1, while the money columns, flags, idTransazione and
        ' NumeroRiba default to 0, each through a named constraint, followed by a clustered key on
        ' IDautonumber.
        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_NRrate DEFAULT (1) FOR NRrate"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_RataNr DEFAULT (1) FOR RataNr"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_Spese DEFAULT (0) FOR Spese"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_Interessi DEFAULT (0) FOR Interessi"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_ImportoPagamento DEFAULT (0) FOR ImportoPagamento"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_idTransazione DEFAULT (0) FOR idTransazione"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_Pagato DEFAULT (0) FOR Pagato"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_Presentata DEFAULT (0) FOR Presentata"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_NumeroRiba DEFAULT (0) FOR NumeroRiba"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " PK_RibaInsolute PRIMARY KEY CLUSTERED"
        sql = sql & " ("
        sql = sql & " IDautonumber"
        sql = sql & " ) "
        cn.Execute(sql)

        sql = "ALTER TABLE FornitoriDebiti ADD"
        sql = sql & " NumeroFattura nvarchar(50) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     numerofattura nvarchar(50) null"
        cn.Execute(sql)
        'Nuova normalizzazione 13-01-09
        sql = "ALTER TABLE ClientiCrediti ADD"
        ' When the rebuild above succeeded, these ClientiCrediti columns already exist and the
        ' ALTERs are skipped. For ClientiIncassi, FornitoriDebiti and FornitoriPagamenti, they add
        ' whichever flags are missing.
        sql = sql & "      Riba bit not NULL default 0"

        cn.Execute(sql)

        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Bloccata bit not NULL default 0"
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Riba bit not NULL default 0"

        cn.Execute(sql)

        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)
        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Bloccata bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE Fornitoridebiti ADD"
        sql = sql & "      Riba bit not NULL default 0"

        cn.Execute(sql)

        sql = "ALTER TABLE Fornitoridebiti ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)
        sql = "ALTER TABLE Fornitoridebiti ADD"
        sql = sql & "      Bloccata bit not NULL default 0"
        cn.Execute(sql)


        'Nuova normalizzazione 13-01-09
        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     Bloccata bit not NULL default 0"
        cn.Execute(sql)

        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     numerofattura nvarchar(50) null"
        cn.Execute(sql)
        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     riba bit not null default 0"
        cn.Execute(sql)

        'Nuova normalizzazione 13-01-09
        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     Presentata bit not null default 0"
        cn.Execute(sql)
        ' Adding a NOT NULL column with default 1 gives every existing partitadoppia row
        ' idpagamento = 1.
        sql = "ALTER TABLE partitadoppia ADD "
        sql = sql & " idpagamento int not null default 1"
        cn.Execute(sql)


    End Sub

    ''' <summary>
    ''' Adds company detail columns to DatiAzienda one statement at a time under Resume Next, so a
    ''' column already present only fails its own ALTER and the rest are still tried.
    ''' </summary>
    Private Sub AggiornaDatiAzienda()

        'aggiornamento contato con azienda 
        On Error Resume Next
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Prov nvarchar(2) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " CAP nvarchar(5) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " DataCons smalldatetime NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " IdStato int NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " IdPagamento int NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " idrigaincasso int NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Codicefiscale nvarchar(16) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " PartitaIva nvarchar(13) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " ABI float NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " CAB float NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " CCORRENTE nvarchar(20) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " cin varchar(5) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Iban varchar(50) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Bic varchar(12) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Banca varchar(100) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Intestatario varchar(50) NULL"
        cn.Execute(sql)

        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " IdTipoAzienda int NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " ModuloFattura bit NULL"
        cn.Execute(sql)

        'aggiornamento Contatto con azienda 
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " TelefonoUfficio nvarchar(30) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " NumeroFax nvarchar(30) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " IndirizzoPostaElettronica nvarchar(255) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " SITO nvarchar(255) NULL"
        cn.Execute(sql)
        sql = " alter  TABLE DatiAzienda add"
        sql = sql & " Nome1 nvarchar(255) NULL"
        cn.Execute(sql)
    End Sub
    Private Sub AzzeraPosizUnivoca()

    End Sub
    ''' <summary>
    ''' Returns idsede of the first Sede row read through cn, or 0 when the table is empty. The
    ''' String return type means the value comes back as text, for example 0 as "0".
    ''' </summary>
    Function Id_SedeLocale() As String
        Dim rsAz As ADODB.Recordset

        On Error Resume Next
        'carico i dati dell'utente
        TblInput = "Select * from Sede"
        rsAz = New ADODB.Recordset
        With rsAz
            .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
            Else
                .MoveFirst()
                Id_SedeLocale = rsAz.Fields("idsede").Value

                .Close()
                Exit Function
            End If
            .Close()
        End With
        Id_SedeLocale = 0

    End Function


    ''' <summary>
    ''' Labels and default values are set first. Then Leggi_Server and Leggi_ServerLocal run in that
    ''' order, and only the second result decides whether TXTServer shows Nome_Server.
    ''' </summary>
    Private Sub CaricaTrainingBak_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormCaricaTrainingBak()

        Me.Cursor = Cursors.Default

        Stringa = Leggi_Server()

        Stringa = Leggi_ServerLocal()
        If Not IsNothing.IsNt(Stringa) Then
            Me.TXTServer.Text = Nome_Server
        End If
        Exit Sub
        Resume Next

    End Sub

    Private Sub Command7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command7.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' True until Nome_Enter has proved the server connection; CmdOK_Click refuses to run while it
    ''' is set.
    ''' </summary>
    Dim ErroreConnsessione As Boolean
    ''' <summary>
    ''' Entering Nome tests the server. The flag goes True and stays True when the server field is
    ''' empty or the open fails, which sends focus back to TXTServer. It becomes False only after
    ''' the open and close succeed, and then Nome's whole text is selected.
    ''' </summary>
    Private Sub Nome_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome.Enter
        ErroreConnsessione = True

        If IsNothing.IsNt(Me.TXTServer.Text) Then Exit Sub

        Sconnect = ConnTempServerRemoto

        ' cn is closed first with errors ignored, since it may already be closed.
        On Error Resume Next
        cn.Close()
        On Error GoTo L0
        cn.Open(Sconnect)
        cn.Close()
        ErroreConnsessione = False
        With Nome
            .Select(0, Len(.Text))
        End With
        Exit Sub

L0:
        TXTServer.Focus()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) builds the database name from the company name. For example, Nome
    ''' Training gives CogeDatiTraining, which passes the training rule in CmdOK_Click. A key code
    ''' of 0 marks the key handled, so it is suppressed.
    ''' </summary>
    Private Sub Nome_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Me.newDatabase.Text = "CogeDati" & Me.Nome.Text
            Me.newDatabase.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Closing the form by any path calls Back_Form.
    ''' </summary>
    Private Sub NpwLogon_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Back_Form()
    End Sub
    ''' <summary>
    ''' Sets labels and default field values by Id_LinguaClient, with unknown codes falling to Case
    ''' Else and label errors skipped. The default names Test, Prueba and Teste lack training, so
    ''' CmdOK_Click refuses them until Nome_KeyPress rebuilds the name.
    ''' </summary>
    Private Sub TraduciFormCaricaTrainingBak()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Me._lblStep3_0.text = "New Database:"
                Me._lblStep3_1.text = "Company Name"
                Me._lblStep3_6.Text = "Server:"
                Me.newDatabase.Text = "Test"
                Me.Nome.Text = "Training"
            Case "ES"
                Me._lblStep3_0.text = "Nueva DataBase:"
                Me._lblStep3_1.text = "Nombre de la empresa"
                Me._lblStep3_6.Text = "Servidor:"
                Me.newDatabase.Text = "Prueba"
                Me.Nome.Text = "Treinamento"
            Case "PO"
                Me._lblStep3_0.text = "Novo Database:"
                Me._lblStep3_1.text = "Nome da empresa"
                Me._lblStep3_6.Text = "Servidor:"
                Me.newDatabase.Text = "Teste"
                Me.Nome.Text = "Capacitación"
            Case "FR"
                Me._lblStep3_0.text = "Nouvelle DataBase" & ChrW(160) & ":"
                Me._lblStep3_1.text = "Nom de l'entreprise"
                Me._lblStep3_6.Text = "Serveur:"
                Me.newDatabase.Text = "Test"
                Me.Nome.Text = "Entraînement"
            Case Else
                Me._lblStep3_0.text = "New DataBase :"
                Me._lblStep3_1.text = "Nome azienda"
                Me._lblStep3_6.Text = "Server:"
                Me.newDatabase.Text = "Test"
                Me.Nome.Text = "Training"
        End Select

    End Sub

End Class
