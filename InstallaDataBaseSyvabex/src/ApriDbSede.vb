''' <summary>
''' Picks the SQL Server and the company database that a workstation should use, and reads the
''' metadata of a backup file before it is restored. Connection strings come from text files under
''' C:\coge through Leggi_Server and Leggi_ServerLocal, and they are kept in module-level fields.
''' Other routines append a "database=" clause straight onto those strings, so the text in the files
''' has to end with ';'. Apri_Sede and Azienda_Aperta choose a company id from this terminal's row
''' in link_programmaTerminale, or from link_programma, then fill Nome_Db and S_C_sql and open the
''' shared cn. Verify_Backup loads RESTORE HEADERONLY and FILELISTONLY output into tables in the
''' temporary database, and F_OrigineServerMdf and F_OrigineServerLdf read those tables afterwards;
''' the table columns and the folder paths depend on the shared VerSql value.
''' </summary>
Module ApriDbSede


    ''' <summary>
    ''' Verify_Backup sets this to False when it starts, and its handler sets it to True whenever
    ''' any step fails. The caller reads it after the call returns.
    ''' </summary>
    Public Errore As Boolean
    ''' <summary>
    ''' Server name read from C:\coge\NomeServerLocal.txt by Leggi_ServerLocal. Carica_SCTemp builds
    ''' a trusted connection string from it.
    ''' </summary>
    Public Nome_ServerLocal As String

    ''' <summary>
    ''' Connection string read from C:\coge\IndirizzoServer.txt by Leggi_Server. Callers append
    ''' "DATABase=&lt;name&gt;" directly to it.
    ''' </summary>
    Public ConnServer As String
    ''' <summary>
    ''' Read from IndirizzoServerLocal.txt. When IsNt is True for this value, Apri_SCTemp returns
    ''' True and does not open cn_temp.
    ''' </summary>
    Public ConnServerLocale As String
    ''' <summary>
    ''' Holds the same text as ConnServer and is set by Leggi_Server. F_OrigineServerMdf and
    ''' F_OrigineServerLdf pass it to Apri_ServerTemp.
    ''' </summary>
    Public ConnTempServerRemoto As String

    ''' <summary>
    ''' Apri_Sede fills these from the chosen link_programma row. Nome_Server comes from
    ''' NomeServer.txt, and Apri_Sede re-reads the server files only while IsNt is True for it.
    ''' </summary>
    Public Nome_Azienda, Nome_Server, Nome_Db, Nome_UID, Nome_PWD As String



    ''' <summary>
    ''' NomePc is the LIKE pattern used to find this workstation's row in link_programmaTerminale.
    ''' When Apri_Sede inserts that row, however, it stores NomeLink. The two must match, or the row
    ''' is not found again on the next start.
    ''' </summary>
    Public NomePc, NomePcOri, NomeLink As String

    Public Nuovo_db As String
    ''' <summary>
    ''' Holds the last connection string tried for the CoGeDatiTemp database. Carica_SCTemp shows it
    ''' in its error message.
    ''' </summary>
    Public S_C_Temp As String
    ''' <summary>
    ''' Id of the currently selected link_programma row. Azienda_Aperta, Apri_Sede and F_DataBase
    ''' set it, and Azienda_Aperta sets it to 0 when link_programma is empty.
    ''' </summary>
    Public C_sede_Sql As Double
    Public Stringa As String
    Public C_Stringa_sql As String
    Public S_C_sql_ContatorePd As String
    ''' <summary>
    ''' Connection string for the company database: ConnServer plus "DATABase=" plus Nome_Db plus
    ''' ";".
    ''' </summary>
    Public S_C_sql As String
    ''' <summary>
    ''' Jet OLE DB connection string for the .mdb file named in link_programma.npw_sql, located
    ''' inside NomeFolderTemp.
    ''' </summary>
    Public S_C_locale As String
    Public S_C_locale_temp As String
    Public Sconnect As String
    ''' <summary>
    ''' Keeps its value between calls. F_DataBase falls back to the first link_programma row only
    ''' while IsNt is True for it.
    ''' </summary>
    Public Id_DataBase As Double
    Public Id_VersioneOffice As Integer
    Public NomeFisicoLoco As String
    Public NomeOrigineLoco As String
    Public S_C_Azienda As String
    Public Id_nomePcServer As String
    Public Id_TassoUsd As Boolean

    Public StringaVersione As String
    Function F_Versione() As String
        StringaVersione = My.Application.Info.ProductName
        StringaVersione = StringaVersione & " - Ver.Nr. "
        StringaVersione = StringaVersione & My.Application.Info.Version.ToString

        Return StringaVersione
    End Function

    Function F_SqlVersion() As String

        'Versione Database SQL
        ''Per leggere VersioneSQL
        VerSql = "2008"

        ' When there is no remote connection string, the default "2008" is returned without
        ' connecting.
        If IsNt(ConnTempServerRemoto) Then

            F_SqlVersion = "2008"

            Exit Function

        End If


        F_SqlVersion = "2008"

        Dim rstTemp As New ADODB.Recordset
        Dim cnTemp As New ADODB.Connection

        ' No error handler is active yet, so a failed open or query is raised to the caller
        ' instead of returning "2008".
        cnTemp.Open(ConnTempServerRemoto)

        Dim Str As String

        Str = "SELECT TOP 1000 [name]"
        Str = Str & " ,[dbid]"
        Str = Str & " ,[sid]"
        Str = Str & " ,[mode]"
        Str = Str & " ,[status]"
        Str = Str & " ,[status2]"
        Str = Str & " ,[crdate]"
        Str = Str & " ,[reserved]"
        Str = Str & " ,[category]"
        Str = Str & " ,[cmptlevel]"
        Str = Str & " ,[filename]"
        Str = Str & " ,[version]"
        Str = Str & " From [master].[sys].[sysdatabases]"
        Str = Str & " where [name] like 'Master'"

        ' Str is reassigned twice, so the query actually sent is SELECT @@VERSION.
        Str = "select  left(cast(serverproperty('productversion') as varchar), 5)"
        Str = "SELECT @@VERSION"

        rstTemp.Open(Str, cnTemp, 1, 2)

        Dim stri As String
        stri = ""
        If Not rstTemp.EOF Then
            stri = rstTemp.Fields(0).Value
        End If


        rstTemp.Close()
        cnTemp.Close()

        On Error Resume Next

        ' When the query returns no row, stri stays "" and the function returns "".
        stri = Replace(stri, "Microsoft SQL Server ", "")

        stri = Left(stri, 4)

        F_SqlVersion = stri

    End Function

    ''' <summary>
    ''' Reads both local-server files on every call and refreshes ConnServerLocale and
    ''' Nome_ServerLocal. The return value is the connection string.
    ''' </summary>
    Function Leggi_ServerLocal() As String

        Dim percServer As String


        percServer = "C:\coge\IndirizzoServerLocal.txt"
        Leggi_ServerLocal = GestioneTxt.LetturaTesto(percServer)
        ConnServerLocale = Leggi_ServerLocal


        percServer = "C:\coge\NomeServerLocal.txt"
        Nome_ServerLocal = GestioneTxt.LetturaTesto(percServer)

    End Function
    ''' <summary>
    ''' Each call re-reads IndirizzoServer.txt and overwrites ConnServer, ConnTempServerRemoto and
    ''' Nome_Server, so a function that calls it several times resets those fields each time. Read
    ''' errors are skipped by Resume Next.
    ''' </summary>
    Function Leggi_Server() As String

        On Error Resume Next

        Dim sc, Server As String
        Dim NomeServer As String


        sc = "C:\coge\IndirizzoServer.txt"
        Server = GestioneTxt.LetturaTesto(sc)
        Leggi_Server = Server

        ConnTempServerRemoto = Server

        ConnServer = Server

        sc = "C:\coge\NomeServer.txt"
        NomeServer = GestioneTxt.LetturaTesto(sc)
        Nome_Server = NomeServer


    End Function


    ''' <summary>
    ''' Reads the first row of the sede table in CoGeDatiTemp on Nome_ServerLocal into the two ByRef
    ''' arguments. It returns False when the table is empty or any step fails. Nome_ServerLocal must
    ''' be loaded first, for example by Leggi_ServerLocal.
    ''' </summary>
    Function Carica_SCTemp(ByRef C_Sede As Integer, ByRef NomeSede As String) As Boolean

        Carica_SCTemp = True

        S_C_Temp = "Driver=SQL Server;Server=" & Nome_ServerLocal & ";UID=;PWD=;Trusted_Connection=yes;"
        S_C_Temp = S_C_Temp & "database=CoGeDatiTemp"

        On Error GoTo L0

        cn_temp.Open(S_C_Temp)

        rrcd0.Open("select idsede,città from sede  ", cn_temp, 1, 1)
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
        ' State 0 is the ADO closed state. Only objects that are open get closed, so the shared
        ' cn_temp and rrcd0 can be opened again later.
        If rrcd0.State <> 0 Then rrcd0.Close()
        If cn_temp.State <> 0 Then cn_temp.Close()
        MsgBox("Pay attention, please selected DataBase does not match !!!" & vbCrLf & S_C_Temp & vbCrLf & S_C_sql)
        Carica_SCTemp = False

    End Function


    ''' <summary>
    ''' Leaves cn_temp open on CoGeDatiTemp. It first opens ConnServerLocale without a database to
    ''' test the server; a failure there goes to L1, shows the message and returns False. It then
    ''' opens the database itself; if that fails, CreaDBTemp is called and the sequence restarts at
    ''' L4.
    ''' </summary>
    Function Apri_SCTemp() As Boolean

        Apri_SCTemp = True

        'Attenzione qui prima verifica se Temp è APerta se no la apre

        'Errore se prima non è stato chiuso!!!!!!!!!!!!

        On Error Resume Next

        ' Closing first means the Open below never runs on a connection that is already open;
        ' Resume Next covers the case where it was closed.
        cn_temp.Close()

