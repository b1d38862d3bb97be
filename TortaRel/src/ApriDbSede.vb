' Decides which company database this terminal works on and opens the shared connections to it.
' Connection strings are read from text files into module fields by Leggi_Server and
' Leggi_ServerLocal. Apri_Sede then uses the cogedatiazienda catalog, where link_programma lists
' the company databases and link_programmaTerminale keeps each terminal's last choice in Ultimo,
' to pick a database, record the choice and open cn on it. Other routines open the temporary
' database CoGeDatiTemp on cn_temp, read the SQL Server version, and stage RESTORE output of a
' backup file in tables so the F_Origine functions can read its logical file names.
Imports System.IO

Module ApriDbSede

    Public StringaVersione As String = ""
    Public Errore As Boolean
    Public Nome_Azienda As String
    Public ConnServer As String
    Public ConnServerLocale As String
    Public ConnTempServerRemoto As String
    Public NomeUserNpw As String
    Public Nome_Server As String
    Public Nome_Db As String
    Public Nome_IndirizzoMdf As String = ""
    Public Nome_IndirizzoLdf As String = ""
    Public Nome_UID As String
    Public Nome_PWD As String
    Public NomePc As String
    Public NomeLink As String
    Public Nuovo_db As String
    Public Id_Azienda As Double = 0
    Public S_C_Temp As String
    Public C_sede_Sql As Double
    Public Stringa As String
    Public C_Stringa_sql As String
    Public S_C_sql_ContatorePd As String
    Public S_C_sql As String
    Public S_C_locale As String
    Public S_C_locale_temp As String
    Public S_C_licenza As String
    Public Sconnect As String
    Public Id_DataBase As Double
    Public NomeFisicoLoco As String
    Public NomeOrigineLoco As String
    Public S_C_Azienda As String
    Public Id_nomePcServer As String
    Public Id_TassoUsd As Boolean
    Public objStreamReader As StreamReader
    Public objStreamWriter As StreamWriter
    Public VerSql As String
    Public VerSqlTmp As String
    Public Nome_ServerLocal As String

    Function F_Versione() As String
        Dim Numero As String = My.Application.Info.Version.ToString

        StringaVersione = My.Application.Info.ProductName
        StringaVersione = StringaVersione & " - Ver.Nr. "

        StringaVersione = StringaVersione & Numero
        Return StringaVersione

    End Function
    Public Function F_SqlVersion() As String

        VerSql = "2008"
        If IsNothing.IsNt(ConnTempServerRemoto) Then
            F_SqlVersion = "2008"
            Exit Function
        End If
        F_SqlVersion = "2008"
        Dim strsql As String
        Dim rsMaster As ADODB.Recordset = New ADODB.Recordset
        Dim cn As New ADODB.Connection
        cn.Open(ConnTempServerRemoto)

        strsql = "SELECT TOP 1000 [name]"
        strsql = strsql & " ,[dbid]"
        strsql = strsql & " ,[sid]"
        strsql = strsql & " ,[mode]"
        strsql = strsql & " ,[status]"
        strsql = strsql & " ,[status2]"
        strsql = strsql & " ,[crdate]"
        strsql = strsql & " ,[reserved]"
        strsql = strsql & " ,[category]"
        strsql = strsql & " ,[cmptlevel]"
        strsql = strsql & " ,[filename]"
        strsql = strsql & " ,[version]"
        strsql = strsql & " From [master].[sys].[sysdatabases]"
        strsql = strsql & " where [name] like 'Master'"
        strsql = "select  left(cast(serverproperty('productversion') as varchar), 5)"

        strsql = "SELECT @@VERSION"
        ' Only the last assigned query runs. The arguments 3 and 2 are adOpenStatic and
        ' adLockPessimistic. No error handler is active yet, so a failed connection or query
        ' raises to the caller.
        rsMaster.Open(strsql, cn, 3, 2)
        Dim Ritorno As String = ""
        If Not rsMaster.EOF Then
            Ritorno = rsMaster(0).Value
        End If

        rsMaster.Close()
        cn.Close()

        ' Errors in the string trimming below are skipped.
        On Error Resume Next

        Ritorno = Replace(Ritorno, "Microsoft SQL Server ", "")
        Ritorno = Left(Ritorno, 4)
        F_SqlVersion = Ritorno

    End Function
    ''' <summary>
    ''' Same version read as F_SqlVersion, made against ConnServerLocale, with VerSqlTmp set to
    ''' "2008".
    ''' </summary>
    Public Function F_SqlVersionTmp() As String

        VerSqlTmp = "2008"
        If IsNothing.IsNt(ConnServerLocale) Then
            F_SqlVersionTmp = "2008"
            Exit Function
        End If
        F_SqlVersionTmp = "2008"
        Dim strsql As String
        Dim rsMaster As ADODB.Recordset = New ADODB.Recordset
        Dim cn As New ADODB.Connection
        cn.Open(ConnServerLocale)

        strsql = "SELECT TOP 1000 [name]"
        strsql = strsql & " ,[dbid]"
        strsql = strsql & " ,[sid]"
        strsql = strsql & " ,[mode]"
        strsql = strsql & " ,[status]"
        strsql = strsql & " ,[status2]"
        strsql = strsql & " ,[crdate]"
        strsql = strsql & " ,[reserved]"
        strsql = strsql & " ,[category]"
        strsql = strsql & " ,[cmptlevel]"
        strsql = strsql & " ,[filename]"
        strsql = strsql & " ,[version]"
        strsql = strsql & " From [master].[sys].[sysdatabases]"
        strsql = strsql & " where [name] like 'Master'"
        strsql = "select  left(cast(serverproperty('productversion') as varchar), 5)"

        strsql = "SELECT @@VERSION"
        rsMaster.Open(strsql, cn, 3, 2)
        Dim Ritorno As String = ""
        If Not rsMaster.EOF Then
            Ritorno = rsMaster(0).Value
        End If

        rsMaster.Close()
        cn.Close()

        On Error Resume Next

        Ritorno = Replace(Ritorno, "Microsoft SQL Server ", "")
        Ritorno = Left(Ritorno, 4)
        F_SqlVersionTmp = Ritorno

    End Function
    ''' <summary>
    ''' Reads the local server connection string, the file About_Load writes when it is missing,
    ''' plus the local server name. Errors are skipped, so a missing file does not stop the caller.
    ''' </summary>
    Public Function Leggi_ServerLocal() As String
        On Error Resume Next

        Dim connes As String


        connes = LetturaTesto("C:\coge\IndirizzoServerLocal.txt")

        Leggi_ServerLocal = connes

        Nome_ServerLocal = LetturaTesto("C:\coge\NomeServerLocal.txt")
        ConnServerLocale = connes

    End Function
    ''' <summary>
    ''' The same string becomes both ConnServer and ConnTempServerRemoto. Callers append
    ''' "DATABase=..." straight onto it, so the file's string must end with a ";" for the result to
    ''' parse.
    ''' </summary>
    Public Function Leggi_Server() As String
        On Error Resume Next

        Dim connes As String
        connes = LetturaTesto("C:\Coge\IndirizzoServer.txt")


        Leggi_Server = connes
        ConnTempServerRemoto = connes

        ConnServer = connes

        Nome_Server = LetturaTesto("C:\Coge\NomeServer.txt")

    End Function

    ''' <summary>
    ''' Opens a trusted connection to CoGeDatiTemp on Nome_ServerLocal and copies the first sede
    ''' row's id and city into the ByRef parameters. It returns False when the table is empty, and
    ''' on any error after showing the message at L0.
    ''' </summary>
    Public Function Carica_SCTemp(ByRef C_Sede As Integer, ByRef NomeSede As String) As Boolean
        On Error GoTo L0
        Carica_SCTemp = True
        S_C_Temp = "Driver=SQL Server;Server=" & Nome_ServerLocal & ";"
        S_C_Temp = S_C_Temp & "UID=;"
        S_C_Temp = S_C_Temp & "PWD=;"
        S_C_Temp = S_C_Temp & "Trusted_Connection=yes;"
        S_C_Temp = S_C_Temp & "database=CoGeDatiTemp"

        ' cn_temp may not be open yet, so only this Close ignores errors; the handler is restored
        ' before the real Open.
        On Error Resume Next
        cn_temp.Close()
        On Error GoTo L0
        ' Open Connection.
        cn_temp.Open(S_C_Temp)

        ' The query has no ORDER BY, so "first row" is whatever order the server returns.
        rrcd0.Open("select idsede,città from sede  ", cn_temp, 3, 2)
        If Not rrcd0.EOF Then
            C_Sede = rrcd0("idsede").Value
            NomeSede = rrcd0("città").Value
        Else
            Carica_SCTemp = False
        End If
        rrcd0.Close()
        cn_temp.Close()

        Exit Function
