' Looks up where SQL Server keeps a database's files and sets up two working databases on the
' local server. F_NomeIndirizzoMdf, IndirizzoDbSqlLocale and F_NomeFisicoDb each open an ADODB
' connection from ApriDbSede settings and read the Filename column of master.dbo.sysdatabases.
' They return that path whole, only its folder, or only the bare file name without extension. The
' last two use ApriDbSede.Stringa as shared scratch space, and queries are assembled in the shared
' VariabiliComuni.sql. CreaDBTemp creates CoGeDatiTemp and CoGeDatiAzienda when absent, sets their
' options, then creates two link tables inside CoGeDatiAzienda through cn_temp.
Option Strict Off
Option Explicit On


Module CreaDataBaseTemp
    ''' <summary>
    ''' Holds the last physical file path found by F_NomeIndirizzoMdf; it is written only when the
    ''' lookup returns a row, so a failed lookup leaves the previous value in place.
    ''' </summary>
    Public NomeIndirizzoMdf As String
    Public Function F_NomeIndirizzoMdf() As String
        Dim p1 As ADODB.Connection
        Dim c1 As ADODB.Recordset
        Dim Ritorno As String
        p1 = New ADODB.Connection
        c1 = New ADODB.Recordset
        Ritorno = ""
        ' The lookup runs only when IsNothing.IsNt returns False for ApriDbSede.Nome_Db; otherwise
        ' the function returns an empty string without contacting the server.
        If Not IsNothing.IsNt(ApriDbSede.Nome_Db) Then
            With c1
                Dim cnSql As String

                ' The connection string is assembled here from the server, user and password
                ' fields rather than taken from a prebuilt string, so this lookup targets the
                ' server in ApriDbSede.Nome_Server.
                cnSql = "Driver=SQL Server;Server=" & ApriDbSede.Nome_Server & ";"
                cnSql = cnSql & "ID utente=" & ApriDbSede.Nome_UID & ";"
                cnSql = cnSql & "Password=" & ApriDbSede.Nome_PWD & ";"
                VariabiliComuni.sql = "SELECT * FROM master.dbo.sysdatabases "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
                ' Single quotes in the name are doubled, so a name such as a'b becomes 'a''b'
                ' inside the literal and is matched exactly.
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " name = '" & Replace(ApriDbSede.Nome_Db, "'", "''") & "'"
                p1.Open(cnSql)
                .Open(VariabiliComuni.sql, p1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' Only the first returned row is read; with no match Ritorno stays empty and the
                ' function returns "".
                If Not .EOF Then
                    Ritorno = .Fields.Item("Filename").Value
                    NomeIndirizzoMdf = Ritorno
                End If
                .Close()
                p1.Close()

            End With
        End If


        F_NomeIndirizzoMdf = Ritorno
    End Function
    ''' <summary>
    ''' Rows come ordered by dbid descending, so the path read is the data file of the database with
    ''' the highest dbid on the local server, and the function returns its folder with the trailing
    ''' backslash.
    ''' </summary>
    Public Function IndirizzoDbSqlLocale() As String
        Dim p As Double
        Dim NomePos As Double

        Dim c1 As ADODB.Connection
        Dim k1 As ADODB.Recordset
        Dim ritorno As String
        ritorno = ""
        ' Stringa is cleared first so the length test below cannot pick up a path left by an
        ' earlier call.
        ApriDbSede.Stringa = ""
        ' With errore doing Resume Next, any failing statement is skipped and execution continues
        ' with the following one, so the function still returns whatever ritorno holds at that
        ' point.
        On Error GoTo errore
        c1 = New ADODB.Connection
        k1 = New ADODB.Recordset
        c1.Open(ApriDbSede.ConnServerLocale)
        k1.Open("SELECT * FROM master.dbo.sysdatabases order by dbid desc", c1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If Not k1.EOF Then
            ApriDbSede.Stringa = k1.Fields.Item("Filename").Value
        End If
        k1.Close()
        ' An empty result shows a message box and returns an empty string without scanning.
        If Len(ApriDbSede.Stringa) < 1 Then
            MsgBox("Errore sql")
            ritorno = ""
            GoTo fine
        End If
        ' The scan keeps the position of the last backslash: for "D:\Data\x.mdf" NomePos ends at 8
        ' and the function returns "D:\Data\".
        For p = 1 To Len(ApriDbSede.Stringa)
            If Mid(ApriDbSede.Stringa, p, 1) = "\" Then
                NomePos = p
            End If
        Next
        ritorno = Mid(ApriDbSede.Stringa, 1, NomePos)
fine:
        c1.Close()
        IndirizzoDbSqlLocale = ritorno
        Exit Function
errore:
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the data file name, without folder and extension, of the database matching nome on
    ''' ApriDbSede.ConnServer. The name goes through LIKE, so % and _ in nome act as wildcards and
    ''' the first matching row is used; quotes are doubled before insertion.
    ''' </summary>
    Public Function F_NomeFisicoDb(ByRef nome As String) As String
        Dim p As Double
        Dim NomePos As Double

        Dim c1 As ADODB.Connection
        Dim k1 As ADODB.Recordset
        Dim ritorno As String
        On Error GoTo errore
        c1 = New ADODB.Connection
        k1 = New ADODB.Recordset
        ritorno = ""
        ApriDbSede.Stringa = ""
        c1.Open(ApriDbSede.ConnServer)
        k1.Open("SELECT * FROM master.dbo.sysdatabases where name like '" & Replace(nome, "'", "''") & "'", c1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If Not k1.EOF Then
            ApriDbSede.Stringa = k1.Fields.Item("Filename").Value
        End If
        k1.Close()
        If Len(ApriDbSede.Stringa) < 1 Then
            MsgBox("Errore sql")
            GoTo fine
        End If
        For p = 1 To Len(ApriDbSede.Stringa)
            If Mid(ApriDbSede.Stringa, p, 1) = "\" Then
                NomePos = p
            End If
        Next
        ' The text after the last backslash is kept and its last four characters dropped:
        ' "D:\Data\x.mdf" gives NomePos 8, then "x.mdf", then "x". A path with no backslash leaves
        ' NomePos at 0 and keeps the whole string before trimming.
        ritorno = Right(ApriDbSede.Stringa, Len(ApriDbSede.Stringa) - NomePos)
        ritorno = Left(ritorno, Len(ritorno) - 4)
fine:
        c1.Close()
        F_NomeFisicoDb = ritorno
        Exit Function
errore:
        Resume Next

    End Function
    ''' <summary>
    ''' Creates CoGeDatiTemp and CoGeDatiAzienda on the local server when they do not exist, applies
    ''' the same sp_dboption settings to both on every call, then creates link_programma and
    ''' link_programmaTerminale in CoGeDatiAzienda.
    ''' </summary>
    Sub CreaDBTemp()
        'Se non esiste creo il db di primo accesso
        On Error Resume Next
        ' The open runs under Resume Next so a failure does not stop the routine; from here on the
        ' errore handler also resumes at the next statement, so every later command is still
        ' attempted.
        cn_temp.Open(ApriDbSede.ConnServerLocale)
        Dim Indirizzo As String
        Indirizzo = "C:\coge\sedi"
        On Error GoTo errore
        ' IF NOT EXISTS lets a repeated call skip the create, while the option calls below are
        ' reapplied either way.
        EseguiSqlCommTmp("IF not EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'CoGeDatiTemp') " & _
                         " CREATE DATABASE [CoGeDatiTemp] " & _
                        " ON (NAME = N'CoGeDatiTemp_dat', FILENAME = N'" & Indirizzo & "CoGeDatiTemp.mdf' , " & _
                        " FILEGROWTH = 10%) LOG ON (NAME = N'CoGeDatiTemp_log', FILENAME = N'" & Indirizzo & "CoGeDatiTemp.ldf' , SIZE = 2, FILEGROWTH = 10%)" & _
                        " COLLATE Latin1_General_CI_AS")
        ' The option list is repeated for each database in the same order; a setting changed in
        ' one block must be changed in the other to keep the two databases alike.
        EseguiSqlCommTmp("  sp_dboption N'CoGeDatiTemp', N'autoclose', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'bulkcopy', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'trunc. log', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'torn page detection', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'read only', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'dbo use', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'single', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'autoshrink', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'ANSI null default', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'recursive triggers', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'ANSI nulls', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'concat null yields null', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'cursor close on commit', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'default to local cursor', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'quoted identifier', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'ANSI warnings', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'auto create statistics', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiTemp', N'auto update statistics', N'true'")

        EseguiSqlCommTmp("IF not EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'CoGeDatiAzienda') " & _
                         " CREATE DATABASE [CoGeDatiAzienda] " & _
                        " ON (NAME = N'CoGeDatiAzienda_dat', FILENAME = N'" & Indirizzo & "CoGeDatiAzienda.mdf' , " & _
                        " FILEGROWTH = 10%) LOG ON (NAME = N'CoGeDatiAzienda_log', FILENAME = N'" & Indirizzo & "CoGeDatiAzienda.ldf' , SIZE = 2, FILEGROWTH = 10%)" & _
                        " COLLATE Latin1_General_CI_AS")
        EseguiSqlCommTmp("  sp_dboption N'CoGeDatiAzienda', N'autoclose', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'bulkcopy', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'trunc. log', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'torn page detection', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'read only', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'dbo use', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'single', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'autoshrink', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'ANSI null default', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'recursive triggers', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'ANSI nulls', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'concat null yields null', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'cursor close on commit', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'default to local cursor', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'quoted identifier', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'ANSI warnings', N'false'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'auto create statistics', N'true'")
        EseguiSqlCommTmp(" sp_dboption N'CoGeDatiAzienda', N'auto update statistics', N'true'")
        ' The database keyword is appended directly to ConnServerLocale, so that string must end
        ' with a separator; the reopened connection makes the tables below land in
        ' CoGeDatiAzienda.
        cn_temp.Close()
        cn_temp.Open(ApriDbSede.ConnServerLocale & "DATABase=cogedatiazienda")

        ' The statement is built in the shared VariabiliComuni.sql, overwriting whatever other
        ' code left there.
        VariabiliComuni.sql = "CREATE TABLE [link_programma] ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [id] [int] IDENTITY (1, 1) NOT NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [NomeAzienda] [varchar] (255)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [Stringa_connessione_sql] [nvarchar] (255)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [npw_access] [nvarchar] (255)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [npw_sql] [nvarchar] (255)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [wzzip] [nvarchar] (255)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [wzunzip] [nvarchar] (50)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [Nserver] [nvarchar] (250)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [dbname] [nvarchar] (50)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [nRoot] [nvarchar] (50)   NULL ,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [Npassw] [nvarchar] (50)   NULL,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [ultimo] bit not null default '0' , [nometerminale] [nvarchar] (255)  NULL,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [IndirizzoMdf] nvarchar(250) Null,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  [IndirizzoLdf] nvarchar(250) Null"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ") "


        ' CREATE TABLE has no existence check; on a later call the table already exists, the
        ' statement fails and the handler's Resume Next moves on.
        EseguiSqlCommTmp(VariabiliComuni.sql)

        'CREO LA SECONDA TABELLA DEL COLLEGAMENTO CON IL PROGRAMMA

        VariabiliComuni.sql = "create table link_programmaTerminale "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (idAutonumber int NOT NULL IDENTITY (1, 1),"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Nometerminale nvarchar(255) null,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ultimo int not null default 0)"
        ' Same as the first table: on a repeat call this create fails and execution continues to
        ' closing the connection.
        EseguiSqlCommTmp(VariabiliComuni.sql)
        cn_temp.Close()
        Exit Sub
errore:
        Resume Next
    End Sub
End Module
