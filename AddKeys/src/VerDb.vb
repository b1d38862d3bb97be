''' <summary>
''' Inspects and prepares databases on the SQL Server named by Nome_Server. Each ODBC connection
''' string is built from Nome_Server, and the user and password are added only when IsNt reports
''' False for Nome_UID and Nome_PWD. IndirizzoDbSql yields the folder where data files live. The
''' other public routines use the module-level Cn_Db, and the lookups also use RcdSql, so calls must
''' not overlap. TestoSql and NomeSql escape text that goes into quoted literals and bracketed
''' names.
''' </summary>
Module VerDb
    ''' <summary>
    ''' Returns the directory of a database file, up to and including its last backslash. The path
    ''' comes from Nome_IndirizzoMdf when IsNt reports False for it; otherwise it is the Filename of
    ''' the first sysdatabases row by dbid.
    ''' </summary>
    Public Function IndirizzoDbSql() As String
        ' Any error stops the function and returns an empty string.
        On Error GoTo errore
        Dim Cn_db As New ADODB.Connection
        Dim RcdSql As New ADODB.Recordset
        Dim i As Integer
        Dim j As Integer

        IndirizzoDbSql = ""
        Leggi_IndirizzoMdf()


        If IsNt(Nome_IndirizzoMdf) = False Then

            Stringa = Nome_IndirizzoMdf
            ' j ends at the last backslash: for C:\dati\archivio.mdf it is 8, giving C:\dati\.
            ' With no backslash, j stays 0 and the result is empty.
            For i = 1 To Len(Stringa)
                If Mid(Stringa, i, 1) = "\" Then
                    j = i
                End If
            Next i
            IndirizzoDbSql = Mid(Stringa, 1, j)
            Exit Function
        End If


        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then Stringa = Stringa & Nome_UID
        Stringa = Stringa & ";PWD="

        If IsNt(Nome_PWD) = False Then Stringa = Stringa & Nome_PWD
        Stringa = Stringa & ";"

        Cn_db.Open(Stringa)

        ' Only the Filename of the first row, the lowest dbid, is used.
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases order by dbid asc", Cn_db, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockPessimistic)

        If Not RcdSql.EOF Then Stringa = RcdSql.Fields("Filename").Value

        RcdSql.Close()

        ' An empty Filename is reported with a message box and gives an empty result.
        If Len(Stringa) < 1 Then
            MsgBox("Errore sql")
            IndirizzoDbSql = ""
        Else

            For i = 1 To Len(Stringa)
                If Mid(Stringa, i, 1) = "\" Then
                    j = i
                End If
            Next i
            IndirizzoDbSql = Mid(Stringa, 1, j)
        End If

        Cn_db.Close()

        Exit Function
errore:
        IndirizzoDbSql = ""

    End Function
    ''' <summary>
    ''' Returns True when sysdatabases holds a database with the given name. Any error, including a
    ''' failed connection, returns False after closing whatever is still open.
    ''' </summary>
    Public Function VerificaAttachDB(ByRef nome As String, ByRef Indirizzo As String, ByRef NomeFile As String) As Boolean
        On Error GoTo errore

        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then Stringa = Stringa & Nome_UID
        Stringa = Stringa & ";PWD="

        If IsNt(Nome_PWD) = False Then Stringa = Stringa & Nome_PWD
        Stringa = Stringa & ";"

        Cn_Db.Open(Stringa)
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE name = N'" & TestoSql(nome) & "' ", Cn_Db, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not RcdSql.EOF Then
            VerificaAttachDB = True
        Else
            VerificaAttachDB = False
        End If

        RcdSql.Close()
        Cn_Db.Close()
        Exit Function
errore:
        VerificaAttachDB = False
        If RcdSql.State <> ADODB.ObjectStateEnum.adStateClosed Then RcdSql.Close()
        If Cn_Db.State <> ADODB.ObjectStateEnum.adStateClosed Then Cn_Db.Close()
    End Function
    ''' <summary>
    ''' Returns True when a database's registered Filename matches Indirizzo. With no error handler,
    ''' a connection or query failure is raised to the caller.
    ''' </summary>
    Public Function VerificaFileDB(ByRef nome As String, ByRef Indirizzo As String, ByRef NomeFile As String) As Boolean


        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then Stringa = Stringa & Nome_UID
        Stringa = Stringa & ";PWD="

        If IsNt(Nome_PWD) = False Then Stringa = Stringa & Nome_PWD
        Stringa = Stringa & ";"

        Cn_Db.Open(Stringa)
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE Filename ='" & TestoSql(Indirizzo) & "' ", Cn_Db, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not RcdSql.EOF Then
            VerificaFileDB = True
        Else
            VerificaFileDB = False
        End If

        RcdSql.Close()
        Cn_Db.Close()

        Exit Function

    End Function
    ''' <summary>
    ''' Stores in ss the data file path registered for database nome. ss is left unchanged when
    ''' there is no such database or when any step fails, because errors are skipped.
    ''' </summary>
    Public Sub CancellaLog(ByRef nome As String, ByRef ss As String)

        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then Stringa = Stringa & Nome_UID
        Stringa = Stringa & ";PWD="

        If IsNt(Nome_PWD) = False Then Stringa = Stringa & Nome_PWD
        Stringa = Stringa & ";"

        On Error Resume Next
        ' Passing the connection string makes ADO open its own connection for the recordset; Cn_Db
        ' is closed afterwards under the same error suppression.
        RcdSql.Open("SELECT * FROM master.dbo.sysdatabases WHERE name = N'" & TestoSql(nome) & "' ", Stringa, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        If Not RcdSql.EOF Then ss = RcdSql.Fields("Filename").Value
        RcdSql.Close()
        Cn_Db.Close()

    End Sub


    ''' <summary>
    ''' Deletes any leftover C:\temporaneo_data.mdf and nome.ldf in the data folder, creates
    ''' database nome on that mdf, and then sets a fixed list of sp_dboption options. Returns True
    ''' only if every step succeeds; otherwise the connection is closed and the default False is
    ''' returned.
    ''' </summary>
    Public Function CreaDbToAttach(ByRef nome As String) As Boolean
        Dim CreaDb As Boolean

        CreaDb = False
        On Error GoTo errore


        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then Stringa = Stringa & Nome_UID
        Stringa = Stringa & ";PWD="

        If IsNt(Nome_PWD) = False Then Stringa = Stringa & Nome_PWD
        Stringa = Stringa & ";"

        Cn_Db.Open(Stringa)

        If Dir("C:\temporaneo_data.mdf", vbNormal) <> "" Then Kill("C:\temporaneo_data.mdf")
        Dim NomeLdf As String
        ' IndirizzoDbSql uses its own connection, so calling it here leaves the open Cn_Db
        ' untouched.
        NomeLdf = IndirizzoDbSql() & nome & ".ldf"
        If Dir(NomeLdf, vbNormal) <> "" Then Kill(NomeLdf)

        ' TestoSql doubles quotes inside N'...' literals and NomeSql doubles closing brackets, so
        ' a]b becomes [a]]b].
        sql = "CREATE DATABASE [" & NomeSql(nome) & "]  ON (NAME = N'" & TestoSql(nome) & "', FILENAME = N'C:\temporaneo_data.mdf' ,  FILEGROWTH = 10%) "
        Cn_Db.Execute(sql)
        sql = "ALTER DATABASE [" & NomeSql(nome) & "]  ON (NAME = N'" & TestoSql(nome) & "_dat', FILENAME = N'C:\temporaneo_data.mdf' ,  FILEGROWTH = 10%) "
        ' The options run in order, and the first failing call jumps to errore; the database stays
        ' created with only the earlier options set.
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'autoclose', N'true'")

        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'bulkcopy', N'true'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'trunc. log', N'true'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'torn page detection', N'true'")

        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'read only', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'dbo use', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'single', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'autoshrink', N'true'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'ANSI null default', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'recursive triggers', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'ANSI nulls', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'concat null yields null', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'cursor close on commit', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'default to local cursor', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'quoted identifier', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'ANSI warnings', N'false'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'auto create statistics', N'true'")
        Cn_Db.Execute(" sp_dboption N'" & TestoSql(nome) & "', N'auto update statistics', N'true'")
        Cn_Db.Close()
        CreaDbToAttach = True
        Exit Function
errore:
        If Cn_Db.State <> ADODB.ObjectStateEnum.adStateClosed Then Cn_Db.Close()
        Exit Function
    End Function
    ''' <summary>
    ''' Drops database nome and recreates it, with its data file at C:\temporaneo.mdf and a 2 MB log
    ''' file nome.Ldf in the data folder. Old files at both paths are deleted first. Returns True on
    ''' success and False after any error.
    ''' </summary>
    Public Function AlterDbToAttach(ByRef IndirizzoDb As String, ByRef nome As String) As Boolean
        Dim CreaDb As Boolean
        Dim valore As Long
        Dim ss As String

        CreaDb = False
        On Error GoTo errore
        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_UID) = False Then Stringa = Stringa & Nome_UID
        Stringa = Stringa & ";PWD="

        If IsNt(Nome_PWD) = False Then Stringa = Stringa & Nome_PWD
        Stringa = Stringa & ";"


        Cn_Db.Open(Stringa)

        If Dir("C:\temporaneo.mdf", vbNormal) <> "" Then Kill("C:\temporaneo.mdf")
        ss = LCase(IndirizzoDb)
        ss = IndirizzoDbSql() & nome & ".Ldf"
        If Dir(ss, vbNormal) <> "" Then Kill(ss)


        ' Errors are ignored only for the drop, which fails when the database does not exist;
        ' normal handling resumes before the create.
        On Error Resume Next
        sql = "drop DATABASE [" & NomeSql(nome) & "]  "
        Cn_Db.Execute(sql)
        On Error GoTo errore
        ' The log path comes from ss: with folder C:\dati\ and name Ditta it is C:\dati\Ditta.Ldf.
        sql = "CREATE DATABASE [" & NomeSql(nome) & "]  ON (NAME = N'" & TestoSql(nome) & "', FILENAME = N'C:\temporaneo.mdf' ,  FILEGROWTH = 10%) LOG ON (NAME = N'" & TestoSql(nome) & "_log', FILENAME = N'" & TestoSql(ss) & "' , SIZE = 2, FILEGROWTH = 10%)"
        Cn_Db.Execute(sql)
        Cn_Db.Close()

        AlterDbToAttach = True

        Exit Function
errore:
        AlterDbToAttach = False

        If Cn_Db.State <> ADODB.ObjectStateEnum.adStateClosed Then Cn_Db.Close()

    End Function

    ''' <summary>
    ''' Doubles each single quote, so l'anno becomes l''anno inside a literal.
    ''' </summary>
    Private Function TestoSql(ByVal valore As String) As String
        TestoSql = Replace(valore, "'", "''")
    End Function

    Private Function NomeSql(ByVal valore As String) As String
        NomeSql = Replace(valore, "]", "]]")
    End Function

    Private RcdSql As New ADODB.Recordset
    Private Cn_Db As New ADODB.Connection
End Module
