''' <summary>
''' Drops any existing SQL Server database with the given name and creates it again through the
''' shared connection cn_temp. The data and log files go under the Nome_IndirizzoMdf prefix. A fixed
''' set of options is then applied, chosen by the VerSql string. Each statement is sent as its own
''' Execute call in a set order: drop, create, collation, then the version-specific options. Any
''' runtime error sends control to one handler, so a failure at any step is handled the same way.
''' </summary>
Module CreaDataBase
    ''' <summary>
    ''' Returns nothing and reports failure only through the message box in the handler. cn_temp
    ''' must already be open with rights to drop, create and alter databases. The module-level sql
    ''' variable is overwritten as a side effect.
    ''' </summary>
    Public Sub CreaDataBase1(ByRef newDatabase As String)


        ' The name "cogedati" is refused in any letter case, so this call never drops it. VB's Or
        ' evaluates both operands, so IsNt is called even when the first test is already true.
        If LCase(newDatabase) = "cogedati" Or IsNt(newDatabase) Then Exit Sub
        ' The name is pasted inside [ ] identifiers and N'...' literals below. A ] would close the
        ' bracketed name early, and a ' would end the literal, so such names are rejected before
        ' any SQL is built.
        If InStr(newDatabase, "]") > 0 Or InStr(newDatabase, "'") > 0 Then Exit Sub

        ' From here on, any error raised by an Execute call jumps to L1 instead of propagating to
        ' the caller.
        On Error GoTo L1
        Dim percorso As String
        ' The prefix and name are joined with nothing in between. For example, prefix P and name
        ' "Ditta1" give the files P + "Ditta1.mdf" and P + "Ditta1.ldf". The prefix must therefore
        ' end with a path separator, or the name becomes part of the last folder name.
        percorso = Nome_IndirizzoMdf & newDatabase
