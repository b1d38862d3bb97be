' Looks up where SQL Server keeps database files and creates the CoGeDatiTemp and CoGeDatiAzienda
' databases on the local server. The three lookup functions each query master.dbo.sysdatabases and
' read the Filename column, which holds the physical path of a database's primary data file, then
' return it whole, as its folder, or as its bare name. They share module-level globals defined
' elsewhere: the scratch strings Stringa and sql, the connection strings, and the server
' credentials. CreaDBTemp uses the shared cn_temp connection and the version string VerSqlTmp to
' pick a data folder, create both databases if missing, apply one version-specific option set to
' each, and then create two tables inside CoGeDatiAzienda.
Imports System.runTime.InteropServices
Imports adodb

Module CreaDataBaseTemp
    ''' <summary>
    ''' Cache of the last path found by F_NomeIndirizzoMdf. It is written only when the lookup finds
    ''' a row, so after a failed lookup it still holds the earlier value.
    ''' </summary>
    Public NomeIndirizzoMdf As String
    ''' <summary>
    ''' Returns the full Filename value for the database named in the global Nome_Db, or an empty
    ''' string when nothing matches. It builds its own ODBC connection from the global server, user
    ''' and password values rather than using a shared connection string.
    ''' </summary>
    Public Function F_NomeIndirizzoMdf() As String
        Dim cn3 As New ADODB.Connection
        Dim rs3 As New ADODB.Recordset
        ' The empty string is the result for every early exit and for a database that is not
        ' found.
        F_NomeIndirizzoMdf = ""
        ' When IsNt reports True for Nome_Db, the function returns the empty string without
        ' contacting the server.
        If IsNt(Nome_Db) = True Then Exit Function
        With rs3
            ' ODBC connection string for the "SQL Server" driver, built from the global server
            ' name, user and password.
            Dim Conne As String = "Driver=SQL Server;Server=" & Nome_Server & ";"
            Conne = Conne & "UID=" & Nome_UID & ";"
            Conne = Conne & "PWD=" & Nome_PWD & ";"
            sql = "SELECT * FROM master.dbo.sysdatabases "
            sql = sql & vbCrLf & " where "
            ' Single quotes in the name are doubled so the name stays inside the SQL literal. For
            ' example, O'Neil becomes 'O''Neil'. The comparison is an exact match on name.
            sql = sql & vbCrLf & " name = '" & Replace(Nome_Db, "'", "''") & "'"
            ' There is no error handler in this function, so a failed open or query raises to the
            ' caller, and NomeIndirizzoMdf is left unchanged.
            cn3.Open(Conne)
            ' The recordset is opened keyset with pessimistic locking, although the function only
            ' reads one field from it.
            .Open(sql, cn3, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' EOF at open means no database with that name exists on the server, so the result
            ' stays empty.
            If .EOF = False Then
                F_NomeIndirizzoMdf = .Fields("Filename").Value
                NomeIndirizzoMdf = F_NomeIndirizzoMdf
            End If
            ' The recordset is closed before the connection that owns it.
            .Close()
            cn3.Close()
        End With
        Exit Function


    End Function

    ''' <summary>
    ''' Returns the folder, with its trailing backslash, that holds the data file of the database
    ''' with the highest dbid on the local server. For example, a Filename of D:\Data\X.mdf gives
    ''' D:\Data\. When no path can be read, it shows a message box and returns the empty string.
    ''' </summary>
    Public Function IndirizzoDbSqlLocale() As String
        Dim i As Double
        Dim cn3 As New ADODB.Connection
        Dim rs3 As New ADODB.Recordset
        ' The result defaults to empty so that every failure path below returns an empty string.
        IndirizzoDbSqlLocale = ""
        ' Stringa is a shared module-level buffer, so any value left in it by another routine is
        ' discarded here.
        Stringa = ""
        ' With Resume Next as the handler, any failing statement is skipped. A failed connection,
        ' for example, leaves Stringa empty and leads to the "Errore sql" branch.
        On Error GoTo errorecope

        cn3.Open(ConnServerLocale)
        ' Sorting by dbid descending puts the most recently numbered database first. Only that
        ' first row is read.
        rs3.Open("SELECT * FROM master.dbo.sysdatabases order by dbid desc", cn3, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If rs3.EOF = False Then
            ' Prefixing with "" turns a Null field into an empty string instead of raising an
            ' error.
            Stringa = "" & rs3.Fields("Filename").Value

        End If
        rs3.Close()

        ' An empty path is reported to the user with a message box and returns the empty string.
        If Len(Stringa) < 1 Then
            MsgBox("Errore sql")
            IndirizzoDbSqlLocale = ""
        Else
            Dim ii As Double
            ' Scans every character and remembers the position of the last backslash. For
            ' D:\Data\X.mdf, i ends at 8. With no backslash, i stays 0.
            For ii = 1 To Len(Stringa)
                If Mid(Stringa, ii, 1) = "\" Then i = ii
            Next
            ' Keeps characters 1 through i. For the example this gives D:\Data\. When i is 0, Mid
            ' with length 0 gives the empty string.
            IndirizzoDbSqlLocale = Mid(Stringa, 1, i)
        End If
        cn3.Close()
        Exit Function
errorecope:
        ' Execution continues at the statement after the one that failed.
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the file name of a database's primary data file, without its folder and without its
    ''' last four characters. For example, C:\Coge\Sedi\Ditta.mdf gives Ditta. It uses ConnServer
    ''' instead of the local connection string used by the other lookups.
    ''' </summary>
    Public Function F_NomeFisicoDb(ByRef nome As String) As String
        ' Resume Next is the handler, so errors skip only the statement that raised them. The
        ' function then returns whatever was assigned before the failure.
        On Error GoTo errorecope

        Dim i As Double
        Dim cn3 As New ADODB.Connection
        Dim rs3 As New ADODB.Recordset
        F_NomeFisicoDb = ""
        Stringa = ""
        cn3.Open(ConnServer)

        ' The name is matched with LIKE, so a % or _ inside nome acts as a wildcard, and only the
        ' first matching row is read. Quotes are doubled as in F_NomeIndirizzoMdf.
        rs3.Open("SELECT * FROM master.dbo.sysdatabases where name like '" & Replace(nome, "'", "''") & "'", cn3, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If rs3.EOF = False Then
            ' The Null-safe read into the shared Stringa buffer works the same way as in
            ' IndirizzoDbSqlLocale.
            Stringa = "" & rs3.Fields("Filename").Value

        End If
        rs3.Close()

        ' When no file path is found, the user sees the message box and the function returns the
        ' empty string assigned at the start.
        If Len(Stringa) < 1 Then
            MsgBox("Errore sql")
        Else
            Dim ii As Double
            ' Finds the last backslash in the same way as IndirizzoDbSqlLocale. For
            ' C:\Coge\Sedi\Ditta.mdf, i becomes 13.
            For ii = 1 To Len(Stringa)
                If Mid(Stringa, ii, 1) = "\" Then i = ii
            Next
            ' Takes everything after the last backslash. Here that is the 22 - 13 = 9 rightmost
            ' characters, Ditta.mdf.
            F_NomeFisicoDb = Right(Stringa, Len(Stringa) - i)
            ' Drops the last four characters, the dot and the three-letter extension, leaving
            ' Ditta. For a name shorter than four characters, Left raises an error, and Resume
            ' Next keeps the value from the previous line.
            F_NomeFisicoDb = Left(F_NomeFisicoDb, Len(F_NomeFisicoDb) - 4)
        End If
        ' The connection is closed on every path, because errors before this point resume here
        ' instead of leaving the function.
        cn3.Close()
        Exit Function
errorecope:
        Resume Next
    End Function
    ''' <summary>
    ''' Creates the CoGeDatiTemp and CoGeDatiAzienda databases on the local server if they are
    ''' missing. It then applies the option set matching VerSqlTmp to each and creates the link
    ''' tables in CoGeDatiAzienda. Each step tolerates failure, so running it again on a server
    ''' where everything already exists only reapplies the settings.
    ''' </summary>
    Public Sub CreaDBTemp()
        ' Resume Next is active while the connection is reset, so closing a cn_temp that is not
        ' open does not stop the routine.
        On Error Resume Next
        ' cn_temp is closed and reopened so that it starts on the local server with no database
        ' selected by an earlier USE.
        cn_temp.Close()
        cn_temp.Open(ConnServerLocale)
        ' The default folder for the data and log files. It applies to "2008" and to any version
        ' string not tested below.
        Dim DirTrovato As String = "C:\Coge\Sedi\"
        ' The same version string later selects the option block, so the folder and the settings
        ' always follow one value.
        If VerSqlTmp = "2016" Or VerSqlTmp = "130" Then DirTrovato = "C:\Coge\Sedi2016\"
        If VerSqlTmp = "2019" Or VerSqlTmp = "150" Then DirTrovato = "C:\Coge\Sedi2019\"
        If VerSqlTmp = "2022" Or VerSqlTmp = "160" Then DirTrovato = "C:\Coge\Sedi2022\"

        ' Both CREATE DATABASE statements below place their data and log files in this folder.
        Dim DirCreaServer As String = DirTrovato
        ' From here on, any failing statement is skipped and the next one runs, so one rejected
        ' option does not stop the remaining ones.
        On Error GoTo errorcrea
        ' The IF NOT EXISTS guard makes creation happen only once. When the database exists, its
        ' files stay where they are even if the folder chosen above differs. The log starts at
        ' size 2 and both files grow by 10%.
        EseguiSqlCommTmp("IF not EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'CoGeDatiTemp') " & _
     " CREATE DATABASE [" & "CoGeDatiTemp" & "] " & _
      " ON (NAME = N'CoGeDatiTemp_dat', FILENAME = N'" & DirCreaServer & "CoGeDatiTemp.mdf' ,  FILEGROWTH = 10%)" & _
      " LOG ON (NAME = N'CoGeDatiTemp_log', FILENAME = N'" & DirCreaServer & "CoGeDatiTemp.ldf' , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")

        ' The "2008" branch uses the sp_dboption procedure. Unlike the ALTER DATABASE blocks, it
        ' turns autoclose and autoshrink on.
        If VerSqlTmp = "2008" Then
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'autoclose', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'bulkcopy', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'trunc. log', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'torn page detection', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'read only', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'dbo use', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'single', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'autoshrink', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI null default', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'recursive triggers', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI nulls', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'concat null yields null', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'cursor close on commit', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'default to local cursor', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'quoted identifier', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'ANSI warnings', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'auto create statistics', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiTemp', N'auto update statistics', N'true'")
            ' This overwrites the shared sql variable. The leading line break does not change the
            ' statement.
            sql = vbCrLf & "ALTER DATABASE [CogeDatiTemp] SET MULTI_USER"
            cn_temp.Execute(sql)

        End If
        ' The settings blocks test both the year and the level strings, so a level string such as
        ' "130" selects the 2016 folder and applies the 2016 settings.
        If VerSqlTmp = "2016" Or VerSqlTmp = "130" Then
            ' Compatibility levels 130, 150 and 160 are the SQL Server 2016, 2019 and 2022 levels.
            ' Each block sets the level that matches its folder.
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET COMPATIBILITY_LEVEL = 130")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULL_DEFAULT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  READ_WRITE ")
            ' In the 2016 block, both databases use the full recovery model. The 2019 and 2022
            ' blocks set no recovery model for CoGeDatiTemp.
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECOVERY FULL ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DELAYED_DURABILITY = DISABLED ")
            ' USE switches cn_temp into the database just altered. The scoped-configuration
            ' statements that follow have no database name, so they apply to whichever database is
            ' current; this statement has to come first.
            cn_temp.Execute("USE [CogeDatiTemp]")

            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [CogeDatiTemp]")
            ' PRIMARY is made the default filegroup only when it is not already the default, so
            ' running this again changes nothing.
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiTemp] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        End If

        ' The version blocks test different strings, so at most one block runs for each database.
        ' A value such as "2012" creates the databases but runs none of the blocks.
        If VerSqlTmp = "2019" Or VerSqlTmp = "150" Then

            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET COMPATIBILITY_LEVEL = 150")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULL_DEFAULT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  READ_WRITE ")
            ' PARAMETERIZATION SIMPLE appears twice in the 2019 and 2022 blocks. The second
            ' statement sets the same value again.
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DELAYED_DURABILITY = DISABLED ")
            ' Selects the database for the scoped-configuration statements below. cn_temp remains
            ' in CoGeDatiTemp until the next USE or until it is reopened.
            cn_temp.Execute("USE [CogeDatiTemp]")

            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [CogeDatiTemp]")
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiTemp] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        End If

        ' The 2022 block repeats the 2019 statements except for compatibility level 160.
        If VerSqlTmp = "2022" Or VerSqlTmp = "160" Then

            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET COMPATIBILITY_LEVEL = 160")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULL_DEFAULT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  READ_WRITE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiTemp] SET DELAYED_DURABILITY = DISABLED ")
            cn_temp.Execute("USE [CogeDatiTemp]")

            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [CogeDatiTemp]")
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiTemp] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        End If

        ' io la dovevo fare cosi pero con SQL 2005 si e' voluto fare cosi
        ' nel mio prg il datiazienda dovra essere attaccato o con cs_automator o con il programma di attaccare una cartella
        '*************************************************************************************************************
        ' qui ho modificato questa routine e mi attacca il db datiazienda come il db datitemp 
        EseguiSqlCommTmp("IF not EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'CoGeDatiAzienda') " & _
     " CREATE DATABASE [" & "CoGeDatiAzienda" & "] " & _
     " ON (NAME = N'CoGeDatiAzienda_dat', FILENAME = N'" & DirCreaServer & "CoGeDatiAzienda.mdf' ,  FILEGROWTH = 10%)" & _
     " LOG ON (NAME = N'CoGeDatiAzienda_log', FILENAME = N'" & DirCreaServer & "CoGeDatiAzienda.ldf' , SIZE = 2, FILEGROWTH = 10%) COLLATE Latin1_General_CI_AS")

        ' CoGeDatiAzienda gets the same sequence as CoGeDatiTemp: create it if missing in the same
        ' folder, then apply the block for VerSqlTmp.
        If VerSqlTmp = "2008" Then
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'autoclose', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'bulkcopy', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'trunc. log', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'torn page detection', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'read only', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'dbo use', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'single', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'autoshrink', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI null default', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'recursive triggers', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI nulls', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'concat null yields null', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'cursor close on commit', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'default to local cursor', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'quoted identifier', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'ANSI warnings', N'false'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'auto create statistics', N'true'")
            cn_temp.Execute(" sp_dboption N'CogeDatiAzienda', N'auto update statistics', N'true'")
            ' Shared sql is overwritten again, the same way as for CoGeDatiTemp.
            sql = vbCrLf & "ALTER DATABASE [CogeDatiAzienda] SET MULTI_USER"
            cn_temp.Execute(sql)
        End If
        ' The 2016 settings match those for CoGeDatiTemp, including the full recovery model.
        If VerSqlTmp = "2016" Or VerSqlTmp = "130" Then
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 130")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY FULL ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
            ' Switches cn_temp into CoGeDatiAzienda so the scoped settings below apply to this
            ' database and not to CoGeDatiTemp.
            cn_temp.Execute("USE [CogeDatiAzienda]")

            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [CogeDatiAzienda]")
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        End If

        If VerSqlTmp = "2019" Or VerSqlTmp = "150" Then

            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 150")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
            ' For 2019 and 2022, CoGeDatiAzienda is given the simple recovery model, while the
            ' 2016 block above gives it the full model.
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
            cn_temp.Execute("USE [CogeDatiAzienda]")

            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [CogeDatiAzienda]")
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        End If

        ' Like the 2019 block for this database, but with compatibility level 160.
        If VerSqlTmp = "2022" Or VerSqlTmp = "160" Then

            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET COMPATIBILITY_LEVEL = 160")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULL_DEFAULT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  READ_WRITE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET RECOVERY SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [CogeDatiAzienda] SET DELAYED_DURABILITY = DISABLED ")
            cn_temp.Execute("USE [CogeDatiAzienda]")

            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [CogeDatiAzienda]")
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [CogeDatiAzienda] MODIFY FILEGROUP [PRIMARY] DEFAULT")
        End If
        '********************************************************
        cn_temp.Close()
        '********************************************************

        cn_temp.Open(ConnServerLocale & "DATABase=" & "cogedatiazienda")
        ' The connection string appends a database key, so ConnServerLocale must end with a
        ' separator for this key to be read. The table is created with no existence check. On a
        ' later run it already exists, and with the Resume Next handler any error raised moves on
        ' to the next step.
        sql = "CREATE TABLE [link_programma] ("

        sql = sql & vbCrLf & "  [id] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [NomeAzienda] [varchar] (255)   NULL ,"
        sql = sql & vbCrLf & "  [Stringa_connessione_sql] [nvarchar] (255)   NULL ,"
        sql = sql & vbCrLf & "  [npw_access] [nvarchar] (255)   NULL ,"
        sql = sql & vbCrLf & "  [npw_sql] [nvarchar] (255)   NULL ,"
        sql = sql & vbCrLf & "  [wzzip] [nvarchar] (255)   NULL ,"
        sql = sql & vbCrLf & "  [wzunzip] [nvarchar] (50)   NULL ,"
        sql = sql & vbCrLf & "  [Nserver] [nvarchar] (250)   NULL ,"
        sql = sql & vbCrLf & "  [dbname] [nvarchar] (50)   NULL ,"
        sql = sql & vbCrLf & "  [nRoot] [nvarchar] (50)   NULL ,"
        sql = sql & vbCrLf & "  [Npassw] [nvarchar] (50)   NULL,"
        ' ultimo defaults to false, because the string '0' converts to bit 0. Existing rows then
        ' get a value even when an insert leaves the column out.
        sql = sql & vbCrLf & "  [ultimo] bit not null default '0' , [nometerminale] [nvarchar] (255)  NULL,"
        ' IndirizzoMdf and IndirizzoLdf are sized like the physical paths that the lookup
        ' functions above read from the catalog.
        sql = sql & vbCrLf & "  [IndirizzoMdf] nvarchar(250) Null,"
        sql = sql & vbCrLf & "  [IndirizzoLdf] nvarchar(250) Null"
        sql = sql & vbCrLf & ") "
        ' The statement goes through EseguiSqlCommTmp like the CREATE DATABASE calls, after
        ' cn_temp has been reopened on CoGeDatiAzienda.
        EseguiSqlCommTmp(sql)

        ' Second table, also with no existence check. It has its own identity key and an integer
        ' ultimo column that defaults to 0, not a bit.
        sql = "create table link_programmaTerminale "
        sql = sql & vbCrLf & " (idAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " Nometerminale nvarchar(255) null,"
        sql = sql & vbCrLf & " ultimo int not null default 0)"
        EseguiSqlCommTmp(sql)

        ' The connection is left closed, so callers have to reopen cn_temp before using it again.
        cn_temp.Close()
        Exit Sub
errorcrea:
        ' Every error after the folder choice returns here and resumes at the statement after the
        ' failing one. The routine always runs to its end and never reports an error to its
        ' caller.
        Resume Next
    End Sub


End Module
