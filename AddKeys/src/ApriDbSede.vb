' Keeps the program's connection strings, server names and chosen company database as public
' module fields, and provides the ADODB routines that fill and use them. Leggi_Server and
' Leggi_ServerLocal read server addresses from text files under C:\coge, and later routines append
' "DATABase=..." or "database=CoGeDatiTemp" to those addresses, so the readers must run first;
' Apri_Sede calls them itself. Which company database a terminal uses is stored in
' link_programmaTerminale, keyed by NomePc, with the last used id in Ultimo. That id is resolved
' against link_programma rows, which give the database name, company name and credentials. The
' backup routines rebuild helper tables in the temp database from RESTORE output, and the
' F_Origine functions later read logical file names back from those tables.
Imports System.IO
Imports ADODB

Module ApriDbSede
    ''' <summary>
    ''' Cached text built by F_Versione.
    ''' </summary>
    Public StringaVersione As String = ""
    ''' <summary>
    ''' Set to False when a Verify_Backup routine starts and to True by its error handler. Callers
    ''' read it afterwards to learn whether any step failed.
    ''' </summary>
    Public Errore As Boolean
    Public Nome_ServerLocal As String
    ''' <summary>
    ''' Raw text of IndirizzoServer.txt. Other routines append "DATABase=name" directly to it, so
    ''' the file text must already end with a separator for the result to parse.
    ''' </summary>
    Public ConnServer As String
    ''' <summary>
    ''' Raw text of IndirizzoServerLocal.txt. Apri_SCTemp opens it as is and then with
    ''' "database=CoGeDatiTemp" appended.
    ''' </summary>
    Public ConnServerLocale As String
    ''' <summary>
    ''' Same text as ConnServer once Leggi_Server has run. F_SqlVersion, Apri_DbTempRemoto and the
    ''' F_OrigineServer functions use this copy.
    ''' </summary>
    Public ConnTempServerRemoto As String
    Public Nome_Azienda As String
    Public Nome_Server As String
    Public Nome_Db As String
    Public Nome_UID As String
    Public Nome_PWD As String
    Public NomePc As String
    Public Nuovo_db As String
    Public S_C_Temp As String
    ''' <summary>
    ''' Id of the link_programma row currently selected, written by Azienda_Aperta, Apri_Sede and
    ''' F_DataBase.
    ''' </summary>
    Public C_sede_Sql As Double
    Public Stringa As String
    Public C_Stringa_sql As String
    Public S_C_sql_ContatorePd As String
    ''' <summary>
    ''' Connection string for the selected company database, built as ConnServer &amp; "DATABase="
    ''' &amp; Nome_Db &amp; ";".
    ''' </summary>
    Public S_C_sql As String
    Public S_C_locale As String
    Public S_C_locale_temp As String
    ''' <summary>
    ''' ACE OLE DB connection string for the licence .mdb file, set on every Apri_Sede call.
    ''' </summary>
    Public S_C_licenza As String
    Public Sconnect As String
    ''' <summary>
    ''' Filled by F_DataBase, which assigns it only when a row supplies a value, so otherwise it
    ''' keeps whatever an earlier call left.
    ''' </summary>
    Public Id_DataBase As Double
    Public NomeFisicoLoco As String
    Public NomeOrigineLoco As String
    Public S_C_Azienda As String
    Public Id_nomePcServer As String
    Public Id_TassoUsd As Boolean
    Public objStreamReader As StreamReader
    Public objStreamWriter As StreamWriter
    ''' <summary>
    ''' Folder of the company database's data file, set by Leggi_IndirizzoMdf.
    ''' </summary>
    Public Nome_IndirizzoMdf As String = ""
    Public Nome_IndirizzoLdf As String = ""
    Public Id_Azienda As Double = 0


    Public Function F_Versione() As String
        StringaVersione = My.Application.Info.ProductName
        StringaVersione = StringaVersione & " - Ver.Nr. " & My.Application.Info.Version.Major
        StringaVersione = StringaVersione & "." & My.Application.Info.Version.Minor
        StringaVersione = StringaVersione & "." & My.Application.Info.Version.Build
        StringaVersione = StringaVersione & "." & My.Application.Info.Version.Revision
        Return StringaVersione
    End Function

    ''' <summary>
    ''' Returns, as text, the cmptlevel column of the master row in sysdatabases on the server named
    ''' by ConnTempServerRemoto. It opens and closes its own connection, so cn_temp is left
    ''' untouched.
    ''' </summary>
    Public Function F_SqlVersion() As String

        ' When IsNt holds for the remote string, no connection is attempted and the integer 105 is
        ' returned, converted to the String result.
        If IsNt(ConnTempServerRemoto) Then Return 105

        ' Default result kept when the query finds no master row.
        F_SqlVersion = 80

        Dim rst As New Recordset
        Dim cn_temp_x As New Connection
        Dim sql As String

        cn_temp_x.Open(ConnTempServerRemoto)

        sql = "SELECT TOP 1000 [name]"
        sql = sql & " ,[dbid]"
        sql = sql & " ,[sid]"
        sql = sql & " ,[mode]"
        sql = sql & " ,[status]"
        sql = sql & " ,[status2]"
        sql = sql & " ,[crdate]"
        sql = sql & " ,[reserved]"
        sql = sql & " ,[category]"
        sql = sql & " ,[cmptlevel]"
        sql = sql & " ,[filename]"
        sql = sql & " ,[version]"
        sql = sql & " From [master].[sys].[sysdatabases]"
        sql = sql & " where [name] like 'Master'"
        rst.Open(sql, cn_temp_x, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rst.EOF Then F_SqlVersion = rst.Fields("cmptlevel").Value

        rst.Close()
        cn_temp_x.Close()

    End Function

    ''' <summary>
    ''' Reads two text files through LetturaTesto. The address file becomes both the return value
    ''' and ConnServerLocale, and the name file becomes Nome_ServerLocal, which Carica_SCTemp puts
    ''' into its driver string.
    ''' </summary>
    Public Function Leggi_ServerLocal() As String

        Dim NomeFile As String
        Dim NomeServerLocale As String

        NomeFile = "C:\coge\IndirizzoServerLocal.txt"
        NomeServerLocale = LetturaTesto(NomeFile)
        Leggi_ServerLocal = NomeServerLocale

        NomeFile = "C:\coge\NomeServerLocal.txt"
        NomeServerLocale = LetturaTesto(NomeFile)
        Nome_ServerLocal = NomeServerLocale

        ' Reading the function name here returns the value assigned above, so ConnServerLocale
        ' equals the returned address.
        ConnServerLocale = Leggi_ServerLocal
    End Function

    ''' <summary>
    ''' Reads the remote server address and name the same way as Leggi_ServerLocal. Under On Error
    ''' Resume Next, a failed read skips the assignment to rs, so if only the second read fails
    ''' Nome_Server receives the address text.
    ''' </summary>
    Public Function Leggi_Server() As String
        On Error Resume Next

        Dim NomeFile As String
        Dim rs As String

        NomeFile = "C:\coge\IndirizzoServer.txt"
        rs = LetturaTesto(NomeFile)
        Leggi_Server = rs

        ' One string serves both as the temp-database server and as the main server for every
        ' other open in this module.
        ConnTempServerRemoto = rs
        ConnServer = rs

        NomeFile = "C:\coge\NomeServer.txt"
        rs = LetturaTesto(NomeFile)
        Nome_Server = rs
        Exit Function

    End Function

    ''' <summary>
    ''' Opens CoGeDatiTemp on Nome_ServerLocal with Windows integrated security and copies the first
    ''' sede row into the ByRef arguments. Returns False when the table is empty or any open or read
    ''' fails.
    ''' </summary>
    Public Function Carica_SCTemp(ByRef C_Sede As Integer, ByRef NomeSede As String) As Boolean

        Carica_SCTemp = True

        S_C_Temp = "Driver=SQL Server;Server=" & Nome_ServerLocal & ";UID=;PWD=;Trusted_Connection=yes;"
        S_C_Temp = S_C_Temp & "database=CoGeDatiTemp"
        ' The trap is set after the string is built, so only the open and the query jump to L0.
        On Error GoTo L0

        cn_temp.Open(S_C_Temp)
        rrcd0.Open("select idsede,città from sede  ", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)

        ' The query has no ORDER BY, so the server decides which row counts as first.
        If Not rrcd0.EOF Then
            C_Sede = rrcd0.Fields("idsede").Value
            NomeSede = rrcd0.Fields("città").Value
        Else
            Carica_SCTemp = False
        End If

        rrcd0.Close()
        cn_temp.Close()
        Exit Function
L0:
        ' Closes cn_temp only when it is open, so the handler does not raise a second error on an
        ' already closed connection.
        If cn_temp.State <> ObjectStateEnum.adStateClosed Then cn_temp.Close()
        MsgBox("Pay attention, please selected DataBase does not match !!!" & vbCrLf _
            & S_C_Temp & vbCrLf & S_C_sql)
        Carica_SCTemp = False
    End Function

    ''' <summary>
    ''' Opens cn_temp on CoGeDatiTemp in two steps. First it opens bare ConnServerLocale to prove
    ''' the server answers, then it opens the named database. When only the second open fails, the
    ''' database is created and the whole sequence retried. On success cn_temp is left open, which
    ''' F_OrigineMdf and F_OrigineLdf rely on.
    ''' </summary>
    Public Function Apri_SCTemp() As Boolean

        Apri_SCTemp = True
        On Error Resume Next
        ' Errors are ignored here because cn_temp may already be closed.
        cn_temp.Close()
L0:
        S_C_Temp = ConnServerLocale
        On Error GoTo L2
        cn_temp.Open(S_C_Temp)
        cn_temp.Close()
        S_C_Temp = S_C_Temp & "database=CoGeDatiTemp"
        On Error GoTo L1
        cn_temp.Open(S_C_Temp)
        Exit Function
L1:

        On Error GoTo L2
        CreaDataBaseTemp.CreaDBTemp()
        ' Resume L0 clears the error state and restarts from the server check. A failure inside
        ' CreaDBTemp goes to L2 instead.
        Resume L0
L2:
        MsgBox("Wrong DataBase engine. It is not possible open Npw!")
        Apri_SCTemp = False
    End Function

    ''' <summary>
    ''' Resolves which link_programma id to use. When IsNt holds for C_Sede, the terminal's Ultimo
    ''' is taken, or else the lowest link_programma id; the program ends if link_programma is empty.
    ''' The chosen id is then checked against link_programma and falls back to the lowest id, then
    ''' 0, in C_sede_Sql. The return value is C_Sede, which can differ from C_sede_Sql. The body
    ''' runs under On Error Resume Next, so failed queries are skipped silently.
    ''' </summary>
    Public Function Azienda_Aperta(ByRef C_Sede As Integer) As Integer
        C_sede_Sql = C_Sede
        Dim rst As New Recordset
        Stringa = NomePc
        On Error Resume Next
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")

        ' Removes terminal rows with no name before the lookup, so they cannot be matched.
        cn_Aziende.Execute("delete from link_programmaTerminale where nometerminale is null")

        On Error Resume Next
        If IsNt(C_Sede) Then
            'se non gli passo il codice sede prendo l'ultimo utilizzato su quel Terminale

            sql = "Select * from link_programmaterminale "
            sql = sql & " where  "
            Stringa = NomePc
            ' Doubling single quotes keeps names with apostrophes inside the literal. For example,
            ' PC'1 becomes 'PC''1'.
            sql = sql & " nometerminale = '" & Replace(Stringa, "'", "''") & "'"
            rst.Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rst.EOF Then
                rst.Close()
                rst.Open("Select * from link_programma  order by id", cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rst.EOF Then
                    C_Sede = rst.Fields("id").Value
                Else
                    MsgBox("Nessun Database caricato!!!")
                    rst.Close()
                    End
                End If
            Else
                C_Sede = rst.Fields("Ultimo").Value
                C_sede_Sql = C_Sede
            End If
            rst.Close()

            sql = "Select * from link_programma "
            sql = sql & " where  "
            sql = sql & " id = " & C_Sede
            rst.Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Example: with C_Sede = 7 and link_programma ids 3 and 5, no row matches, so
            ' C_sede_Sql becomes 3 while 7 is still returned.
            If Not rst.EOF Then
                C_sede_Sql = rst.Fields("id").Value
            Else
                sql = "Select * from link_programma "
                sql = sql & " where 1 = 1 "
                sql = sql & " ORDER By Id"
                rst.Close()
                rst.Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rst.EOF Then
                    C_sede_Sql = rst.Fields("id").Value
                Else
                    C_sede_Sql = 0
                End If
            End If
            rst.Close()

        Else
            sql = "Select * from link_programma "
            sql = sql & " where  "
            sql = sql & " id = " & C_Sede
            rst.Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rst.EOF Then
                C_sede_Sql = rst.Fields("id").Value
            Else
                sql = "Select * from link_programma "
                sql = sql & " where 1 = 1 "
                sql = sql & " ORDER By Id"
                rst.Close()
                rst.Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rst.EOF Then
                    C_sede_Sql = rst.Fields("id").Value
                Else
                    C_sede_Sql = 0
                End If

            End If
            rst.Close()

        End If
        Azienda_Aperta = C_Sede
        C_sede_Sql = rst.Fields("id").Value
        cn_Aziende.Close()

        Exit Function
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Main routine for selecting a company database. It reloads the server addresses, resolves
    ''' C_Sede when IsNt holds for it, makes sure this terminal has a link_programmaTerminale row,
    ''' and records C_Sede as its Ultimo. It then reads the matching link_programma row to set
    ''' Nome_Azienda, Nome_Db, credentials, the local .mdb path and S_C_sql. It finishes with cn
    ''' open on the company database.
    ''' </summary>
    Public Sub Apri_Sede(ByRef C_Sede As Integer)
        C_sede_Sql = C_Sede
        On Error Resume Next
        ' Must run before anything below, because ConnServer and ConnServerLocale come from these
        ' files.
        Stringa = Leggi_Server()
        Stringa = Leggi_ServerLocal()

        ' From here on, errors go to L0, which shows the message and resumes at the next
        ' statement, so the routine keeps going after a failure.
        On Error GoTo L0
        S_C_licenza = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\coge\cogedati\npw_licenza.mdb;"

        On Error GoTo L0
        Stringa = NomePc

        If IsNt(C_Sede) Then
            S_C_sql = ConnServer & "DATABase=cogedati"
            cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")
            C_Sede = Azienda_Aperta(0)

            ' If no id can be resolved, the program ends rather than continuing without a
            ' database.
            If IsNt(C_Sede) Then
                cn_Aziende.Close()
                MsgBox("Nessun DataBase caricato!")
                End
            End If
        End If

        On Error GoTo L0
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")
        sql = "Select * from link_programmaTerminale"
        sql = sql & " where  "
        Stringa = NomePc
        sql = sql & " Nometerminale = '" & Replace(Stringa, "'", "''") & "'"
        rrcd1.Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        With rrcd1
            ' Creates the terminal's row on first use. Ultimo gets C_Sede, or MinDb's id when IsNt
            ' holds for C_Sede.
            If .EOF Then
                .AddNew()
                Stringa = NomePc
                .Fields("nometerminale").Value = Stringa
                If Not IsNt(C_Sede) Then
                    .Fields("Ultimo").Value = C_Sede
                    C_sede_Sql = C_Sede
                Else
                    .Fields("Ultimo").Value = MinDb
                End If
                .Update()
            Else
            End If

            .Close()

        End With
        'ULTIMO 
        sql = "update link_programmaTerminale set ultimo = " & C_Sede
        sql = sql & " where  "
        Stringa = NomePc
        sql = sql & " nometerminale = '" & Replace(Stringa, "'", "''") & "'"
        ' Runs whether the row was just added or already existed, so Ultimo always reflects the id
        ' opened now.
        cn_Aziende.Execute(sql)

        sql = "Select * from link_programma "
        sql = sql & " where  "
        sql = sql & " id = " & C_Sede

        rrcd1.Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Both the database name and the company name must be present; otherwise the program shows
        ' a message and ends.
        If Not IsNt(rrcd1.Fields!DBname.Value) And Not IsNt(rrcd1.Fields!NomeAzienda.Value) Then
            Nome_Azienda = rrcd1.Fields!NomeAzienda.Value
            Nome_Db = rrcd1.Fields!DBname.Value
            ' Credentials are overwritten only when present, so values from an earlier call are
            ' kept when a row leaves them empty.
            If Not IsNt(rrcd1.Fields!nRoot.Value) Then
                Nome_UID = rrcd1.Fields!nRoot.Value
            End If
            If Not IsNt(rrcd1.Fields!nPassw.Value) Then
                Nome_PWD = rrcd1.Fields!nPassw.Value
            End If

            'ULTIMO 
            Stringa = NomePc
            sql = "update link_programmaTerminale set ultimo = " & C_Sede
            sql = sql & " where  "
            Stringa = NomePc
            sql = sql & " nometerminale = '" & Replace(Stringa, "'", "''") & "'"
            cn_Aziende.Execute(sql)

            C_sede_Sql = rrcd1.Fields("id").Value
            Stringa = NomePc
            ' Points at the local ACE .mdb named in npw_sql, inside NomeFolderTemp.
            S_C_locale = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NomeFolderTemp & "\" & rrcd1.Fields!npw_sql.Value & ";"

            S_C_sql = ConnServer & "DATABase=" & Nome_Db & ";"
            S_C_sql_ContatorePd = S_C_sql

            Percorso_db = NomeFolderTemp & "\" & rrcd1.Fields!npw_sql.Value
            NomeDataBaseDati = rrcd1.Fields!npw_sql.Value
            ' Fallback file name used when IsNt holds for the npw_sql value.
            If IsNt(NomeDataBaseDati) Then NomeDataBaseDati = "npw_locale_sql.mdb"

            ' Failures of the close and reopen below are ignored, so a connection that is already
            ' closed does not stop the routine.
            On Error Resume Next

            cn.Close()

            cn.Open(S_C_sql)
        Else
            MsgBox("Errore nei nomi dei DataBase!!!!")
            End
        End If

        rrcd1.Update()
        rrcd1.Close()
        cn.Close()

        cn_Aziende.Close()

        ' Rebuilt from Nome_Db after the recordset is closed, so the final open uses the name read
        ' from link_programma.
        S_C_sql = ConnServer & "DATABase=" & Nome_Db & ";"
        Stringa = C_Sede
        Database_in_sql = True

        S_C_sql_ContatorePd = S_C_sql

        On Error Resume Next
        ' Leaves cn open on the company database for the rest of the program. An open failure is
        ' ignored here.
        cn.Open(S_C_sql)

        Stringa = C_Sede
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Finds the first server database whose name starts with cogedati and returns the id of the
    ''' link_programma row with that dbname, or 0. LIKE 'cogedati%' also matches names such as
    ''' cogedatiazienda, and with no ORDER BY the server's row order decides which name is taken.
    ''' </summary>
    Private Function MinDb() As Integer

        ' Any error resumes at the next statement, so the function still returns, with 0 unless a
        ' row was read.
        On Error GoTo L0

        Dim nomeDb As String = ""
        Dim rs As New Recordset
        Dim cn As New Connection

        cn.Open(ConnServer)
        rs.Open("SELECT * FROM master.dbo.sysdatabases where name like 'cogedati%'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            nomeDb = rs.Fields("name").Value
        End If
        rs.Close()
        cn.Close()


        ' Closes and reopens the shared cn_Aziende, so callers holding recordsets on it see the
        ' connection change underneath them.
        cn_Aziende.Close()
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")

        Dim rst As New Recordset
        Dim rsT_IdUnivoco As New Recordset
        'Mi servono dei valori predefiniti 
        With rst
            .Open("Select * from link_programma where  dbname=" & Chr(39) & Replace(nomeDb, "'", "''") & Chr(39) _
                  , cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            MinDb = 0
            If Not .EOF Then
                MinDb = .Fields("id").Value
            End If

            .Close()
        End With

        Exit Function
L0:
        Resume Next

    End Function

    ''' <summary>
    ''' True when sysdatabases holds a row named exactly Nome_Db. There is no error trap, so
    ''' connection or query failures raise to the caller.
    ''' </summary>
    Public Function Controlla_Esiste() As Boolean
        Dim rs As New Recordset
        Dim cn As New Connection

        Controlla_Esiste = False

        cn.Open(ConnServer)
        ' The N prefix makes the literal Unicode, to match the nvarchar name column.
        rs.Open("SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & Replace(Nome_Db, "'", "''") & "'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            Controlla_Esiste = True
        End If
        rs.Close()
        cn.Close()

    End Function

    ''' <summary>
    ''' The parameter shadows the module field of the same name, so the string passed in is used,
    ''' not the stored one. Opens cn_temp on Cogedatitemp on that server and leaves it open. Returns
    ''' False after a message on failure.
    ''' </summary>
    Public Function Apri_ServerTemp(ByVal ConnTempServerRemoto As String) As Boolean

        Apri_ServerTemp = True

        On Error Resume Next
        cn_temp.Close()

L0:
        ' Appends directly, so the passed string must already end with a separator.
        S_C_Temp = ConnTempServerRemoto & "Database=Cogedatitemp;"
        On Error GoTo L2
        cn_temp.Open(S_C_Temp)

        Exit Function

        On Error GoTo L2

        Resume L0

L2:
        MsgBox("Wrong Server. It is not possible open Local Server!")
        Apri_ServerTemp = False
    End Function

    ''' <summary>
    ''' Does nothing when IsNt holds for ConnTempServerRemoto. It tests the server first, then opens
    ''' CoGeDatiTemp on it; either failure shows a message and ends the program.
    ''' </summary>
    Public Sub Apri_DbTempRemoto()
        If IsNt(ConnTempServerRemoto) Then Exit Sub
        On Error Resume Next

        cn_temp.Close()
        S_C_Temp = ConnTempServerRemoto

        On Error GoTo L1
        ' This open only checks that the server answers; the connection is closed again straight
        ' away.
        cn_temp.Open(ConnTempServerRemoto)
        cn_temp.Close()

        S_C_Temp = S_C_Temp & "database=CoGeDatiTemp"
        On Error GoTo L0
        cn_temp.Open(S_C_Temp)

        Exit Sub
L0:
        MsgBox("Nessun accesso al DataBase Temp, impossibile continuare")
        End
L1:
        MsgBox("Nessun accesso al DataBase Temp, impossibile continuare")
        End

    End Sub

    ''' <summary>
    ''' Reopens cn_temp on the remote temp database and returns the LogicalName of the first data
    ''' file, Type D, listed in fileListOnly. The table must already have been filled by
    ''' Verify_Backup or Verify_Backup2005. Returns an empty result when there is no such row.
    ''' </summary>
    Public Function F_OrigineServerMdf() As String
        Dim rs As New Recordset

        F_OrigineServerMdf = ""

        Apri_ServerTemp(ConnTempServerRemoto)

        With rs
            .Open("select * from fileListOnly where type like 'D'", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_OrigineServerMdf = .Fields("LogicalName").Value
            End If
            .Close()
        End With

    End Function

    ''' <summary>
    ''' Same as F_OrigineServerMdf, but for the log file, Type L.
    ''' </summary>
    Public Function F_OrigineServerLdf() As String
        Dim rs As New Recordset

        F_OrigineServerLdf = ""
        Apri_ServerTemp(ConnTempServerRemoto)

        With rs
            .Open("select * from filelistonly where type like 'L'", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_OrigineServerLdf = .Fields("LogicalName").Value
            End If

            .Close()
        End With

    End Function

    ''' <summary>
    ''' Needs cn_temp already open. It drops the earlier helper tables and procedures, ignoring
    ''' errors when they are missing. It then creates HeaderListOnly and fileListOnly with columns
    ''' matching RESTORE HEADERONLY and RESTORE FILELISTONLY output. Each RESTORE is wrapped in a
    ''' stored procedure so its result set can be captured with INSERT ... EXEC. The column count
    ''' and order must match what the server returns, or the INSERT fails and Errore is set.
    ''' </summary>
    Public Sub Verify_Backup(ByRef NomoRipristino As String, ByRef NomeBak As String)
        Errore = False
        On Error Resume Next

        sql = "drop table fileListOnly"
        cn_temp.Execute(sql)

        sql = "drop table HeaderListOnly"
        cn_temp.Execute(sql)

        sql = "drop procedure up_HDverifyBackup"
        cn_temp.Execute(sql)

        On Error GoTo L0
        sql = " create table HeaderListOnly"

        sql = sql & "     ("
        sql = sql & "  BackupName varchar(255) NULL"
        sql = sql & " ,BackupDescription nvarchar(255) NULL"
        sql = sql & " ,BackupType smallint"
        sql = sql & " ,ExpirationDate datetime"
        sql = sql & " ,Compressed bit default 1"
        sql = sql & " ,Position smallint"
        sql = sql & " ,DeviceType tinyint"
        sql = sql & " ,UserName nvarchar(128)"
        sql = sql & " ,ServerName nvarchar(128)"
        sql = sql & " ,DatabaseName nvarchar(128)"
        sql = sql & " ,DatabaseVersion int"
        sql = sql & " ,DatabaseCreationDate datetime"
        sql = sql & " ,BackupSize numeric(20,0)"
        sql = sql & " ,FirstLSN numeric(25,0)"
        sql = sql & " ,LastLSN numeric(25,0)"
        sql = sql & " ,CheckpointLSN numeric(25,0)"
        sql = sql & " ,DatabaseBackupLSN numeric(25,0)"
        sql = sql & " ,BackupStartDate datetime"
        sql = sql & " ,BackupFinishDate datetime"
        sql = sql & " ,SortOrder smallint"
        sql = sql & " ,CodePage smallint"
        sql = sql & " ,UnicodeLocaleId int"
        sql = sql & " ,UnicodeComparisonStyle int"
        sql = sql & " ,CompatibilityLevel tinyint"
        sql = sql & " ,SoftwareVendorId int"
        sql = sql & " ,SoftwareVersionMajor int"
        sql = sql & " ,SoftwareVersionMinor int"
        sql = sql & " ,SoftwareVersionBuild int"
        sql = sql & " ,MachineName nvarchar(128)"
        sql = sql & " ,Flags int"
        sql = sql & " ,BindingID uniqueidentifier"
        sql = sql & " ,RecoveryForkID uniqueidentifier"
        sql = sql & " ,Collation nvarchar(128)"
        sql = sql & " ,FamilyGUID uniqueidentifier"
        sql = sql & " ,HasBulkLoggedData bit"
        sql = sql & " ,IsSnapshot bit"
        sql = sql & " ,IsReadOnly bit"
        sql = sql & " ,IsSingleUser bit"
        sql = sql & " ,HasBackupChecksums bit"
        sql = sql & " ,IsDamaged bit"
        sql = sql & " ,BeginsLogChain bit"
        sql = sql & " ,HasIncompleteMetaData bit"
        sql = sql & " ,IsForceOffline bit"
        sql = sql & " ,IsCopyOnly bit"
        sql = sql & " ,FirstRecoveryForkID uniqueidentifier"
        sql = sql & " ,ForkPointLSN numeric(25,0) NULL"
        sql = sql & " ,RecoveryModel nvarchar(60)"
        sql = sql & " ,DifferentialBaseLSN numeric(25,0) NULL"
        sql = sql & " ,DifferentialBaseGUID uniqueidentifier"
        sql = sql & " ,BackupTypeDescription nvarchar(60)"
        sql = sql & " ,BackupSetGUID uniqueidentifier NULL"
        sql = sql & " ,CompressedBackupSize bigint"
        sql = sql & "     )"

        On Error GoTo L0
        cn_temp.Execute(sql)

        sql = " create procedure up_HDverifyBackup AS"
        sql = sql & " BEGIN"
        ' The backup path is embedded as a literal with quotes doubled.
        sql = sql & "     RESTORE HEADERONLY FROM DISK = '" & Replace(NomeBak, "'", "''") & "'"
        sql = sql & " End"
        cn_temp.Execute(sql)


        sql = "     INSERT HeaderListOnly     EXEC up_HdVerifyBackup"

        cn_temp.Execute(sql)

        ' The drop fails harmlessly when the procedure does not exist yet.
        On Error Resume Next
        sql = "drop procedure up_verifyBackup"
        cn_temp.Execute(sql)

        sql = " create procedure up_verifyBackup AS"
        sql = sql & " BEGIN"
        sql = sql & "     RESTORE FILELISTONLY FROM DISK = '" & Replace(NomeBak, "'", "''") & "'"
        sql = sql & " End"

        On Error GoTo L0
        cn_temp.Execute(sql)

        sql = " IF OBJECT_ID('fileListOnly') IS NOT NULL DROP TABLE fileListOnly"
        sql = " CREATE TABLE fileListOnly ("
        sql = sql & "     LogicalName NVARCHAR(255),"
        sql = sql & "     PhysicalName NVARCHAR(260),"
        sql = sql & "     [Type] CHAR(1),"
        sql = sql & "     FileGroupName NVARCHAR(255),"
        sql = sql & "     Size NUMERIC(20,0),"
        sql = sql & "     MaxSize NUMERIC(20,0),"
        sql = sql & "     FileID BIGINT,"
        sql = sql & "     CreateLSN NUMERIC(25,0),"
        sql = sql & "     DropLSN NUMERIC(25,0),"
        sql = sql & "     UniqueID UNIQUEIDENTIFIER,"
        sql = sql & "     ReadOnlyLSN NUMERIC(25,0),"
        sql = sql & "     ReadWriteLSN NUMERIC(25,0),"
        sql = sql & "     BackupSizeInBytes BIGINT,"
        sql = sql & "     SourceBlockSize INT,"
        sql = sql & "     FileGroupID INT,"
        sql = sql & "     LogGroupGUID UNIQUEIDENTIFIER NULL,"
        sql = sql & "     DifferentialBaseLSN NUMERIC(25,0),"
        sql = sql & "     DifferentialBaseGUID UNIQUEIDENTIFIER,"
        sql = sql & "     IsReadOnly BIT,"
        sql = sql & "     IsPresent Bit"
        sql = sql & ",     TDEThumbprint nvarchar(255) NULL "
        sql = sql & " )"

        cn_temp.Execute(sql)
        sql = "     INSERT fileListOnly"

        sql = sql & "     EXEC up_verifyBackup"
        On Error GoTo L0
        cn_temp.Execute(sql)

        Exit Sub
' Shows the error, sets Errore and resumes, so the later steps still run after a failure.
L0:
        MsgBox(Err.Description)
        Errore = True
        Resume Next

    End Sub

    ''' <summary>
    ''' Performs the same steps as Verify_Backup, with line breaks between SQL fragments. Here the
    ''' creation of up_verifyBackup and of fileListOnly runs under On Error Resume Next, so only the
    ''' header INSERT and the final INSERT report failures through L0.
    ''' </summary>
    Public Sub Verify_Backup2005(ByRef NomoRipristino As String, ByRef NomeBak As String, Optional ByRef Sql2005 As Boolean = False)
        Errore = False
        On Error Resume Next
        sql = "drop table fileListOnly"
        cn_temp.Execute(sql)
        sql = "drop table HeaderListOnly"
        cn_temp.Execute(sql)

        sql = "drop procedure up_HDverifyBackup"
        cn_temp.Execute(sql)
        On Error GoTo L0
        sql = " create table HeaderListOnly"
        sql = sql & vbCrLf & "     ("
        sql = sql & vbCrLf & "  BackupName varchar(255) NULL"
        sql = sql & vbCrLf & " ,BackupDescription nvarchar(255) NULL"
        sql = sql & vbCrLf & " ,BackupType smallint"
        sql = sql & vbCrLf & " ,ExpirationDate datetime"
        sql = sql & vbCrLf & " ,Compressed bit default 1"
        sql = sql & vbCrLf & " ,Position smallint"
        sql = sql & vbCrLf & " ,DeviceType tinyint"
        sql = sql & vbCrLf & " ,UserName nvarchar(128)"
        sql = sql & vbCrLf & " ,ServerName nvarchar(128)"
        sql = sql & vbCrLf & " ,DatabaseName nvarchar(128)"
        sql = sql & vbCrLf & " ,DatabaseVersion int"
        sql = sql & vbCrLf & " ,DatabaseCreationDate datetime"
        sql = sql & vbCrLf & " ,BackupSize numeric(20,0)"
        sql = sql & vbCrLf & " ,FirstLSN numeric(25,0)"
        sql = sql & vbCrLf & " ,LastLSN numeric(25,0)"
        sql = sql & vbCrLf & " ,CheckpointLSN numeric(25,0)"
        sql = sql & vbCrLf & " ,DatabaseBackupLSN numeric(25,0)"
        sql = sql & vbCrLf & " ,BackupStartDate datetime"
        sql = sql & vbCrLf & " ,BackupFinishDate datetime"
        sql = sql & vbCrLf & " ,SortOrder smallint"
        sql = sql & vbCrLf & " ,CodePage smallint"
        sql = sql & vbCrLf & " ,UnicodeLocaleId int"
        sql = sql & vbCrLf & " ,UnicodeComparisonStyle int"
        sql = sql & vbCrLf & " ,CompatibilityLevel tinyint"
        sql = sql & vbCrLf & " ,SoftwareVendorId int"
        sql = sql & vbCrLf & " ,SoftwareVersionMajor int"
        sql = sql & vbCrLf & " ,SoftwareVersionMinor int"
        sql = sql & vbCrLf & " ,SoftwareVersionBuild int"
        sql = sql & vbCrLf & " ,MachineName nvarchar(128)"
        sql = sql & vbCrLf & " ,Flags int"
        sql = sql & vbCrLf & " ,BindingID uniqueidentifier"
        sql = sql & vbCrLf & " ,RecoveryForkID uniqueidentifier"
        sql = sql & vbCrLf & " ,Collation nvarchar(128)"
        sql = sql & vbCrLf & " ,FamilyGUID uniqueidentifier"
        sql = sql & vbCrLf & " ,HasBulkLoggedData bit"
        sql = sql & vbCrLf & " ,IsSnapshot bit"
        sql = sql & vbCrLf & " ,IsReadOnly bit"
        sql = sql & vbCrLf & " ,IsSingleUser bit"
        sql = sql & vbCrLf & " ,HasBackupChecksums bit"
        sql = sql & vbCrLf & " ,IsDamaged bit"
        sql = sql & vbCrLf & " ,BeginsLogChain bit"
        sql = sql & vbCrLf & " ,HasIncompleteMetaData bit"
        sql = sql & vbCrLf & " ,IsForceOffline bit"
        sql = sql & vbCrLf & " ,IsCopyOnly bit"
        sql = sql & vbCrLf & " ,FirstRecoveryForkID uniqueidentifier"
        sql = sql & vbCrLf & " ,ForkPointLSN numeric(25,0) NULL"
        sql = sql & vbCrLf & " ,RecoveryModel nvarchar(60)"
        sql = sql & vbCrLf & " ,DifferentialBaseLSN numeric(25,0) NULL"
        sql = sql & vbCrLf & " ,DifferentialBaseGUID uniqueidentifier"
        sql = sql & vbCrLf & " ,BackupTypeDescription nvarchar(60)"
        sql = sql & vbCrLf & " ,BackupSetGUID uniqueidentifier NULL"
        sql = sql & vbCrLf & " ,CompressedBackupSize bigint"
        sql = sql & vbCrLf & "     )"

        cn_temp.Execute(sql)

        sql = " create procedure up_HDverifyBackup AS"
        sql = sql & vbCrLf & " BEGIN"
        sql = sql & vbCrLf & "     RESTORE HEADERONLY FROM DISK = '" & Replace(NomeBak, "'", "''") & "'"
        sql = sql & vbCrLf & " End"

        cn_temp.Execute(sql)

        sql = "     INSERT HeaderListOnly     EXEC up_HdVerifyBackup"

        On Error GoTo L0
        cn_temp.Execute(sql)

        On Error Resume Next
        sql = "drop procedure up_verifyBackup"
        cn_temp.Execute(sql)

        sql = " create procedure up_verifyBackup AS"
        sql = sql & vbCrLf & " BEGIN"

        sql = sql & vbCrLf & "     RESTORE FILELISTONLY FROM DISK = '" & Replace(NomeBak, "'", "''") & "'"
        sql = sql & vbCrLf & " End"


        cn_temp.Execute((sql))

        sql = " IF OBJECT_ID('fileListOnly') IS NOT NULL DROP TABLE fileListOnly"
        sql = " CREATE TABLE fileListOnly ("
        sql = sql & vbCrLf & "     LogicalName NVARCHAR(255),"
        sql = sql & vbCrLf & "     PhysicalName NVARCHAR(260),"
        sql = sql & vbCrLf & "     [Type] CHAR(1),"
        sql = sql & vbCrLf & "     FileGroupName NVARCHAR(255),"
        sql = sql & vbCrLf & "     Size NUMERIC(20,0),"
        sql = sql & vbCrLf & "     MaxSize NUMERIC(20,0),"
        sql = sql & vbCrLf & "     FileID BIGINT,"
        sql = sql & vbCrLf & "     CreateLSN NUMERIC(25,0),"
        sql = sql & vbCrLf & "     DropLSN NUMERIC(25,0),"
        sql = sql & vbCrLf & "     UniqueID UNIQUEIDENTIFIER,"
        sql = sql & vbCrLf & "     ReadOnlyLSN NUMERIC(25,0),"
        sql = sql & vbCrLf & "     ReadWriteLSN NUMERIC(25,0),"
        sql = sql & vbCrLf & "     BackupSizeInBytes BIGINT,"
        sql = sql & vbCrLf & "     SourceBlockSize INT,"
        sql = sql & vbCrLf & "     FileGroupID INT,"
        sql = sql & vbCrLf & "     LogGroupGUID UNIQUEIDENTIFIER NULL,"
        sql = sql & vbCrLf & "     DifferentialBaseLSN NUMERIC(25,0),"
        sql = sql & vbCrLf & "     DifferentialBaseGUID UNIQUEIDENTIFIER,"
        sql = sql & vbCrLf & "     IsReadOnly BIT,"
        sql = sql & vbCrLf & "     IsPresent Bit"
        sql = sql & vbCrLf & ",     TDEThumbprint nvarchar(255) NULL "
        sql = sql & vbCrLf & " )"
        cn_temp.Execute(sql)

        On Error GoTo L0

        sql = "     INSERT fileListOnly"

        sql = sql & "     EXEC up_verifyBackup"
        cn_temp.Execute(sql)

        Exit Sub
L0:
        MsgBox(Err.Description)
        Errore = True
        Resume Next
    End Sub

    ''' <summary>
    ''' Looks for ";UID=" in ConnServer and returns the text from after that leading semicolon up to
    ''' the next one, key included. For example, "...;Server=S;UID=sa;PWD=x;" gives "UID=sa". An
    ''' empty value gives "". InStr returns 0 when the key is absent, and that branch searches ";ID
    ''' utente=" instead, using its 11-character key length.
    ''' </summary>
    Public Function Leggi_UID() As String
        Dim Pos_uid As Integer
        Dim Pos_key As Integer
        Dim ChiudiCh As String

        Leggi_UID = ""
        Pos_uid = InStr(1, ConnServer, ";UID=")
        Stringa = ConnServer
        If Not IsNt(Pos_uid) Then
            If Mid(Stringa, Pos_uid + 5, 1) = ";" Then
                Leggi_UID = ""
            Else
                Pos_key = InStr(Pos_uid + 1, Stringa, ";")
                Leggi_UID = Mid(Stringa, Pos_uid + 1, Pos_key - Pos_uid - 1)
            End If
            ChiudiCh = Mid(Stringa, Pos_uid + 5, 1)
        Else
            Stringa = ConnServer
            Pos_uid = InStr(1, ConnServer, ";ID utente=")
            If Mid(Stringa, Pos_uid + 11, 1) = ";" Then
                Leggi_UID = ""
            Else
                Pos_key = InStr(Pos_uid + 1, Stringa, ";")
                Leggi_UID = Mid(Stringa, Pos_uid + 1, Pos_key - Pos_uid - 1)
            End If
            ChiudiCh = Mid(Stringa, Pos_uid + 11, 1)

        End If


    End Function

    ''' <summary>
    ''' Looks for ";PWD=", then ";Password=", and returns the key=value pair up to the next
    ''' semicolon. For example, "...;PWD=abc;" gives "PWD=abc". The result is empty when neither key
    ''' is found or the value is empty.
    ''' </summary>
    Public Function Leggi_PWD() As String
        Dim Pos_pwd As Integer
        Dim Pos_key As Integer

        Leggi_PWD = ""
        Pos_pwd = InStr(1, ConnServer, ";PWD=")
        If IsNt(Pos_pwd) Then
            Pos_pwd = InStr(1, ConnServer, ";Password=")
        End If

        ' Writes the last character of ConnServer into the shared sql variable, replacing whatever
        ' it held.
        sql = Mid(ConnServer, Pos_pwd + (Len(ConnServer) - Pos_pwd), 1)

        ' The character right after the first "=" following the key is tested; a semicolon there
        ' means an empty value.
        If IsNt(Pos_pwd) OrElse Mid(ConnServer, InStr(Pos_pwd + 1, ConnServer, "=") + 1, 1) = ";" Then
            Leggi_PWD = ""
        Else
            ' The value must be followed by ";". Otherwise InStr gives 0, the length goes negative
            ' and Mid raises an error.
            Pos_key = InStr(Pos_pwd + 1, ConnServer, ";")
            Leggi_PWD = Mid(ConnServer, Pos_pwd + 1, Pos_key - Pos_pwd - 1)
        End If

    End Function

    ''' <summary>
    ''' Picks a database id: the terminal's Ultimo first, else the first link_programma row ordered
    ''' by dbname. Stores it in C_sede_Sql and returns it. When IsNt holds for NomePc, it returns 0
    ''' without querying. Any error shows a message and ends the program.
    ''' </summary>
    Public Function F_DataBase() As Integer
        F_DataBase = 0

        If IsNt(NomePc) Then
            MsgBox("Carica Nome PC")
            Exit Function
        End If

        On Error GoTo L0

        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")

        ' Removes terminal rows with an empty or null name before the lookup.
        cn_Aziende.Execute("delete from link_programmaTerminale where Nometerminale = N'' or Nometerminale is null")

        Dim rs As New Recordset

        sql = "Select * from link_programmaTerminale"
        sql = sql & vbCrLf & " where  "
        ' LIKE is used, so % or _ in the PC name act as wildcards.
        sql = sql & vbCrLf & " Nometerminale like '" & Replace(NomePc, "'", "''") & "'"

        With rs
            .Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("Ultimo").Value) Then
                    Id_DataBase = .Fields("Ultimo").Value
                End If
            End If
            .Close()
        End With


        If IsNt(Id_DataBase) Then
            sql = "Select * from link_programma "
            sql = sql & vbCrLf & " order by dbname  "
            With rs
                .Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    If Not IsNt(.Fields("id").Value) Then
                        Id_DataBase = .Fields("id").Value
                    End If

                End If
                .Close()
            End With

        End If

        C_sede_Sql = Id_DataBase

        F_DataBase = Id_DataBase

        cn_Aziende.Close()

        Exit Function
L0:
        MsgBox(Err.Description)
        End
        Resume Next

    End Function

    ''' <summary>
    ''' Fixed folder, returned without any lookup.
    ''' </summary>
    Public Function F_IndirizzoMdf() As String
        F_IndirizzoMdf = "C:\Coge\Sedi\"

    End Function

    Public Function F_IndirizzoLdf() As String
        F_IndirizzoLdf = ""
        F_IndirizzoLdf = "C:\Coge\Sedi\"
    End Function

    ''' <summary>
    ''' Sets Nome_IndirizzoMdf from F_NomeIndirizzoMdf and returns True on both branches. The test
    ''' reads NomeIndirizzoMdf, which F_NomeIndirizzoMdf assigns only when it finds the database
    ''' row; otherwise the default folder is stored.
    ''' </summary>
    Public Function Leggi_IndirizzoMdf() As Boolean

        Leggi_IndirizzoMdf = False

        Nome_IndirizzoMdf = F_NomeIndirizzoMdf()

        If Not IsNt(NomeIndirizzoMdf) Then
            Leggi_IndirizzoMdf = True
        Else
            Nome_IndirizzoMdf = "C:\Coge\sedi\"
            Leggi_IndirizzoMdf = True
        End If

    End Function

    ''' <summary>
    ''' Opens its own connection from Nome_Server, Nome_UID and Nome_PWD. It finds the file name
    ''' recorded in sysdatabases for Nome_Db and returns its folder, trailing backslash included.
    ''' Returns "" without connecting when IsNt holds for Nome_Db.
    ''' </summary>
    Public Function F_NomeIndirizzoMdf() As String
        Dim cn As New ADODB.Connection
        Dim rst As New Recordset
        Dim StringaConn As String

        F_NomeIndirizzoMdf = ""
        If IsNt(Nome_Db) Then
            Exit Function
        End If

        With rst
            StringaConn = "Driver=SQL Server;Server=" & Nome_Server & ";"
            StringaConn = StringaConn & "ID utente=" & Nome_UID & ";"
            StringaConn = StringaConn & "Password=" & Nome_PWD & ";"

            sql = "SELECT * FROM master.dbo.sysdatabases "
            sql = sql & " where"
            sql = sql & " name = '" & Replace(Nome_Db, "'", "''") & "'"
            cn.Open(StringaConn)
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Stringa = .Fields("Filename").Value

                Dim Pos_barra As Integer = 1
                i = Pos_barra
                ' Walks every backslash and keeps the last position. For "D:\Data\Sedi\x.mdf", i
                ' goes 3, 8, 13, then 0, so Left(…, 13) gives "D:\Data\Sedi\". With no backslash,
                ' Pos_barra stays 1 and only the first character is returned.
                While i <> 0
                    Pos_barra = i
                    i = InStr(i + 1, Stringa, "\")
                End While
                Stringa = Microsoft.VisualBasic.Left(Stringa, Pos_barra)
                F_NomeIndirizzoMdf = Stringa
                NomeIndirizzoMdf = F_NomeIndirizzoMdf
            End If
            .Close()
            cn.Close()
        End With
    End Function

    ''' <summary>
    ''' Local-server counterpart of F_OrigineServerMdf. It opens cn_temp through Apri_SCTemp, then
    ''' reads the first Type D logical name from fileListOnly.
    ''' </summary>
    Public Function F_OrigineMdf() As String
        Dim rs As New Recordset

        F_OrigineMdf = ""
        Apri_SCTemp()

        With rs
            .Open("select * from fileListOnly where type like 'D'", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_OrigineMdf = .Fields("LogicalName").Value
            End If
            .Close()
        End With

    End Function

    ''' <summary>
    ''' Local-server counterpart for the log file, Type L, read the same way.
    ''' </summary>
    Public Function F_OrigineLdf() As String
        Dim rs As New Recordset

        F_OrigineLdf = ""
        Apri_SCTemp()

        With rs
            .Open("select * from filelistonly where type like 'L'", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_OrigineLdf = .Fields("LogicalName").Value
            End If

            .Close()
        End With

    End Function

End Module