L0:
        MsgBox("Pay attention, please selected DataBase does not match !!!" & vbCrLf & S_C_Temp & vbCrLf & S_C_sql)
        Carica_SCTemp = False
    End Function
    ''' <summary>
    ''' Leaves cn_temp open on CoGeDatiTemp through ConnServerLocale. First it opens the bare server
    ''' string only to prove the engine answers; a failure there goes to L2 and returns False. If
    ''' the database itself cannot be opened, CreaDBTemp is called and Resume L0 repeats the whole
    ''' sequence.
    ''' </summary>
    Public Function Apri_SCTemp() As Boolean
        On Error GoTo L2
        Apri_SCTemp = True
        On Error Resume Next
        cn_temp.Close()
L0:

        ' Reset on every pass, so the retry after CreaDBTemp does not append "database=" twice.
        S_C_Temp = ConnServerLocale

        On Error GoTo L2
        ' Open Connection.
        cn_temp.Open(S_C_Temp)

        cn_temp.Close()
        ' Like the other builders, this needs ConnServerLocale to end with ";".
        S_C_Temp = S_C_Temp & "database=CoGeDatiTemp"


        On Error GoTo L1
        cn_temp.Open(S_C_Temp)
        Exit Function
L1:

        On Error GoTo L2

        ' An error inside CreaDBTemp goes to L2 and ends with False.
        Call CreaDBTemp()
        Resume L0