' Retry target of the error handler. Jumping here repeats the drop, so a half-built database from
' a failed attempt is removed before the create runs again.
L0:
        ' Switching to SINGLE_USER WITH ROLLBACK IMMEDIATE disconnects other sessions and rolls
        ' back their open work. Without it, DROP DATABASE fails while anyone else is connected.
        ' Every object and row in an existing database of this name is lost.
        sql = vbCrLf & " IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & newDatabase & "') ALTER DATABASE [" & newDatabase & "] SET SINGLE_USER WITH ROLLBACK IMMEDIATE"
        sql = sql & vbCrLf & "IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & newDatabase & "') DROP DATABASE [" & newDatabase & "]"
        ' Both statements run as one batch. Each is guarded by IF EXISTS on
        ' master.dbo.sysdatabases, so a name that does not exist yet makes the batch do nothing
        ' rather than fail.
        cn_temp.Execute(sql)


        ' The logical file names are the database name and the name plus _LOG. The data file has
        ' no SIZE and takes the server's default, while the log starts at 2 MB. Both grow by 10%
        ' of their current size each time they fill.
        cn_temp.Execute(" CREATE DATABASE [" & newDatabase & "]  " & _
                                   "ON (NAME = N'" & newDatabase & "', " & _
                                   "FILENAME = N'" & percorso & ".mdf' ,  FILEGROWTH = 10%) " & _
                                   "LOG ON (NAME = N'" & newDatabase & "_LOG', " & _
                                   "FILENAME = N'" & percorso & ".ldf' , SIZE = 2, FILEGROWTH = 10%)")

        ' Sets the database default collation to case-insensitive, accent-sensitive
        ' Latin1_General. Columns created later without an explicit collation inherit it.
        cn_temp.Execute(" ALTER DATABASE [" & newDatabase & "] COLLATE Latin1_General_CI_AS")


        ' VerSql is compared as an exact string. A value other than "2008", "2016", "2019" or
        ' "2022" skips every option block, leaving the database with the server defaults plus the
        ' collation above.
        If VerSql = "2008" Then
            ' In this branch every option is set by a separate sp_dboption call, taking the option
            ' name and 'true' or 'false' as strings.
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'autoclose', N'true'")  ' Close database when no connections
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'bulkcopy', N'true'")  ' Permits non-logged operations such as BULK INSERT. Backup restrictions.
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'trunc. log', N'true'")  ' Truncate the log on checkpoint
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'torn page detection', N'true'")  ' Torn page detection of the database
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'read only', N'false'")  ' Enable changes to database
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'dbo use', N'false'")  ' Access not restricted to the database owner
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'single', N'false'")  ' Single user mode (multi-user)
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'autoshrink', N'true'")  ' Automatic shrink of database
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'ANSI null default', N'false'")  ' ANSI null default for new columns.
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'recursive triggers', N'false'")  ' Recursive triggers
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'ANSI nulls', N'false'")  ' Equals comparisons with null is TRUE.
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'concat null yields null', N'false'")  ' CONCAT_NULL_YIELDS_NULL
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'cursor close on commit', N'false'")  ' Cursors closed after committing a transaction.
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'default to local cursor', N'false'")  ' Make cursor allocations LOCAL by default
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'quoted identifier', N'false'")  ' QUOTED_IDENTIFIER
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'ANSI warnings', N'false'")  ' ANSI_WARNINGS
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'auto create statistics', N'true'")  ' Automatic creation of statistics.
            cn_temp.Execute(" sp_dboption N'" & newDatabase & "', N'auto update statistics', N'true'")  ' Automatic updating of statistics.


            ' The leading empty string and line break only prefix the statement. The statement
            ' itself leaves the database open to multiple users.
            sql = ("" & vbCrLf & "ALTER DATABASE [" & newDatabase & "] SET MULTI_USER")

            cn_temp.Execute(sql)


        ElseIf VerSql = "2016" Then
            ' The 2016, 2019 and 2022 branches send the same statements in the same order. They
            ' differ only in the compatibility level (130, 150, 160) and the recovery model (FULL
            ' here, SIMPLE in the other two).
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET COMPATIBILITY_LEVEL = 130")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_NULL_DEFAULT OFF ")
            ' These ANSI and NULL-handling defaults are all OFF, matching the 'false' values the
            ' 2008 branch sets through sp_dboption.
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  READ_WRITE ")
            ' FULL recovery keeps log records until a log backup is taken, so the .ldf file keeps
            ' growing by 10% steps unless the log is backed up.
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET RECOVERY FULL ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET DELAYED_DURABILITY = DISABLED ")
            ' ALTER DATABASE SCOPED CONFIGURATION acts on the connection's current database, so
            ' cn_temp must be switched to the new database first. The connection stays on this
            ' database after the procedure returns.
            cn_temp.Execute("USE [" & newDatabase & "]")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            ' Each FOR SECONDARY statement makes secondary replicas use the same value as the
            ' primary setting on the line before it.
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            ' MAXDOP 0 leaves the degree of parallelism for queries to the server instance.
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [" & newDatabase & "]")
            ' sys.filegroups is read in the current database, which the USE above sets. PRIMARY is
            ' made the default filegroup only when it is not already marked as the default.
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [" & newDatabase & "] MODIFY FILEGROUP [PRIMARY] DEFAULT")

        ElseIf VerSql = "2019" Then


            ' Same sequence as the 2016 branch, with compatibility level 150.
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET COMPATIBILITY_LEVEL = 150")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_NULL_DEFAULT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  READ_WRITE ")
            ' SIMPLE recovery lets log space be reused after checkpoints, unlike the FULL setting
            ' in the 2016 branch.
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET RECOVERY SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET DELAYED_DURABILITY = DISABLED ")
            cn_temp.Execute("USE [" & newDatabase & "]")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [" & newDatabase & "]")
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [" & newDatabase & "] MODIFY FILEGROUP [PRIMARY] DEFAULT")

        ElseIf VerSql = "2022" Then
            ' Same sequence as the 2019 branch, with compatibility level 160 and SIMPLE recovery.
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET COMPATIBILITY_LEVEL = 160")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_NULL_DEFAULT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_NULLS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_PADDING OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ANSI_WARNINGS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET ARITHABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_CLOSE OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_SHRINK OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_UPDATE_STATISTICS ON ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CURSOR_CLOSE_ON_COMMIT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CURSOR_DEFAULT  GLOBAL ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET CONCAT_NULL_YIELDS_NULL OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET NUMERIC_ROUNDABORT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET QUOTED_IDENTIFIER OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET RECURSIVE_TRIGGERS OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  DISABLE_BROKER ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET DATE_CORRELATION_OPTIMIZATION OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET PARAMETERIZATION SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET READ_COMMITTED_SNAPSHOT OFF ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  READ_WRITE ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET RECOVERY SIMPLE ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET  MULTI_USER ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET PAGE_VERIFY CHECKSUM  ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
            cn_temp.Execute("ALTER DATABASE [" & newDatabase & "] SET DELAYED_DURABILITY = DISABLED ")
            ' As in the other branches, the switch to the new database has to come before the
            ' scoped-configuration statements, because they act on the current database.
            cn_temp.Execute("USE [" & newDatabase & "]")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
            cn_temp.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
            cn_temp.Execute("USE [" & newDatabase & "]")
            cn_temp.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [" & newDatabase & "] MODIFY FILEGROUP [PRIMARY] DEFAULT")

        End If

        ' Ends the success path here so control does not fall through into the error handler
        ' below.
        Exit Sub
' On Cancel, the steps already run are not undone. The old database may already be gone, or the
' new one may exist with only some of its options applied.
L1:

        ' The error text is shown before any restart, so the user sees each failure and chooses
        ' whether the procedure retries or gives up.
        If MsgBox(Err.Description, MsgBoxStyle.RetryCancel) <> MsgBoxResult.Retry Then Exit Sub

        ' After the message, execution jumps back to L0, so every error restarts from the drop
        ' step and rebuilds the database from scratch. An error that happens again shows its
        ' message again and restarts again only if the user chooses Retry.
        Resume L0
    End Sub
End Module