L4:
        If Not IsNt(ConnServerLocale) Then

            S_C_Temp = ConnServerLocale
            On Error GoTo L1
            cn_temp.Open(ConnServerLocale)
            cn_temp.Close()

            S_C_Temp = ConnServerLocale & "database=CoGeDatiTemp"
            On Error GoTo L0

            cn_temp.Open(S_C_Temp)

        Else

            Apri_SCTemp = True
            Exit Function

        End If
        Exit Function

L0:

        On Error GoTo L1

        CreaDataBaseTemp.CreaDBTemp()
        GoTo L4

L1:
        MsgBox(Err.Description)
        Apri_SCTemp = False


    End Function

    ''' <summary>
    ''' Chooses the company id for this workstation. When IsNt is True for C_Sede, it takes the
    ''' terminal's Ultimo, or the lowest link_programma id when the terminal has no row. It then
    ''' checks that the id exists in link_programma, falling back to the lowest id, or to 0 when the
    ''' table is empty. The checked id goes into C_sede_Sql, but the function returns C_Sede, so the
    ''' two differ when C_Sede had no matching row.
    ''' </summary>
    Function Azienda_Aperta(ByRef C_Sede As Integer) As Integer

        C_sede_Sql = C_Sede

        Dim rstTemp As New ADODB.Recordset


        'Carica Stringa computer
        Stringa = NomePc

        ' From this point errors are skipped, so a failed open or query leaves the earlier values
        ' in place.
        On Error Resume Next

        'Carica Nome server
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")


        ' Rows with a null terminal name are deleted on every call, before the lookup.
        cn_Aziende.Execute("delete from link_programmaTerminale where nometerminale is null")

        On Error Resume Next

        If IsNt(C_Sede) Then

            Sql = "Select * from link_programmaterminale "
            Sql = Sql & " where  "

            Stringa = NomePc


            Stringa = Controlla_Likestringa(Stringa)
            Sql = Sql & " nometerminale like '" & Stringa & "'"
            rstTemp.Open(Sql, cn_Aziende, 1, 2)

            If rstTemp.EOF Then
                rstTemp.Close()
                rstTemp.Open("Select * from link_programma  order by id", cn_Aziende, 1, 2)

                If Not rstTemp.EOF Then

                    C_Sede = rstTemp.Fields("id").Value

                Else
                    ' On this path an empty link_programma ends the whole program.
                    MsgBox("Nessun Database caricato!!!")
                    rstTemp.Close()
                    End
                End If
            Else
                C_Sede = rstTemp.Fields("Ultimo").Value
                C_sede_Sql = C_Sede
            End If
            rstTemp.Close()

            'Apre DataBase
            'Ma prima può aprire l'ultima sede per quella macchina

            Sql = "Select * from link_programma "
            Sql = Sql & " where  "
            Sql = Sql & " id = " & C_Sede

            rstTemp.Open(Sql, cn_Aziende, 1, 2)

            If Not rstTemp.EOF Then

                C_sede_Sql = rstTemp.Fields("id").Value

            Else

                rstTemp.Close()
                Sql = "Select * from link_programma "
                Sql = Sql & " "

                Sql = Sql & " ORDER By Id"

                rstTemp.Open(Sql, cn_Aziende, 1, 2)

                If Not rstTemp.EOF Then

                    C_sede_Sql = rstTemp.Fields("id").Value
                Else
                    C_sede_Sql = 0
                End If

            End If

            rstTemp.Close()

        Else

            Sql = "Select * from link_programma "
            Sql = Sql & " where  "
            Sql = Sql & " id = " & C_Sede

            rstTemp.Open(Sql, cn_Aziende, 1, 2)


            If Not rstTemp.EOF Then

                C_sede_Sql = rstTemp.Fields("id").Value

            Else

                rstTemp.Close()
                Sql = "Select * from link_programma "
                Sql = Sql & " "

                Sql = Sql & " ORDER By Id"

                rstTemp.Open(Sql, cn_Aziende, 1, 2)

                If Not rstTemp.EOF Then

                    C_sede_Sql = rstTemp.Fields("id").Value
                Else
                    C_sede_Sql = 0
                End If
            End If
            rstTemp.Close()

            GoTo L1

        End If

L1:
        Azienda_Aperta = C_Sede

        C_sede_Sql = rstTemp.Fields("id").Value
        cn_Aziende.Close()

        Exit Function

        MsgBox(Err.Description)
        Resume Next


    End Function

    ''' <summary>
    ''' Opens the company database for this workstation and fills Nome_Azienda, Nome_Db, Nome_UID,
    ''' Nome_PWD, S_C_sql, S_C_locale and NomeDataBaseDati. An existing terminal row wins: its
    ''' Ultimo replaces the C_Sede passed in. Only a new terminal row receives C_Sede, or MinDb()
    ''' when IsNt is True for C_Sede. On return, cn is left open on S_C_sql; an error under L0 shows
    ''' a message and execution continues with the next statement.
    ''' </summary>
    Sub Apri_Sede(ByRef C_Sede As Integer)

        C_sede_Sql = C_Sede

        'Legge percorso Server
        On Error Resume Next
        If IsNt(Nome_Server) Then
            Stringa = Leggi_Server()


        End If

        'Legge percorso Locale
        Stringa = Leggi_ServerLocal()

        'Allinea le stringhe di connessione
        'Carica il Db per l'accesso dati
        On Error GoTo L0


        ' Stringa for access DB variabili
        S_C_licenza = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\coge\cogedati\npw_licenza.mdb;"


        'Passa a è aperta.............Fine 05/09/2011

        On Error GoTo L0

        'Carica Stringa computer
        Stringa = NomePc


        ' With no company given, Azienda_Aperta(0) picks one. If IsNt is still True after that,
        ' the program ends, because there is nothing to open.
        If IsNt(C_Sede) Then
            'Nel caso sia senza Azienda carica la prima!!!!
            S_C_sql = ConnServer & "DATABase=cogedati"
            cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")
            C_Sede = Azienda_Aperta(0)

            If IsNt(C_Sede) Then
                cn_Aziende.Close()
                MsgBox("Nessun DataBase caricato!")
                End
            End If

        End If


        ' Azienda_Aperta closes cn_Aziende before it returns, so the connection is opened again
        ' here.
        On Error GoTo L0
        'Cerca Il nome del Computer da aprire
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")

        Sql = "Select * from link_programmaTerminale"
        Sql = Sql & " where  "

        Stringa = NomePc
        Stringa = Controlla_Likestringa(Stringa)

        Sql = Sql & " Nometerminale like '" & Stringa & "'"

        rrcd1.Open(Sql, cn_Aziende, 1, 2)

        With rrcd1
            If .EOF Then
                .AddNew()

                Stringa = NomePc

                .Fields("nometerminale").Value = NomeLink

                If Not IsNt(C_Sede) Then
                    .Fields("Ultimo").Value = C_Sede
                    C_sede_Sql = C_Sede
                Else
                    ' MinDb returns the link_programma id whose dbname matches the first
                    ' 'cogedati%' database on the server, or 0 when nothing matches.
                    .Fields("Ultimo").Value = MinDb()

                End If
                .Update()

            Else

                C_Sede = .Fields("Ultimo").Value

            End If
            .Close()

        End With

        ' Writes the final C_Sede back as Ultimo, so the next start opens the same company.
        Sql = "update link_programmaTerminale set ultimo = " & C_Sede
        Sql = Sql & " where  "

        Stringa = NomePc
        Stringa = Controlla_Likestringa(Stringa)

        Sql = Sql & " nometerminale like '" & Stringa & "'"
        cn_Aziende.Execute(Sql)

        Sql = "Select * from link_programma "
        Sql = Sql & " where  "
        Sql = Sql & " id = " & C_Sede

        rrcd1.Open(Sql, cn_Aziende, 1, 2)

        ' Both DBname and NomeAzienda are required. If the row is missing, or either name is
        ' absent, the program ends after the message.
        If Not rrcd1.EOF AndAlso (Not IsNt(rrcd1.Fields("DBname").Value) And Not IsNt(rrcd1.Fields("NomeAzienda").Value)) Then

            Nome_Azienda = rrcd1.Fields("NomeAzienda").Value

            Nome_Db = rrcd1.Fields("DBname").Value


            ' nRoot and nPassw are optional; when IsNt is True for them, Nome_UID and Nome_PWD
            ' keep their previous values.
            If Not IsNt(rrcd1.Fields("nRoot").Value) Then Nome_UID = rrcd1.Fields("nRoot").Value
            If Not IsNt(rrcd1.Fields("nPassw").Value) Then Nome_PWD = rrcd1.Fields("nPassw").Value

            Stringa = NomePc


            Sql = "update link_programmaTerminale set ultimo = " & C_Sede
            Sql = Sql & " where  "

            Stringa = NomePc
            Stringa = Controlla_Likestringa(Stringa)

            Sql = Sql & " nometerminale like '" & Stringa & "'"
            cn_Aziende.Execute(Sql)

            C_sede_Sql = rrcd1.Fields("id").Value

            Stringa = NomePc


            ' The file name in npw_sql is appended to NomeFolderTemp, so "x.mdb" gives Data
            ' Source=<NomeFolderTemp>\x.mdb.
            S_C_locale = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NomeFolderTemp & "\" & rrcd1.Fields("npw_sql").Value & ";"
            S_C_sql = ConnServer & "DATABase=" & Nome_Db & ";"

            S_C_sql_ContatorePd = S_C_sql

            Percorso_db = My.Application.Info.DirectoryPath & "\" & rrcd1.Fields("npw_sql").Value

            NomeDataBaseDati = rrcd1.Fields("npw_sql").Value

            ' This is the default file name when the row has no npw_sql. S_C_locale and
            ' Percorso_db above were already built from the raw field.
            If IsNt(NomeDataBaseDati) Then NomeDataBaseDati = "npw_locale_sql.mdb"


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

        ' S_C_sql is rebuilt from Nome_Db, and cn is reopened on it after the shared connections
        ' were closed above. A failed open is ignored.
        S_C_sql = ConnServer & "DATABase=" & Nome_Db & ";"


        Stringa = C_Sede

        Database_in_sql = True

        S_C_sql_ContatorePd = S_C_sql

        On Error Resume Next
        cn.Open(S_C_sql)
        Stringa = C_Sede

        Exit Sub