L2:
        MsgBox("Wrong DataBase engine. It is not possible open Npw!")
        Apri_SCTemp = False
    End Function

    ''' <summary>
    ''' Returns the company id to use and sets C_sede_Sql. When IsNt holds for C_Sede, the
    ''' terminal's Ultimo is taken, or else the lowest link_programma id. The id is then checked
    ''' against link_programma, and if it is absent C_sede_Sql falls back to the lowest existing id,
    ''' or 0 when there is none.
    ''' </summary>
    Public Function Azienda_Aperta(ByRef C_Sede As Integer) As Integer
        On Error GoTo L0

        C_sede_Sql = C_Sede
        Dim rs As New ADODB.Recordset

        Stringa = NomePc
        ' This replaces the L0 handler, so from here errors are skipped silently.
        On Error Resume Next
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")

        ' Rows with no terminal name are removed first so they cannot match the lookup below.
        cn_Aziende.Execute("delete from link_programmaTerminale where nometerminale is null")

        On Error Resume Next
        If IsNothing.IsNt(C_Sede) Then
            sql = "Select * from link_programmaterminale "
            sql = sql & " where  "

            Stringa = NomePc
            Stringa = Controlla_Likestringa(Stringa)
            sql = sql & vbCrLf & " nometerminale like '" & Stringa & "'"


            rs.Open(sql, cn_Aziende, 3, 2)
            If rs.EOF Then
                rs.Close()
                rs.Open("Select * from link_programma  order by id", cn_Aziende, 3, 2)
                If rs.EOF = False Then
                    C_Sede = rs("id").Value
                Else
                    ' Without any company database in link_programma the program ends.
                    MsgBox("Nessun Database caricato!!!")
                    rs.Close()
                    End
                End If
            Else
                ' A known terminal reuses the company it opened last.
                C_Sede = rs("Ultimo").Value
                C_sede_Sql = C_Sede
            End If
            rs.Close()


            sql = "Select * from link_programma "
            sql = sql & " where  "

            sql = sql & vbCrLf & " id = " & C_Sede
            rs.Open(sql, cn_Aziende, 3, 2)
            If rs.EOF = False Then
                C_sede_Sql = rs("id").Value

            Else
                ' The stored id no longer exists, so the lowest id is used instead.
                sql = "Select * from link_programma "
                sql = sql & " where 1 = 1 "

                sql = sql & " ORDER By Id"
                rs.Close()
                rs.Open(sql, cn_Aziende, 3, 2)
                If rs.EOF = False Then
                    C_sede_Sql = rs("id").Value
                Else
                    C_sede_Sql = 0
                End If
            End If
            rs.Close()
        Else

            sql = "Select * from link_programma "
            sql = sql & " where  "
            sql = sql & vbCrLf & " id = " & C_Sede
            rs.Open(sql, cn_Aziende, 3, 2)
            If rs.EOF = False Then
                C_sede_Sql = rs("id").Value
            Else
                sql = "Select * from link_programma "
                sql = sql & " where 1 = 1 "

                sql = sql & " ORDER By Id"
                rs.Close()
                rs.Open(sql, cn_Aziende, 3, 2)
                If rs.EOF = False Then
                    C_sede_Sql = rs("id").Value
                Else
                    C_sede_Sql = 0
                End If
            End If
            rs.Close()

        End If

        Azienda_Aperta = C_Sede
        C_sede_Sql = rs("id").Value
        cn_Aziende.Close()
        Exit Function
