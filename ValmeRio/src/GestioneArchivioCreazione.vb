' Creates a yearly archive database on SQL Server and records it in the program's table of
' databases. CreaArchivio closes the shared connections and calls CreaDataBase1 with the archive
' name. It then opens cn_Synchro and sets StringaSynchro on the new database, builds the tables,
' and installs and runs a procedure that sets IDENTITY_INSERT OFF on each table with an identity
' column. Last, it adds a link_programma row in cogedatiazienda unless one already has that
' dbname. CreaDBArchivio creates the database files and applies options chosen by VerSql,
' overwriting the module-level sql that CreaArchivio also uses. The On Error handler in force
' changes at fixed points, and that decides whether a failure shows a message, sets ErrArchivia or
' ends silently.
Imports ADODB

Module GestioneArchivioCreazione
    ''' <summary>
    ''' Only CreaArchivio's ErrDb handler sets this to True, and nothing in this module sets it back
    ''' to False, so a caller that checks it after a run has to clear it first.
    ''' </summary>
    Public ErrArchivia As Boolean
    Public Sub CreaArchivio(ByVal NomeArchivio As String, ByVal Anno As Integer)
        Dim DoveFinisceConnStr As String
        ' If IsNt returns True for the name, the sub ends before any connection is touched.
        If IsNt(NomeArchivio) Then Exit Sub
        DoveFinisceConnStr = NomeArchivio
        On Error GoTo ErrDb
        ' Both shared connections are closed first, so cn_temp can be reopened on the server
        ' connection alone and cn_Synchro later on the archive.
        cn_Synchro.Close()
        cn_temp.Close()
        cn_temp.Open(ConnServer)
        ' A False result ends the sub before CreaDataBase1 runs, so nothing is created.
        If Leggi_IndirizzoMdf() = False Then Exit Sub
        CreaDataBase1(DoveFinisceConnStr)
        cn_temp.Close()
        ' StringaSynchro is shared state that holds the archive's connection string; with the name
        ' Arch2023 it becomes ConnServer & "database=Arch2023;". ConnServer is joined straight to
        ' "database=", so it has to end with a separator for the string to parse.
        StringaSynchro = ConnServer
        StringaSynchro = StringaSynchro & "database=" & DoveFinisceConnStr
        StringaSynchro = StringaSynchro & ";"
        cn_Synchro.Open(ConnServer & "database=" & DoveFinisceConnStr)
        cn_Synchro.Close()
        cn_Synchro.Open(ConnServer & "database=" & DoveFinisceConnStr)
        ' Table creation runs only after cn_Synchro is open on the archive, and
        ' AggiungiClusteredSynchro runs after the tables exist.
        Sp_CreaTabelle(DoveFinisceConnStr)
        AggiungiClusteredSynchro()
        ' From here on, a failure goes to Erfine, which can show a message, and no longer to
        ' ErrDb, which reports the failure and exits.
        On Error GoTo Erfine
        sql = ""
        ' The procedure builds one command string with a SET IDENTITY_INSERT ... OFF line for each
        ' table that has an identity column, joining the rows with FOR XML PATH(''). With
        ' dbo.Clienti and dbo.Fatture it yields "SET IDENTITY_INSERT [dbo].[Clienti] OFF" and then
        ' the same for [dbo].[Fatture], each ending in CHAR(10), sorted by the statement text, and
        ' runs it with sp_executesql.
        sql = sql & vbCrLf & "CREATE PROCEDURE SpegniIdInsert"
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "BEGIN"
        sql = sql & vbCrLf & "Declare @cmd NVARCHAR(MAX)"
        sql = sql & vbCrLf & "    Set @cmd = CAST((Select 'SET IDENTITY_INSERT ' + "
        sql = sql & vbCrLf & "             QUOTENAME(OBJECT_SCHEMA_NAME(t.object_id)) + '.' + "
        sql = sql & vbCrLf & "             QUOTENAME(t.name) + ' OFF' + CHAR(10)"
        sql = sql & vbCrLf & "             FROM sys.columns c "
        sql = sql & vbCrLf & "             JOIN sys.tables t On t.object_id = c.object_id"
        sql = sql & vbCrLf & "             WHERE c.is_identity = 1 "
        sql = sql & vbCrLf & "             ORDER BY 1 For XML PATH('')) AS NVARCHAR(MAX))"
        sql = sql & vbCrLf & "EXEC sp_executesql @cmd"
        sql = sql & vbCrLf & "End"
        ' cn_Synchro is open on the archive here, so the procedure is created in the archive
        ' and not on the server's default database. Any existing copy of the procedure is
        ' dropped first, so running again on the same archive does not fail.
        cn_Synchro.Execute("IF OBJECT_ID('SpegniIdInsert', 'P') IS NOT NULL DROP PROCEDURE SpegniIdInsert")
        cn_Synchro.Execute(sql)
        ' A batch whose first statement is a procedure name is run as EXEC, so this calls the
        ' procedure just created.
        cn_Synchro.Execute("SpegniIdInsert")
        AzzeraII()
        ' From here until the next On Error, failures are not trapped and go to the caller, with
        ' no message and no ErrArchivia.
        On Error GoTo 0
        cn_Synchro.Close()
        ' cn_Synchro is reopened with ConnServer alone, so this setting is issued on the server
        ' connection and not inside the archive. The connection is left closed afterwards.
        cn_Synchro.Open(ConnServer)
        cn_Synchro.Execute("sp_configure 'query timeout',0 RECONFIGURE")
        cn_Synchro.Close()
        sql = "select * from link_programma "
        sql = sql & " where "
        ' Single quotes are doubled so a name with an apostrophe stays one string literal.
        ' The name is compared exactly, so % or _ in the name match only themselves.
        sql = sql & " dbname = '" & Replace(NomeArchivio, "'", "''") & "' "
        ' From here on, failures while registering the archive go to ErrDb.
        On Error GoTo ErrDb
        cn_temp.Close()
        cn_temp.Open(ConnServer & "DATABase=cogedatiazienda")
        ' A keyset cursor with optimistic locking allows the AddNew and Update below. rrcd1 is
        ' module-level, so it has to be closed when this runs.
        rrcd1.Open(sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        ' A row is added only when no row has this dbname, so running again for the same archive
        ' adds no duplicate.
        If rrcd1.EOF Then
            rrcd1.AddNew()
            ' The connection-string field gets the bare archive name, the same value as DBname.
            rrcd1.Fields("Stringa_connessione_sql").Value = NomeArchivio
            ' The password fields are read by CaricaLikeValore from link_programma using the
            ' dbname column and Nome_Db. In this sub Nome_Db is not the archive, so the values
            ' come from the row of the current database.
            rrcd1.Fields("npw_access").Value = CaricaLikeValore("link_programma", "npw_access", "dbname", Nome_Db)
            rrcd1.Fields("npw_sql").Value = CaricaLikeValore("link_programma", "npw_sql", "dbname", Nome_Db)
            rrcd1.Fields("Nserver").Value = Nome_Server
            rrcd1.Fields("DBname").Value = NomeArchivio
            ' With Nome_Azienda "ABC" and Anno 2022 this stores "ABC Archivio 2022". Anno is used
            ' only here.
            rrcd1.Fields("NomeAzienda").Value = Nome_Azienda & " Archivio " & Anno
            rrcd1.Update()
        End If
        rrcd1.Close()
        cn_temp.Close()
        ' Exit Sub keeps the normal path from running into the handlers below.
        Exit Sub
' Any failure under this handler is shown, sets ErrArchivia, closes cn_temp and ends.
ErrDb:
        ErrArchivia = True
        MsgBox(Err.Description)
        cn_temp.Close()
        Exit Sub
' A failure while creating or running SpegniIdInsert, or in AzzeraII, ends the sub here. The
' server setting and the link_programma row are then not done, ErrArchivia stays unchanged and
' cn_Synchro stays open.
Erfine:
        ' Only a message containing this text, the server's Italian report that SpegniIdInsert is
        ' not a known procedure, is hidden; any other message is shown. The match holds only when
        ' the server reports errors in Italian.
        If InStr(Err.Description, "'SpegniIdInsert' non è un nome di procedura riconosciuto dal sistema") = 0 Then
            MsgBox(Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Creates the database named by the module-level NomeArchivio, then applies the options
    ''' for the server version in VerSql to that database. A VerSql other than "2008", "2016", "2019"
    ''' or "2022" applies no options. Any error jumps to no_crea_db and ends without a message.
    ''' </summary>
    Public Sub CreaDBArchivio()
        ' Inside this sub Nome_Db names the archive, so the options below go to the new database.
        Dim Nome_Db As String = NomeArchivio
        On Error GoTo no_crea_db
        EseguiSqlCommTmp("sp_configure 'query timeout',0 RECONFIGURE")
        ' IF NOT EXISTS lets the call run again on an existing name without error. The files go to
        ' IndirizzoDbSql() & name, so that path has to end with a separator: with "D:\Dati\" and
        ' Arch2023 they are D:\Dati\Arch2023.mdf and D:\Dati\Arch2023.ldf, with a 2 MB log and 10%
        ' growth for both.
        EseguiSqlCommTmp("IF NOT EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & NomeArchivio & "') CREATE DATABASE [" & NomeArchivio & "]  ON (NAME = N'" & NomeArchivio & "_dat', FILENAME = N'" & IndirizzoDbSql() & NomeArchivio & ".mdf' ,  FILEGROWTH = 10%) LOG ON (NAME = N'" & NomeArchivio & "_log', FILENAME = N'" & IndirizzoDbSql() & NomeArchivio & ".ldf' , SIZE = 2, FILEGROWTH = 10%)")
        If VerSql = "2008" Then
            ' The 2008 branch sets options through sp_dboption, using its option names, and sets
            ' only MULTI_USER through ALTER DATABASE.
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'autoclose', N'true'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'bulkcopy', N'true'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'trunc. log', N'true'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'torn page detection', N'true'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'read only', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'dbo use', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'single', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'autoshrink', N'true'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'ANSI null default', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'recursive triggers', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'ANSI nulls', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'concat null yields null', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'cursor close on commit', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'default to local cursor', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'quoted identifier', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'ANSI warnings', N'false'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'auto create statistics', N'true'")
            EseguiSqlCommTmp(" sp_dboption N'" & Nome_Db & "', N'auto update statistics', N'true'")
            ' This overwrites the module-level sql that CreaArchivio also builds its statements
            ' in.
            sql = vbCrLf & "ALTER DATABASE [" & Nome_Db & "] SET MULTI_USER"
            EseguiSqlCommTmp(sql)
        ElseIf VerSql = "2016" Then
            ' The 2016 branch differs from the 2019 and 2022 branches only in COMPATIBILITY_LEVEL,
            ' 130 here against 150 and 160, and in RECOVERY FULL here against SIMPLE there. A
            ' change to one list usually belongs in the other two.
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET COMPATIBILITY_LEVEL = 130")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_NULL_DEFAULT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_NULLS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_PADDING OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_WARNINGS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ARITHABORT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_CLOSE OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_SHRINK OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_UPDATE_STATISTICS ON ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CURSOR_DEFAULT  GLOBAL ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CONCAT_NULL_YIELDS_NULL OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET NUMERIC_ROUNDABORT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET QUOTED_IDENTIFIER OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET RECURSIVE_TRIGGERS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  DISABLE_BROKER ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET PARAMETERIZATION SIMPLE ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET READ_COMMITTED_SNAPSHOT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  READ_WRITE ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET RECOVERY FULL ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  MULTI_USER ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET PAGE_VERIFY CHECKSUM  ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET DELAYED_DURABILITY = DISABLED ")
            ' The scoped configuration statements and the sys.filegroups check act on the
            ' connection's current database. They reach the archive only if EseguiSqlCommTmp runs
            ' them on the connection where this USE took effect.
            EseguiSqlCommTmp("USE [" & Nome_Db & "]")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            EseguiSqlCommTmp("USE [" & Nome_Db & "]")
            ' PRIMARY is made the default filegroup only when it is not already, so a second run
            ' changes nothing.
            EseguiSqlCommTmp("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [" & Nome_Db & "] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        ElseIf VerSql = "2019" Then
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET COMPATIBILITY_LEVEL = 150")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_NULL_DEFAULT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_NULLS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_PADDING OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_WARNINGS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ARITHABORT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_CLOSE OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_SHRINK OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_UPDATE_STATISTICS ON ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CURSOR_DEFAULT  GLOBAL ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CONCAT_NULL_YIELDS_NULL OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET NUMERIC_ROUNDABORT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET QUOTED_IDENTIFIER OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET RECURSIVE_TRIGGERS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  DISABLE_BROKER ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET PARAMETERIZATION SIMPLE ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET READ_COMMITTED_SNAPSHOT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  READ_WRITE ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET RECOVERY SIMPLE ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  MULTI_USER ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET PAGE_VERIFY CHECKSUM  ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET DELAYED_DURABILITY = DISABLED ")
            EseguiSqlCommTmp("USE [" & Nome_Db & "]")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            EseguiSqlCommTmp("USE [" & Nome_Db & "]")
            EseguiSqlCommTmp("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [" & Nome_Db & "] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        ElseIf VerSql = "2022" Then
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET COMPATIBILITY_LEVEL = 160")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_NULL_DEFAULT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_NULLS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_PADDING OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ANSI_WARNINGS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET ARITHABORT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_CLOSE OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_SHRINK OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_UPDATE_STATISTICS ON ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CURSOR_DEFAULT  GLOBAL ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET CONCAT_NULL_YIELDS_NULL OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET NUMERIC_ROUNDABORT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET QUOTED_IDENTIFIER OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET RECURSIVE_TRIGGERS OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  DISABLE_BROKER ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET PARAMETERIZATION SIMPLE ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET READ_COMMITTED_SNAPSHOT OFF ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  READ_WRITE ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET RECOVERY SIMPLE ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET  MULTI_USER ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET PAGE_VERIFY CHECKSUM  ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            EseguiSqlCommTmp("ALTER DATABASE [" & Nome_Db & "] SET DELAYED_DURABILITY = DISABLED ")
            EseguiSqlCommTmp("USE [" & Nome_Db & "]")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            EseguiSqlCommTmp("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            EseguiSqlCommTmp("USE [" & Nome_Db & "]")
            EseguiSqlCommTmp("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [" & Nome_Db & "] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        End If
        ' Errors are not trapped from here, so a failure closing cn_temp goes to the caller.
        On Error GoTo 0
        cn_temp.Close()
' On the error path control lands here and skips the cn_temp.Close above.
no_crea_db:
    End Sub
End Module