L0:
        MsgBox(Err.Description)
        Resume Next


    End Sub
    ''' <summary>
    ''' Returns the link_programma id whose dbname equals the first sysdatabases name that matches
    ''' 'cogedati%'. There is no ORDER BY, so the server decides which match comes first, and the
    ''' pattern also matches names such as cogedatiazienda. Every error is skipped, so a failed
    ''' lookup leaves DbName as "" and the result as 0.
    ''' </summary>
    Private Function MinDb() As Integer

        On Error GoTo L0

        Dim DbName As String

        Dim rstTemp As New ADODB.Recordset, Cn As New ADODB.Connection


        ' Leggi_Server returns the server connection string and also refreshes ConnServer, which
        ' is used a few lines below.
        Cn.Open(Leggi_Server)


        rstTemp.Open("SELECT * FROM master.dbo.sysdatabases where name like 'cogedati%'", Cn, 1, 2)

        DbName = ""

        If Not rstTemp.EOF Then

            DbName = rstTemp.Fields("name").Value

        End If

        rstTemp.Close()
        Cn.Close()

        ' cn_Aziende is closed before it is reopened because the caller may still have it open. If
        ' it was not open, the close error is skipped by the handler.
        cn_Aziende.Close()
        cn_Aziende.Open(ConnServer & "DATABase=cogedatiazienda")

        Dim rs As New ADODB.Recordset
        Dim cnDati As New ADODB.Recordset

        rs.Open("Select * from link_programma where  dbname='" & Replace(DbName, "'", "''") & "'", cn_Aziende, 1, 1)

        MinDb = 0

        If Not rs.EOF Then
            MinDb = rs.Fields("id").Value
        End If
        rs.Close()
        rs = Nothing
        Exit Function