L0:
        MsgBox(Err.Description)

        Resume Next
    End Function
    ''' <summary>
    ''' Main entry for opening a company. It reads both connection files, and when IsNt holds for
    ''' C_Sede it resolves one through Azienda_Aperta. It records the id as the terminal's Ultimo,
    ''' inserting a row for a new terminal, and makes sure ConnAsync exists. Then it reads the
    ''' link_programma row for database name and credentials, builds S_C_locale and S_C_sql, and
    ''' leaves cn open on the company database.
    ''' </summary>
    Public Sub Apri_Sede(ByRef C_Sede As Integer)
        On Error GoTo L3
        C_sede_Sql = C_Sede

        On Error Resume Next
        ' Errors from the file reads are skipped here.
        Stringa = Leggi_Server()

        Stringa = Leggi_ServerLocal()

        On Error GoTo L0
        S_C_licenza = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\coge\cogedati\npw_licenza.mdb;"

        On Error GoTo L0
        Stringa = NomePc
        ' S_C_sql first points at the generic cogedati database until the company row is read
        ' below.
        If IsNothing.IsNt(C_Sede) Then
            S_C_sql = ConnServer & "DATABase=cogedati"

            cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")
            C_Sede = Azienda_Aperta(0)
            If IsNothing.IsNt(C_Sede) Then
                cn_Aziende.Close()
                MsgBox("Nessun DataBase caricato!")
                End
            End If
        End If

        On Error GoTo L0
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")
        sql = "Select * from link_programmaTerminale"
        sql = sql & " where  "
        ' When NomeUserNpw is set it replaces NomePc, so the terminal row is keyed by that name
        ' instead of the machine name.
        If IsNothing.IsNt(NomeUserNpw) = False Then
            NomePc = NomeUserNpw
            UserName = NomeUserNpw

        End If
        Stringa = NomePc

        Stringa = Controlla_Likestringa(Stringa)
        sql = sql & vbCrLf & " Nometerminale like '" & Stringa & "'"

        rrcd1.Open(sql, cn_Aziende, 3, 2)
        With rrcd1
            ' New terminal: Ultimo becomes C_Sede, or the id from MinDb when IsNt holds for
            ' C_Sede.
            If .EOF Then
                .AddNew()
                Stringa = NomePc
                .Fields("nometerminale").Value = NomePc
                If IsNothing.IsNt(C_Sede) = False Then
                    .Fields("Ultimo").Value = C_Sede
                    C_sede_Sql = C_Sede
                Else
                    ' MinDb closes and reopens cn_Aziende, leaving it open on cogedatiazienda for
                    ' the statements that follow.
                    .Fields("Ultimo").Value = MinDb()
                End If

                .Update()

            Else
                .Fields("Ultimo").Value = C_Sede
                .Update()
            End If
            .Close()

        End With

        ' The recordset edit above changes only the current row; this UPDATE sets Ultimo on every
        ' terminal row the LIKE pattern matches.
        sql = "update link_programmaTerminale set ultimo = " & C_Sede
        sql = sql & " where  "
        Stringa = Controlla_Likestringa(NomePc)
        sql = sql & vbCrLf & " nometerminale like '" & Stringa & "'"


        cn_Aziende.Execute(sql)

        ' Runs before the company row is read, so the ConnAsync entry depends only on Nome_Server.
        ControllaTxtConnAsync()

        sql = "Select * from link_programma "
        sql = sql & " where  "
        sql = sql & vbCrLf & " id = " & C_Sede
        rrcd1.Open(sql, cn_Aziende, 3, 2)
        ' Both DBname and NomeAzienda must be present, otherwise the program ends.
        If IsNothing.IsNt(rrcd1("DBname").Value) = False And IsNothing.IsNt(rrcd1("NomeAzienda").Value) = False Then
            Nome_Azienda = rrcd1("NomeAzienda").Value

            Nome_Db = rrcd1("DBname").Value
            If IsNothing.IsNt(rrcd1("nRoot").Value) = False Then
                Nome_UID = rrcd1("nRoot").Value
            End If
            If IsNothing.IsNt(rrcd1("nPassw").Value) = False Then
                Nome_PWD = rrcd1("nPassw").Value
            End If
            Stringa = Controlla_Likestringa(NomePcOri)
            sql = "update link_programmaTerminale set ultimo = " & C_Sede
            sql = sql & " where  "
            Stringa = Controlla_Likestringa(NomePc)
            sql = sql & vbCrLf & " nometerminale like '" & Stringa & "'"


            cn_Aziende.Execute(sql)
            C_sede_Sql = rrcd1("id").Value

            Stringa = NomePc
            ' The local file lives in NomeFolderTemp under the npw_sql name. The default
            ' "npw_locale_sql.mdb" applies only to NomeDataBaseDati, not to Percorso_db or
            ' S_C_locale.
            S_C_locale = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & NomeFolderTemp & "\" & rrcd1.Fields("npw_sql").Value & ";"
            S_C_sql = ConnServer & "DATABase=" & Nome_Db & ";"

            S_C_sql_ContatorePd = S_C_sql

            Percorso_db = NomeFolderTemp & "\" & rrcd1.Fields("npw_sql").Value
            NomeDataBaseDati = "" & rrcd1.Fields("npw_sql").Value
            If IsNothing.IsNt(NomeDataBaseDati) Then NomeDataBaseDati = "npw_locale_sql.mdb"

            ' cn is closed and reopened on the company database here, then closed and reopened
            ' again on the same S_C_sql below, so it ends open either way.
            On Error Resume Next
            rrcd1.Update()
            rrcd1.Close()
            cn.Close()
            cn.Open(S_C_sql)
        Else
            MsgBox("Errore nei nomi dei DataBase!!!!")
            End
        End If
        cn.Close()
        cn_Aziende.Close()
        S_C_sql = ConnServer & "DATABase=" & Nome_Db & ";"
        Stringa = C_Sede

        Database_in_sql = True
        S_C_sql_ContatorePd = S_C_sql
        cn.Open(S_C_sql)

        Stringa = C_Sede

        Exit Sub
' Errors after the handler at 873 show their message and continue with the next statement.
L0:
        MsgBox(Err.Description)

        Resume Next
' Only errors raised before the Resume Next at 868 reach L3.
L3:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Returns the link_programma id whose dbname equals the first server database named like
    ''' cogedati%, or 0 when there is none. The pattern also matches names such as cogedatiazienda,
    ''' and only the first row returned is used. Errors are skipped.
    ''' </summary>
    Private Function MinDb() As Integer
        On Error GoTo L0
        Dim DbNameEsistenti As String = ""
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Dim Cn As New ADODB.Connection
        Cn.Open(ConnServer)
        rs.Open("SELECT * FROM master.dbo.sysdatabases where name like 'cogedati%'", Cn, 3, 2)
        If Not rs.EOF Then
            DbNameEsistenti = rs("name").Value
        End If
        rs.Close()
        Cn.Close()
        ' cn_Aziende is reopened so the lookup below and the caller's later statements use a fresh
        ' connection to the catalog.
        cn_Aziende.Close()
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")

        Dim rs1 As ADODB.Recordset = New ADODB.Recordset
        Dim rs2 As ADODB.Recordset = New ADODB.Recordset

        With rs1
            .Open("Select * from link_programma where  dbname='" & Replace(DbNameEsistenti, "'", "''") & "'", cn_Aziende, 3, 2)
            MinDb = 0
            If .EOF = False Then
                MinDb = .Fields("id").Value
            End If
            .Close()

        End With
        Exit Function

