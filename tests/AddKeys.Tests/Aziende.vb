Imports ADODB

''' <summary>
''' Company databases for the tests, made as the suite makes them: the registry by 009's own
''' CreaDBTemp, the database by CREATE DATABASE as 008's CreaDbSql.CreaDB sends it, its Acquisti
''' and Transfershq tables by the statements of 007's CreaTabelle_14, its head office (sede), and
''' the row in cogedatiazienda.link_programma.
''' </summary>
Friend Module Aziende
    ''' <summary>The keys that AggiungiClustered gives Acquisti, by column name.</summary>
    Friend ReadOnly ChiaviAcquisti As String() = {"DataReport", "DataTransazione", "IdAcquisto", "IDContatto", "IDConto", "IdContoIva", "IdProgetto", "IdProgettoAdmin", "IdSede", "IdSedeAmm", "IdSedeLocale", "IdValuta", "NumeroTransazione"}

    Private Const Acquisti As String = "CREATE TABLE  Acquisti( IdAutonumber int NOT NULL  IDENTITY(1,1) ,IdAcquisto int NULL ,IDContatto int NULL ,IDConto int NULL ,DataTransazione datetime NULL ,DataReport datetime NULL ,NumeroTransazione int NULL ,IdSede int NULL ,IdValuta int NULL ,ComodoAutoNumberSede int NULL ,idSedeLocale int NULL ,IdProgetto int NULL ,ImportoAcquisto float   NULL ,Arrotondamento Decimal (18,2) NULL  ,Description nvarchar (60)  NULL ,Ref_Nr nvarchar (50)  NULL ,IdSedeAmm int NULL ,IdProgettoAdmin int NOT NULL  DEFAULT (0) ,Vat DECIMAL (18,2)  NULL ,IdContoIva int NULL ,Iva DECIMAL (18,2)  NULL )"

    Private Const Transfershq As String = "CREATE TABLE  Transfershq( ID int NULL ,IdDate datetime NULL ,GrossTransferred float   NULL ,TransferCharges float   NULL ,NetTransferred float   NULL ,GrossBirr float   NULL ,BankCharges float   NULL ,Received float   NULL ,ExchangeRate float   NULL ,NumeroTransazione int NULL ,IdProgetto int NULL ,IDContoBanca int NULL ,IDContoSpese int NULL ,Valuta int NULL ,ExchangeRateAltraValuta float   NULL ,AmountInCurrency float   NULL ,TransferChargesAV float   NULL ,ValutaCaricata int NULL ,IdSede int NULL ,IdAutoNumber int NOT NULL  IDENTITY(1,1) ,IdSede1 int NULL ,ComodoAutoNumberSede int NULL ,idSedeLocale int NULL ,idgruppo1 int NULL ,idgruppo2 int NULL ,idgruppo3 int NULL ,IdSedeAmm int NULL ,IdProgettoAdmin int NOT NULL  DEFAULT (0) ,numerotransazionedc int NULL ,DCambio DECIMAL (18,2)  NULL ,IDContoDC int NULL ,IdDestinazione int NULL ,IdOrigine int NULL )"

    ''' <summary>Makes a company database with a unique name, holding Acquisti without keys.</summary>
    Friend Function NuovaAzienda(ParamArray altre As String()) As String
        Dim nome = "CogeDatiK" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Dim c As New Connection
        c.Open(Leggi_Server() & "DATABase=master")
        c.Execute("CREATE DATABASE [" & nome & "]")
        c.Close()
        c.Open(ConnServer & "DATABase=" & nome)
        c.Execute(Acquisti)
        c.Execute(Transfershq)
        c.Execute("CREATE TABLE sede (IdSede int NULL, Città nvarchar(50) NULL, IdStato int NULL)")
        c.Execute("INSERT INTO sede (IdSede, Città, IdStato) VALUES (1, 'Roma', 1)")
        For Each s In altre
            c.Execute(s)
        Next
        c.Close()
        Return nome
    End Function

    ''' <summary>Registers the company in cogedatiazienda.link_programma, made first by CreaDBTemp.</summary>
    Friend Sub Registra(nome As String)
        Leggi_ServerLocal()
        CreaDBTemp()
        Dim c As New Connection, rs As New Recordset
        c.Open(Leggi_Server() & "DATABase=cogedatiazienda")
        rs.Open("select * from link_programma where 1 = 0", c, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rs.AddNew()
        rs.Fields("NomeAzienda").Value = "Azienda " & nome
        rs.Fields("dbname").Value = nome
        rs.Fields("Stringa_connessione_sql").Value = nome
        rs.Update()
        rs.Close()
        c.Close()
    End Sub

    ''' <summary>Drops the company database and its registration.</summary>
    Friend Sub Elimina(nome As String)
        Dim c As New Connection, rs As New Recordset
        Leggi_ServerLocal()
        CreaDBTemp()
        c.Open(Leggi_Server() & "DATABase=cogedatiazienda")
        rs.Open("select * from link_programma", c, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While Not rs.EOF
            If String.Equals(CStr(rs.Fields("dbname").Value), nome, StringComparison.OrdinalIgnoreCase) Then rs.Delete()
            rs.MoveNext()
        End While
        rs.Close()
        c.Close()
        c.Open(ConnServer & "DATABase=master")
        c.Execute("DROP DATABASE [" & nome & "]")
        c.Close()
    End Sub

    ''' <summary>Rows of a query on the company database, each as one text of its fields.</summary>
    Friend Function Righe(nome As String, query As String) As List(Of String)
        Dim c As New Connection, rs As New Recordset, l As New List(Of String)
        c.Open(Leggi_Server() & "DATABase=" & nome)
        rs.Open(query, c, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While Not rs.EOF
            Dim f As New List(Of String)
            For i = 0 To rs.Fields.Count - 1
                f.Add(CStr(If(IsDBNull(rs.Fields(i).Value), "", rs.Fields(i).Value)))
            Next
            l.Add(String.Join("|", f))
            rs.MoveNext()
        End While
        rs.Close()
        c.Close()
        Return l
    End Function

    ''' <summary>
    ''' The keys of Acquisti among those AggiungiClustered makes: a key is there when SQL Server
    ''' can rebuild it in place, as Add_Index's first statement does.
    ''' </summary>
    Friend Function Chiavi(nome As String) As List(Of String)
        Dim c As New Connection, l As New List(Of String)
        c.Open(Leggi_Server() & "DATABase=" & nome)
        For Each k In ChiaviAcquisti
            Try
                c.Execute("CREATE NONCLUSTERED INDEX [" & k & "] ON [Acquisti] ([" & k & "] ASC) WITH (DROP_EXISTING = ON)")
                l.Add(k)
            Catch ex As Exception
            End Try
        Next
        c.Close()
        Return l
    End Function

    ''' <summary>Opens cn on the company as Avvio_Shown does before it calls Esegui.</summary>
    Friend Sub ApriAzienda(nome As String)
        Nome_Db = nome
        cn.Open(Leggi_Server() & "Database=" & nome)
    End Sub
End Module