L0:
        Resume Next
    End Function

    ''' <summary>
    ''' Returns True when a database named exactly Nome_Db exists on the server. Single quotes in
    ''' the name are doubled so the literal stays intact. No handler is set, so a failed connection
    ''' is raised to the caller.
    ''' </summary>
    Function Controlla_Esiste() As Boolean

        Controlla_Esiste = False


        Dim rs As New ADODB.Recordset, cn As New ADODB.Connection

        cn.Open(Leggi_Server)

        rs.Open("SELECT name FROM master.dbo.sysdatabases " & _
                "WHERE name = N'" & Replace(Nome_Db, "'", "''") & "'", cn, 1, 2)

        If Not rs.EOF Then
            Controlla_Esiste = True

        End If

        rs.Close()
        cn.Close()


    End Function


    ''' <summary>
    ''' The parameter hides the module field of the same name, so whatever string is passed is the
    ''' one used. It closes cn_temp and then opens it on the Cogedatitemp database; on failure it
    ''' shows a message and returns False.
    ''' </summary>
    Function Apri_ServerTemp(ByVal ConnTempServerRemoto As String) As Boolean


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
    ''' Returns the logical name of the first data file (Type 'D') in fileListOnly, the table that
    ''' Verify_Backup fills in the temporary database; it returns "" when there is none.
    ''' Verify_Backup must run first, and cn_temp stays open afterwards.
    ''' </summary>
    Function F_OrigineServerMdf() As String

        F_OrigineServerMdf = ""

        Dim rstTemp As New ADODB.Recordset

        ' The return value is not checked. If the open failed, the query below raises an error to
        ' the caller.
        Apri_ServerTemp(ConnTempServerRemoto)


        With rstTemp

            .Open("select * from fileListOnly where type like 'D'", cn_temp, 1, 2)

            If Not .EOF Then

                F_OrigineServerMdf = .Fields("LogicalName").Value

            End If
            .Close()
        End With


    End Function

    ''' <summary>
    ''' Works like F_OrigineServerMdf, but for the log file, Type 'L'.
    ''' </summary>
    Function F_OrigineServerLdf() As String

        F_OrigineServerLdf = ""

        Dim rstTemp As New ADODB.Recordset

        Apri_ServerTemp(ConnTempServerRemoto)

        With rstTemp

            .Open("select * from filelistonly where type like 'L'", cn_temp, 1, 2)

            If Not .EOF Then

                F_OrigineServerLdf = .Fields("LogicalName").Value

            End If
            .Close()
        End With

    End Function


    ''' <summary>
    ''' Reads a .bak file's header and file list into HeaderListOnly and fileListOnly in the
    ''' temporary database on cn_temp, which must already be open. An error in any step sets Errore
    ''' and execution continues, so the caller checks Errore once at the end. NomeBak is ByRef, so
    ''' the drive replacement below also changes the caller's variable.
    ''' </summary>
    Sub Verify_Backup(ByRef NomoRipristino As String, ByRef NomeBak As String)

        Errore = False

        On Error Resume Next

        ' Objects left from an earlier run are dropped. Errors here are ignored because the
        ' objects may not exist.
        Sql = "drop table fileListOnly"
        cn_temp.Execute(Sql)

        Sql = "drop table HeaderListOnly"
        cn_temp.Execute(Sql)

        Sql = "drop procedure up_HDverifyBackup"
        cn_temp.Execute(Sql)


        On Error GoTo L0

        ' INSERT ... EXEC needs the table to have exactly the columns that RESTORE HEADERONLY
        ' returns, so extra columns are added according to VerSql. For any other value, such as
        ' the "2008" set by F_SqlVersion, only the base columns are created.
        Sql = " create table HeaderListOnly"
        Sql = Sql & "     ("
        Sql = Sql & "  BackupName varchar(255) NULL"
        Sql = Sql & " ,BackupDescription nvarchar(255) NULL"
        Sql = Sql & " ,BackupType smallint"
        Sql = Sql & " ,ExpirationDate datetime"
        Sql = Sql & " ,Compressed bit default 1"
        Sql = Sql & " ,Position smallint"
        Sql = Sql & " ,DeviceType tinyint"
        Sql = Sql & " ,UserName nvarchar(128)"
        Sql = Sql & " ,ServerName nvarchar(128)"
        Sql = Sql & " ,DatabaseName nvarchar(128)"
        Sql = Sql & " ,DatabaseVersion int"
        Sql = Sql & " ,DatabaseCreationDate datetime"
        Sql = Sql & " ,BackupSize numeric(20,0)"
        Sql = Sql & " ,FirstLSN numeric(25,0)"
        Sql = Sql & " ,LastLSN numeric(25,0)"
        Sql = Sql & " ,CheckpointLSN numeric(25,0)"
        Sql = Sql & " ,DatabaseBackupLSN numeric(25,0)"
        Sql = Sql & " ,BackupStartDate datetime"
        Sql = Sql & " ,BackupFinishDate datetime"
        Sql = Sql & " ,SortOrder smallint"
        Sql = Sql & " ,CodePage smallint"
        Sql = Sql & " ,UnicodeLocaleId int"
        Sql = Sql & " ,UnicodeComparisonStyle int"
        Sql = Sql & " ,CompatibilityLevel tinyint"
        Sql = Sql & " ,SoftwareVendorId int"
        Sql = Sql & " ,SoftwareVersionMajor int"
        Sql = Sql & " ,SoftwareVersionMinor int"
        Sql = Sql & " ,SoftwareVersionBuild int"
        Sql = Sql & " ,MachineName nvarchar(128)"
        Sql = Sql & " ,Flags int"
        Sql = Sql & " ,BindingID uniqueidentifier"
        Sql = Sql & " ,RecoveryForkID uniqueidentifier"
        Sql = Sql & " ,Collation nvarchar(128)"
        Sql = Sql & " ,FamilyGUID uniqueidentifier"
        Sql = Sql & " ,HasBulkLoggedData bit"
        Sql = Sql & " ,IsSnapshot bit"
        Sql = Sql & " ,IsReadOnly bit"
        Sql = Sql & " ,IsSingleUser bit"
        Sql = Sql & " ,HasBackupChecksums bit"
        Sql = Sql & " ,IsDamaged bit"
        Sql = Sql & " ,BeginsLogChain bit"
        Sql = Sql & " ,HasIncompleteMetaData bit"
        Sql = Sql & " ,IsForceOffline bit"
        Sql = Sql & " ,IsCopyOnly bit"
        Sql = Sql & " ,FirstRecoveryForkID uniqueidentifier"
        Sql = Sql & " ,ForkPointLSN numeric(25,0) NULL"
        Sql = Sql & " ,RecoveryModel nvarchar(60)"
        Sql = Sql & " ,DifferentialBaseLSN numeric(25,0) NULL"
        Sql = Sql & " ,DifferentialBaseGUID uniqueidentifier"
        Sql = Sql & " ,BackupTypeDescription nvarchar(60)"
        Sql = Sql & " ,BackupSetGUID uniqueidentifier NULL"
        Sql = Sql & " ,CompressedBackupSize bigint"

        If VerSql = "2016" Then

            Sql = Sql & " , containment varchar(255) NULL"

            Sql = Sql & " , KeyAlgorithm varchar(255) NULL"

            Sql = Sql & " , EncryptorThumbprint varchar(255) NULL"

            Sql = Sql & " , EncryptorType varchar(255) NULL"

        ElseIf VerSql = "2019" Then

            Sql = Sql & " , containment varchar(255) NULL"

            Sql = Sql & " , KeyAlgorithm varchar(255) NULL"

            Sql = Sql & " , EncryptorThumbprint varchar(255) NULL"

            Sql = Sql & " , EncryptorType varchar(255) NULL"

        ElseIf VerSql = "2022" Then

            Sql = Sql & " , containment varchar(255) NULL"

            Sql = Sql & " , KeyAlgorithm varchar(255) NULL"

            Sql = Sql & " , EncryptorThumbprint varchar(255) NULL"

            Sql = Sql & " , EncryptorType varchar(255) NULL"
            Sql = Sql & " , LastValidRestoreTime datetime NULL"
            Sql = Sql & " , TimeZone	int NULL"
            Sql = Sql & " , CompressionAlgorithm varchar(255) NULL"

        End If

        Sql = Sql & "     )"

        On Error GoTo L0

        cn_temp.Execute(Sql)


        ' The path is given as the server sees its own disk: "Z:\Bak\x.bak" becomes
        ' "C:\Bak\x.bak". Quotes are doubled below so the path can sit inside a T-SQL literal.
        NomeBak = Replace(NomeBak, "Z:\", "C:\")


        ' RESTORE HEADERONLY is wrapped in a stored procedure so that its result set can be
        ' captured with INSERT ... EXEC.
        Sql = " create procedure up_HDverifyBackup AS"
        Sql = Sql & " BEGIN"
        Sql = Sql & "     RESTORE HEADERONLY FROM DISK = '" & Replace(NomeBak, "'", "''") & "'"

        Sql = Sql & " End"

        cn_temp.Execute(Sql)

        Sql = "     INSERT HeaderListOnly  EXEC up_HdVerifyBackup"

        cn_temp.Execute(Sql)


        'Elenco File Dentro Backup .BAk

        On Error Resume Next


        Sql = "drop procedure up_verifyBackup"
        cn_temp.Execute(Sql)

        Sql = " create procedure up_verifyBackup AS"
        Sql = Sql & " BEGIN"
        Sql = Sql & "     RESTORE FILELISTONLY FROM DISK = '" & Replace(NomeBak, "'", "''") & "'"

        Sql = Sql & " End"

        On Error GoTo L0


        cn_temp.Execute(Sql)


        Sql = " IF OBJECT_ID('fileListOnly') IS NOT NULL DROP TABLE fileListOnly"


        cn_temp.Execute(Sql)


        ' The columns must match RESTORE FILELISTONLY output for the server version. Here "160" is
        ' accepted together with "2022".
        Sql = " CREATE TABLE fileListOnly ("
        Sql = Sql & "     LogicalName NVARCHAR(255),"
        Sql = Sql & "     PhysicalName NVARCHAR(260),"
        Sql = Sql & "     [Type] CHAR(1),"
        Sql = Sql & "     FileGroupName NVARCHAR(255),"
        Sql = Sql & "     Size NUMERIC(20,0),"
        Sql = Sql & "     MaxSize NUMERIC(20,0),"
        Sql = Sql & "     FileID BIGINT,"
        Sql = Sql & "     CreateLSN NUMERIC(25,0),"
        Sql = Sql & "     DropLSN NUMERIC(25,0),"
        Sql = Sql & "     UniqueID UNIQUEIDENTIFIER,"
        Sql = Sql & "     ReadOnlyLSN NUMERIC(25,0),"
        Sql = Sql & "     ReadWriteLSN NUMERIC(25,0),"
        Sql = Sql & "     BackupSizeInBytes BIGINT,"
        Sql = Sql & "     SourceBlockSize INT,"
        Sql = Sql & "     FileGroupID INT,"
        Sql = Sql & "     LogGroupGUID UNIQUEIDENTIFIER NULL,"
        Sql = Sql & "     DifferentialBaseLSN NUMERIC(25,0),"
        Sql = Sql & "     DifferentialBaseGUID UNIQUEIDENTIFIER,"
        Sql = Sql & "     IsReadOnly BIT,"
        Sql = Sql & "     IsPresent Bit"
        Sql = Sql & ",     TDEThumbprint nvarchar(255) NULL "

        If VerSql = "2016" Then

            Sql = Sql & " , EncryptorType varchar(255) NULL"

        ElseIf VerSql = "2019" Then

            Sql = Sql & " , EncryptorType varchar(255) NULL"

        ElseIf VerSql = "2022" Or VerSql = "160" Then
            Sql = Sql & " , EncryptorType varchar(255) NULL"
        End If
        Sql = Sql & " )"


        cn_temp.Execute(Sql)


        Sql = "     INSERT fileListOnly"
        Sql = Sql & "     EXEC up_verifyBackup"


        On Error GoTo L0

        cn_temp.Execute(Sql)

        Exit Sub

L0:
        Errore = True
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the folder for database files according to VerSql, accepting both year codes and
    ''' numeric codes: "2019" and "150" both give "C:\Coge\Sedi2019\". Any other value, such as
    ''' "2008", gives "C:\Coge\Sedi\". The trailing backslash lets a file name be appended directly.
    ''' </summary>
    Function IndirizzoDbSql() As String

        Dim Perc As String

        Perc = "C:\Coge\Sedi\"

        If VerSql = "2016" Then
            Perc = "C:\Coge\Sedi2016\"
        ElseIf VerSql = "2019" Then
            Perc = "C:\Coge\Sedi2019\"
        ElseIf VerSql = "2022" Then
            Perc = "C:\Coge\Sedi2022\"
        End If

        'Precaricamento Versione SQL
        If VerSql = "130" Then
            Perc = "C:\Coge\Sedi2016\"
        ElseIf VerSql = "150" Then
            Perc = "C:\Coge\Sedi2019\"
        ElseIf VerSql = "160" Then
            Perc = "C:\Coge\Sedi2022\"
        End If

        IndirizzoDbSql = Perc

        Exit Function

        Resume Next


    End Function
    ''' <summary>
    ''' Extracts the UID value from the server connection string. Leggi_Server is called at each
    ''' use, so the file is re-read and its fields are reset each time.
    ''' </summary>
    Function Leggi_UID() As String

        Dim Pos, Pos2 As Integer
        Dim Prova As String

        Pos = 0
        Pos2 = 0

        Leggi_UID = ""


        'Cerca la posizione del parametro "UID=" 
        Pos = InStr(1, Leggi_Server(), ";UID=")
        Stringa = Leggi_Server()
        ' The value must be followed by ';'. When it is last in the string, Pos2 is 0, the length
        ' passed to Mid is negative, and the error is raised because no handler is set.
        If Not IsNt(Pos) Then
            ' Example: for "Driver=X;UID=sa;PWD=;" Pos is 9, the character at 14 is "s", Pos2 is
            ' 16, and the result is Mid(…, 14, 2) = "sa", without the key.
            If Mid(Stringa, Pos + 5, 1) = ";" Then
                Leggi_UID = ""

            Else
                'cerca la posizione del carattere ";" successivo
                Pos2 = InStr(Pos + 1, Stringa, ";")

                'Legge la stringa compresa tra pos e pos2 che rappresenta il l'UID
                Leggi_UID = Mid(Stringa, Pos + 5, Pos2 - Pos - 5)
            End If

            Prova = Mid(Stringa, Pos + 5, 1)
        Else
            Stringa = Leggi_Server()
            'Cerca la posizione del parametro "UID=" 
            Pos = InStr(1, Leggi_Server(), ";UID=")
            ' In this branch the result starts at Pos + 1, so it includes the key, for example
            ' "UID=sa".
            If Pos = 0 OrElse Mid(Stringa, Pos + 11, 1) = ";" Then
                Leggi_UID = ""

            Else
                'cerca la posizione del carattere ";" successivo
                Pos2 = InStr(Pos + 1, Stringa, ";")

                'Legge la stringa compresa tra pos e pos2 che rappresenta il l'UID
                Leggi_UID = Mid(Stringa, Pos + 1, Pos2 - Pos - 1)
            End If

            Prova = Mid(Stringa, Pos + 11, 1)
        End If


    End Function


    ''' <summary>
    ''' Extracts the PWD value from the server connection string, re-reading the file through
    ''' Leggi_Server at each reference. The shared Sql variable is overwritten below, so any query
    ''' text a caller left in it is lost.
    ''' </summary>
    Function Leggi_PWD() As String

        Dim Pos, Pos2 As Integer


        Pos = 0
        Pos2 = 0

        Leggi_PWD = ""


        'Cerca la posizione del parametro "PWD=" 
        Pos = InStr(1, Leggi_Server(), ";PWD=")

        If IsNt(Pos) Then Pos = InStr(1, Leggi_Server(), ";PWD=")



        ' Pos + (Len - Pos) is always Len, so the Sql line reads the last character of the whole
        ' server string. The test looks at the character right after "PWD=": a ";" there returns
        ' "". Otherwise the result is the value alone, without the key.
        Sql = Mid(Leggi_Server, Pos + (Len(Leggi_Server) - Pos), 1)

        If Pos = 0 OrElse Mid(Leggi_Server, Pos + 5, 1) = ";" Then
            Leggi_PWD = ""
        Else
            'cerca la posizione del carattere ";" successivo
            Pos2 = InStr(Pos + 1, Leggi_Server(), ";")
            'Legge la stringa compresa tra pos e pos2 che rappresenta la password

            Leggi_PWD = Mid(Leggi_Server(), Pos + 5, Pos2 - Pos - 5)

        End If


    End Function

    ''' <summary>
    ''' Returns the company id for NomePc: the Ultimo of its terminal row, or else the first
    ''' link_programma row in dbname order, whereas Azienda_Aperta orders by id. Id_DataBase keeps
    ''' earlier values, so once it is set the fallback no longer runs. An empty NomePc shows a
    ''' message and returns 0; any database error shows the message and ends the program.
    ''' </summary>
    Function F_DataBase() As Integer

        If IsNt(NomePc) Then
            MsgBox("Carica Nome PC")

        Else
            On Error GoTo L0


            ' Leggi_Server is used here instead of ConnServer, so the file is re-read and
            ' ConnServer is refreshed.
            cn_Aziende.Open(Leggi_Server() & "DATABase=cogedatiazienda")


            ' Terminal rows with an empty or null name are deleted before the lookup.
            cn_Aziende.Execute("delete from link_programmaTerminale where Nometerminale = N'' or Nometerminale is null")


            Dim rstPrOption1 As New ADODB.Recordset

            Sql = "Select * from link_programmaTerminale"
            Sql = Sql & vbCrLf & " where  "

            ' Quotes are doubled here, but % or _ in NomePc still act as LIKE wildcards.
            Sql = Sql & vbCrLf & " Nometerminale like '" & Replace(NomePc, "'", "''") & "'"

            rstPrOption1.Open(Sql, cn_Aziende, 1, 2)

            With rstPrOption1

                If Not .EOF Then

                    If Not IsNt(rstPrOption1.Fields("Ultimo").Value) Then
                        Id_DataBase = rstPrOption1.Fields("Ultimo").Value
                    End If


                End If
                .Close()
            End With


            If IsNt(Id_DataBase) Then

                Sql = "Select * from link_programma "
                Sql = Sql & vbCrLf & " order by dbname  "

                rstPrOption1.Open(Sql, cn_Aziende, 1, 2)

                With rstPrOption1

                    If Not .EOF Then

                        If Not IsNt(rstPrOption1.Fields("id").Value) Then
                            Id_DataBase = rstPrOption1.Fields("id").Value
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

        End If


    End Function

    ''' <summary>
    ''' Returns the data-file folder according to VerSql. Unlike IndirizzoDbSql, it knows only the
    ''' year codes, so "150" gives "C:\Coge\Sedi\".
    ''' </summary>
    Function F_IndirizzoMdf() As String

        Dim Perc As String

        Perc = "C:\Coge\Sedi\"

        If VerSql = "2016" Then
            Perc = "C:\Coge\Sedi2016\"

        ElseIf VerSql = "2019" Then
            Perc = "C:\Coge\Sedi2019\"

        ElseIf VerSql = "2022" Then
            Perc = "C:\Coge\Sedi2022\"

        End If

        F_IndirizzoMdf = ""

        F_IndirizzoMdf = Perc


    End Function


    ''' <summary>
    ''' Returns the same folder as F_IndirizzoMdf for every VerSql value.
    ''' </summary>
    Function F_IndirizzoLdf() As String

        Dim Perc As String

        Perc = "C:\Coge\Sedi\"

        If VerSql = "2016" Then
            Perc = "C:\Coge\Sedi2016\"
        ElseIf VerSql = "2019" Then
            Perc = "C:\Coge\Sedi2019\"
        ElseIf VerSql = "2022" Then
            Perc = "C:\Coge\Sedi2022\"
        End If

        F_IndirizzoLdf = ""

        F_IndirizzoLdf = Perc


    End Function

End Module