L0:
        Resume Next
    End Function
    ''' <summary>
    ''' True when a database named Nome_Db exists on the ConnServer server. There is no error
    ''' handler, so connection failures reach the caller.
    ''' </summary>
    Public Function Controlla_Esiste() As Boolean
        Dim rs0 As ADODB.Recordset = New ADODB.Recordset
        Dim Cn As New ADODB.Connection
        Controlla_Esiste = False

        Cn.Open(ConnServer)
        rs0.Open("SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & Replace(Nome_Db, "'", "''") & "'", Cn, 3, 2)
        If rs0.EOF = False Then Controlla_Esiste = True
        rs0.Close()
        Cn.Close()
    End Function

    '########################################################################
    Public Function Apri_ServerTemp(ConnTempServerRemoto As String) As Boolean
        ' Opens cn_temp on Cogedatitemp through the given connection string. It returns False with
        ' a message when that fails.
        On Error GoTo L2
        Apri_ServerTemp = True
        On Error Resume Next
        cn_temp.Close()
L0:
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
    ''' Same two-step open as Apri_SCTemp, but against ConnTempServerRemoto, and any failure ends
    ''' the program instead of creating the database.
    ''' </summary>
    Public Sub Apri_DbTempRemoto()
        If IsNothing.IsNt(ConnTempServerRemoto) Then Exit Sub

        On Error Resume Next
        ' The ?. skips Close when cn_temp is Nothing.
        cn_temp?.Close()

        S_C_Temp = ConnTempServerRemoto

        ' Open Connection.
        On Error GoTo L1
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
    ''' Logical name of the data file ('D') in the backup that Verify_Backup last staged in
    ''' fileListOnly on the remote temporary database; "" when there is none. Verify_Backup must
    ''' have run against that database first.
    ''' </summary>
    Public Function F_OrigineServerMdf() As String
        '############################################################
        F_OrigineServerMdf = ""


        Dim rs As New ADODB.Recordset

        Apri_ServerTemp(ConnTempServerRemoto)

        With rs
            .Open("select * from fileListOnly where type like 'D'", cn_temp, 3, 2)

            If .EOF = False Then
                F_OrigineServerMdf = .Fields("LogicalName").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Same as F_OrigineServerMdf for the log file ('L').
    ''' </summary>
    Public Function F_OrigineServerLdf() As String
        '############################################################
        F_OrigineServerLdf = ""

        Dim rs As New ADODB.Recordset

        Apri_ServerTemp(ConnTempServerRemoto)

        With rs
            .Open("select * from filelistonly where type like 'L'", cn_temp, 3, 2)

            If .EOF = False Then
                F_OrigineServerLdf = .Fields("LogicalName").Value
            End If

            .Close()
        End With
    End Function
    ''' <summary>
    ''' Stages RESTORE HEADERONLY and FILELISTONLY output of backup file NomeBak in the tables
    ''' HeaderListOnly and fileListOnly on cn_temp. The output is captured with INSERT ... EXEC of a
    ''' small procedure, and SQL Server requires the table's column count to match the result set.
    ''' That is why the column lists grow with VerSql. Any failure sets Errore and execution goes
    ''' on.
    ''' </summary>
    Public Sub Verify_Backup(ByRef NomoRipristino As String, ByRef NomeBak As String)
        Errore = False
        ' The drops may fail because the objects do not exist yet; those errors are ignored.
        On Error Resume Next
        sql = "drop table fileListOnly"
        cn_temp.Execute(sql)
        sql = "drop table HeaderListOnly"
        cn_temp.Execute(sql)
        sql = "drop procedure up_HDverifyBackup"
        cn_temp.Execute(sql)


        ' From here any error sets Errore and resumes, so a failed step can leave a staging table
        ' empty while the method still completes.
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
        ' 2016 and 2019 add four columns. 2022 adds three more after them. Any other VerSql,
        ' including the "2008" default, keeps the base list.
        If VerSql = "2016" Then
            sql = sql & " , containment varchar(255) NULL"
            sql = sql & " , KeyAlgorithm varchar(255) NULL"
            sql = sql & " , EncryptorThumbprint varchar(255) NULL"
            sql = sql & " , EncryptorType varchar(255) NULL"
        ElseIf VerSql = "2019" Then
            sql = sql & " , containment varchar(255) NULL"
            sql = sql & " , KeyAlgorithm varchar(255) NULL"
            sql = sql & " , EncryptorThumbprint varchar(255) NULL"
            sql = sql & " , EncryptorType varchar(255) NULL"

        ElseIf VerSql = "2022" Then
            sql = sql & " , containment varchar(255) NULL"
            sql = sql & " , KeyAlgorithm varchar(255) NULL"
            sql = sql & " , EncryptorThumbprint varchar(255) NULL"
            sql = sql & " , EncryptorType varchar(255) NULL"


            ' These three extra columns are added only for 2022.
            sql = sql & " , LastValidRestoreTime datetime NULL"
            sql = sql & " , TimeZone" & vbTab & "int NULL"
            sql = sql & " , CompressionAlgorithm varchar(255) NULL"

        End If

        sql = sql & "     )"
        On Error GoTo L0
        cn_temp.Execute(sql)

        'Verifica
        NomeBak = Replace(NomeBak, "Z:\", "C:\")
        ' Just above, a leading Z:\ in NomeBak was rewritten to C:\; NomeBak is ByRef, so the
        ' caller sees the changed path. Single quotes are doubled to keep the path one SQL
        ' literal.
        sql = " create procedure up_HDverifyBackup AS"
        sql = sql & " BEGIN"
        sql = sql & "     RESTORE HEADERONLY FROM DISK = '" & Replace(NomeBak, "'", "''") & "'"
        sql = sql & " End"
        cn_temp.Execute(sql)
        'EndCreate Procedure
        'Scrive nella tabella
        sql = "     INSERT HeaderListOnly " & " EXEC up_HdVerifyBackup"
        ' Fills HeaderListOnly with one row per backup set in the file.
        cn_temp.Execute(sql)
        ' Errors from dropping an older up_verifyBackup are ignored.
        On Error Resume Next
        sql = "drop procedure up_verifyBackup"
        cn_temp.Execute(sql)

        'Verifica
        sql = " create procedure up_verifyBackup AS"
        sql = sql & " BEGIN"
        sql = sql & "     RESTORE FILELISTONLY FROM DISK = '" & Replace(NomeBak, "'", "''") & "'"
        sql = sql & " End"
        'EndCreate Procedure
        On Error GoTo L0
        cn_temp.Execute(sql)

        ' The table is recreated on each call so its columns follow the current VerSql.
        sql = " IF OBJECT_ID('fileListOnly') IS NOT NULL DROP TABLE fileListOnly"
        cn_temp.Execute(sql)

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
        ' FILELISTONLY gains EncryptorType for 2016, 2019 and 2022, matching the server's extra
        ' output column.
        If VerSql = "2016" Then
            sql = sql & " , EncryptorType varchar(255) NULL"
        ElseIf VerSql = "2019" Then
            sql = sql & " , EncryptorType varchar(255) NULL"
        ElseIf VerSql = "2022" Then
            sql = sql & " , EncryptorType varchar(255) NULL"
        End If
        sql = sql & " )"

        cn_temp.Execute(sql)
        'Insert into table
        sql = "     INSERT fileListOnly"
        sql = sql & "     EXEC up_verifyBackup"

        'Torna a scrivere la tabella
        On Error GoTo L0
        ' Fills fileListOnly with one row per database file; Type 'D' is data and 'L' is log,
        ' which the F_Origine functions filter on.
        cn_temp.Execute(sql)

        Exit Sub
' Errore stays True for the rest of the call; Resume Next continues with the following statement.
L0:
        Errore = True
        Resume Next

    End Sub
    ''' <summary>
    ''' Returns the user id from ConnServer. Example: in "...;UID=sa;PWD=x;", Mid starts 5
    ''' characters after ";UID=" and runs to the next ";", giving "sa". An immediate ";" gives "".
    ''' </summary>
    Public Function Leggi_UID() As String
        Dim Puntatore As Integer
        Dim indice As Integer
        Dim TastPremuto As String

        Puntatore = InStr(1, ConnServer, ";UID=")

        Stringa = ConnServer
        If IsNothing.IsNt(Puntatore) = False Then
            If Mid(Stringa, Puntatore + 5, 1) = ";" Then
                Leggi_UID = ""
            Else
                indice = InStr(Puntatore + 1, Stringa, ";")
                Leggi_UID = Mid(Stringa, Puntatore + 5, indice - Puntatore - 5)
            End If
            TastPremuto = Mid(Stringa, Puntatore + 5, 1)

        Else
            ' When IsNt holds for the position, the ";ID utente=" form, 11 characters long, is
            ' read the same way; About_Load writes that form with an empty value, which yields "".
            Stringa = ConnServer
            Puntatore = InStr(1, ConnServer, ";ID utente=")
            If Mid(Stringa, Puntatore + 11, 1) = ";" Then
                Leggi_UID = ""
            Else
                indice = InStr(Puntatore + 1, Stringa, ";")
                Leggi_UID = Mid(Stringa, Puntatore + 11, indice - Puntatore - 11)
            End If
            TastPremuto = Mid(Stringa, Puntatore + 11, 1)
        End If


    End Function
    ''' <summary>
    ''' Returns the password from ConnServer, trying ";PWD=" and then ";Password=". Inizio is the
    ''' character after the first "=" past the match, and the value runs to the next ";". Example:
    ''' ";Password=abc;" gives "abc", and ";PWD=;" gives "".
    ''' </summary>
    Public Function Leggi_PWD() As String
        Dim Puntatore As Integer
        Dim indice As Integer

        Puntatore = InStr(1, ConnServer, ";PWD=")

        If IsNothing.IsNt(Puntatore) Then Puntatore = InStr(1, ConnServer, ";Password=")


        ' Without either key, Inizio starts at the last character.
        Dim Inizio As Integer = Len(ConnServer)
        If Puntatore > 0 Then Inizio = InStr(Puntatore + 1, ConnServer, "=") + 1

        sql = Mid(ConnServer, Inizio, 1)
        If Mid(ConnServer, Inizio, 1) = ";" Then
            Leggi_PWD = ""

        Else
            indice = InStr(Puntatore + 1, ConnServer, ";")
            Leggi_PWD = Mid(ConnServer, Inizio, indice - Inizio)

        End If
    End Function
    ''' <summary>
    ''' Returns the database id for this terminal, taken from its Ultimo or else from the first
    ''' link_programma row by dbname, and copies it into C_sede_Sql. Any error shows its message and
    ''' ends the program.
    ''' </summary>
    Public Function F_DataBase() As Integer
        Dim rs As New ADODB.Recordset
        F_DataBase = 0
        Dim rs0 As New ADODB.Recordset

        If IsNothing.IsNt(NomePc) Then
            MsgBox("Carica Nome PC")
            Exit Function
        End If

        On Error GoTo L0
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")
        ' Terminal rows with an empty or NULL name are removed first so they cannot match.
        cn_Aziende.Execute("delete from link_programmaTerminale where Nometerminale = N'' or Nometerminale is null")

        sql = "Select * from link_programmaTerminale"
        sql = sql & vbCrLf & " where  "

        Stringa = NomePc
        Stringa = Controlla_Likestringa(Stringa)
        sql = sql & vbCrLf & " Nometerminale like '" & Stringa & "'"

        rs.Open(sql, cn_Aziende, 3, 2)
        ' Id_DataBase is a module field assigned only when a value is found, so a value from an
        ' earlier call carries over otherwise.
        If rs.EOF = False Then
            If IsNothing.IsNt(rs("Ultimo").Value) = False Then
                Id_DataBase = rs("Ultimo").Value
            End If
        End If
        rs.Close()


        If IsNothing.IsNt(Id_DataBase) Then

            ''passo due 
            sql = "Select * from link_programma "
            sql = sql & vbCrLf & " order by dbname  "

            rs0.Open(sql, cn_Aziende, 3, 2)
            If rs0.EOF = False Then
                If IsNothing.IsNt(rs0("id").Value) = False Then
                    Id_DataBase = rs0("id").Value
                End If
            End If
            rs0.Close()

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
    ''' Maps VerSql, given either as a year or as that release's compatibility level (130, 150,
    ''' 160), to a data folder. For example, "150" gives C:\Coge\Sedi2019\. Any other value gives
    ''' C:\Coge\Sedi\.
    ''' </summary>
    Public Function F_IndirizzoMdf() As String

        '###############################
        F_IndirizzoMdf = "C:\Coge\Sedi\"

        If VerSql = "2016" Or VerSql = "130" Then
            F_IndirizzoMdf = "C:\Coge\Sedi2016\"
        ElseIf VerSql = "2019" Or VerSql = "150" Then
            F_IndirizzoMdf = "C:\Coge\Sedi2019\"
        ElseIf VerSql = "2022" Or VerSql = "160" Then
            F_IndirizzoMdf = "C:\Coge\Sedi2022\"
        End If


    End Function
    ''' <summary>
    ''' Same mapping as F_IndirizzoMdf, for the log file folder.
    ''' </summary>
    Public Function F_IndirizzoLdf() As String

        '###############################
        F_IndirizzoLdf = "C:\Coge\Sedi\"
        If VerSql = "2016" Or VerSql = "130" Then
            F_IndirizzoLdf = "C:\Coge\Sedi2016\"
        ElseIf VerSql = "2019" Or VerSql = "150" Then
            F_IndirizzoLdf = "C:\Coge\Sedi2019\"
        ElseIf VerSql = "2022" Or VerSql = "160" Then
            F_IndirizzoLdf = "C:\Coge\Sedi2022\"
        End If

    End Function
    ''' <summary>
    ''' Sets Nome_IndirizzoMdf to the folder of Nome_Db's existing data file when one is found,
    ''' otherwise to the folder chosen by VerSql. It returns True on both paths.
    ''' </summary>
    Public Function Leggi_IndirizzoMdf() As Boolean
        Nome_IndirizzoMdf = F_NomeIndirizzoMdf()
        ' F_NomeIndirizzoMdf stores the folder it finds in CreaDataBaseTemp.NomeIndirizzoMdf,
        ' which is the value tested here.
        If IsNothing.IsNt(CreaDataBaseTemp.NomeIndirizzoMdf) = False Then Return True
        Dim IndirizzoMdf As String = "C:\Coge\Sedi\"

        If VerSql = "2016" Or VerSql = "130" Then
            IndirizzoMdf = "C:\Coge\Sedi2016\"
        ElseIf VerSql = "2019" Or VerSql = "150" Then
            IndirizzoMdf = "C:\Coge\Sedi2019\"
        ElseIf VerSql = "2022" Or VerSql = "160" Then
            IndirizzoMdf = "C:\Coge\Sedi2022\"
        End If
        Nome_IndirizzoMdf = IndirizzoMdf
        Return True
    End Function
    ''' <summary>
    ''' Returns the folder part, trailing backslash included, of the file path sysdatabases lists
    ''' for Nome_Db, or "" when Nome_Db is empty or not found.
    ''' </summary>
    Public Function F_NomeIndirizzoMdf() As String

        Dim cnn As ADODB.Connection = New ADODB.Connection
        Dim rs As ADODB.Recordset = New ADODB.Recordset

        F_NomeIndirizzoMdf = ""
        If IsNothing.IsNt(Nome_Db) = True Then Exit Function

        sql = "SELECT * FROM master.dbo.sysdatabases "
        sql = sql & " where"
        sql = sql & vbCrLf & " name = '" & Replace(Nome_Db, "'", "''") & "'"
        ' This uses its own connection built from Nome_Server, Nome_UID and Nome_PWD rather than
        ' ConnServer.
        cnn.Open("Driver=SQL Server;Server=" & Nome_Server & ";" & "ID utente=" & Nome_UID & ";" & "Password=" & Nome_PWD & ";")
        With rs
            .Open(sql, cnn, 3, 2)


            If .EOF = False Then
                Stringa = rs("Filename").Value
                Dim Posizione As Integer = 1
                i = Posizione

                ' The loop stops on the last backslash. Example: "C:\Data\x.mdf" finds 3, then 8,
                ' then 0, so Left(..., 8) gives "C:\Data\".
                While i <> 0

                    Posizione = i
                    i = InStr(i + 1, Stringa, "\")

                End While
                Stringa = Left(Stringa, Posizione)
                F_NomeIndirizzoMdf = Stringa
                CreaDataBaseTemp.NomeIndirizzoMdf = F_NomeIndirizzoMdf
            End If

            rs.Close()
            cnn.Close()

        End With

    End Function
    ''' <summary>
    ''' Opens the local temporary database through Apri_SCTemp, then reads the staged data file
    ''' name. The Remoto variants below skip the open and rely on cn_temp already being open on the
    ''' database where Verify_Backup ran.
    ''' </summary>
    Public Function F_OrigineMdf() As String

        '############################################################
        F_OrigineMdf = ""


        Dim rs As New ADODB.Recordset

        Apri_SCTemp()

        With rs
            .Open("select * from fileListOnly where type like 'D'", cn_temp, 3, 2)

            If .EOF = False Then
                F_OrigineMdf = .Fields("LogicalName").Value
            End If
            .Close()
        End With
    End Function
    Public Function F_OrigineMdfRemoto() As String

        '############################################################
        F_OrigineMdfRemoto = ""

        Dim rs As New ADODB.Recordset

        With rs
            .Open("select * from fileListOnly where type like 'D'", cn_temp, 3, 2)

            If .EOF = False Then
                F_OrigineMdfRemoto = .Fields("LogicalName").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Log file ('L') counterpart of F_OrigineMdf.
    ''' </summary>
    Public Function F_OrigineLdf() As String
        '############################################################
        F_OrigineLdf = ""


        Dim rs As New ADODB.Recordset

        Apri_SCTemp()

        With rs
            .Open("select * from filelistonly where type like 'L'", cn_temp, 3, 2)

            If .EOF = False Then
                F_OrigineLdf = .Fields("LogicalName").Value
            End If
            .Close()
        End With
    End Function
    Public Function F_OrigineLdfRemoto() As String
        '############################################################
        F_OrigineLdfRemoto = ""


        Dim rs As New ADODB.Recordset

        With rs
            .Open("select * from filelistonly where type like 'L'", cn_temp, 3, 2)

            If .EOF = False Then
                F_OrigineLdfRemoto = .Fields("LogicalName").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Makes sure the temporary database holds one ConnAsync row with Id 1, Nome_Server and a
    ''' trusted connection string. Errors are skipped, so a failing CREATE TABLE because the table
    ''' already exists is ignored. It does nothing when IsNt holds for Nome_Server.
    ''' </summary>
    Public Sub ControllaTxtConnAsync()
        If IsNothing.IsNt(Nome_Server) Then Exit Sub
        On Error Resume Next
        Apri_SCTemp()

        sql = "create table ConnAsync  ("
        sql = sql & vbCrLf & " Id int not null ,"
        sql = sql & vbCrLf & " NomeServer nvarchar(500) not null,"
        sql = sql & vbCrLf & " StringaCon nvarchar(500) not null"
        sql = sql & vbCrLf & ")"
        cn_temp.Execute(sql)

        With rrcd1
            .Open("ConnAsync", cn_temp, 3, 2)
            ' A row is written only into an empty table; an existing row keeps its old server name
            ' even if Nome_Server has changed.
            If .EOF Then
                .AddNew()
                .Fields("Id").Value = 1
                .Fields("NomeServer").Value = Nome_Server
                Stringa = "Server=" & Nome_Server & ";Trusted_Connection = yes"
                .Fields("StringaCon").Value = Stringa
                .Update()
            End If
            .Close()
        End With
        cn_temp.Close()
    End Sub
End Module
