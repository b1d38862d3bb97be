' Sets up a projects reporting table and an expense-type lookup table on the cn_Synchro
' connection, then fills the lookup with nine fixed ID/description rows. Because errors are
' ignored, a CREATE TABLE that fails, for example when the table already exists, does not stop the
' seeding, so the routine can run repeatedly. Each seed row is written through the shared
' recordset rrcd1, which is opened, checked, written if empty, and closed before the next ID. The
' tables must be created before the seeding, since each seed step queries ProgetiTipoSpesa.
Partial Module EsportaInArchivio1

    Private Sub CreaPogettiTipiOneri()
        ' Any failing statement is skipped and execution moves on to the next line, so later steps
        ' run even when earlier ones fail.
        On Error Resume Next
        sql = " CREATE TABLE  ProgettiReports("
        ' The identity column gives server-generated values starting at 1 and rising by 1, while
        ' ID has no default and must be supplied by whoever inserts.
        sql = sql & vbCrLf & " IDAutonumber int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " ID int NOT NULL,"
        sql = sql & vbCrLf & " StartDate smalldatetime null,"
        sql = sql & vbCrLf & " EndDate smalldatetime null,"
        sql = sql & vbCrLf & " ReportDate smalldatetime null,"
        sql = sql & vbCrLf & " CashDate smalldatetime null,"
        sql = sql & vbCrLf & " IdValuta int null,"
        ' decimal(18,2) keeps two decimal places, so a value such as 1234.567 is stored as
        ' 1234.57.
        sql = sql & vbCrLf & " Spent decimal(18,2) null,"
        sql = sql & vbCrLf & " SpentEuro decimal(18,2) null,"
        sql = sql & vbCrLf & " FundsRequest decimal(18,2) null,"
        sql = sql & vbCrLf & " CashRequest decimal(18,2) null"
        sql = sql & vbCrLf & " )"
        cn_Synchro.Execute(sql)
        ' This table declares no key or unique constraint, so IDs stay unique only through the
        ' existence checks below.
        sql = " CREATE TABLE  ProgetiTipoSpesa("
        sql = sql & vbCrLf & " ID int NOT NULL,"
        sql = sql & vbCrLf & " Descrizione nvarchar(60)  NULL"
        sql = sql & vbCrLf & " )"
        cn_Synchro.Execute(sql)

        With rrcd1
            ' The query filters on a single ID, so EOF means that ID is absent. The keyset cursor
            ' and pessimistic lock make the recordset writable for AddNew and Update.
            .Open("Select * from ProgetiTipoSpesa where id = 1", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A row is inserted only when it is missing, so reruns add no duplicates, and an
            ' existing row keeps its description even if the text differs.
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 1
                .Fields("descrizione").Value = "Oneri Personale Espatriato"
                .Update()
            End If
            ' Closing is required before the same rrcd1 object is reopened with the next query.
            .Close()
        End With

        With rrcd1
            .Open("Select * from ProgetiTipoSpesa where id = 2", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 2
                .Fields("descrizione").Value = "Oneri Personale Locale"
                .Update()
            End If
            .Close()
        End With

        With rrcd1
            ' Every block repeats the same check-then-insert pattern, with the ID in the query
            ' matching the ID written.
            .Open("Select * from ProgetiTipoSpesa where id = 3", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 3
                .Fields("descrizione").Value = "Oneri Diretti in Loco - Escluso personale"
                .Update()
            End If
            .Close()
        End With

        With rrcd1
            .Open("Select * from ProgetiTipoSpesa where id = 4", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 4
                .Fields("descrizione").Value = "Oneri Diretti in Sede - Escluso personale"
                .Update()
            End If
            .Close()
        End With

        With rrcd1
            .Open("Select * from ProgetiTipoSpesa where id = 5", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 5
                .Fields("descrizione").Value = "Affitti in Loco"
                .Update()
            End If
            .Close()
        End With

        With rrcd1
            .Open("Select * from ProgetiTipoSpesa where id = 6", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 6
                .Fields("descrizione").Value = "Oneri di Struttura Loco"
                .Update()
            End If
            .Close()
        End With

        With rrcd1
            .Open("Select * from ProgetiTipoSpesa where id = 7", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 7
                .Fields("descrizione").Value = "Oneri Valorizzati - Escluso personale"
                .Update()
            End If
            .Close()
        End With

        With rrcd1
            .Open("Select * from ProgetiTipoSpesa where id = 8", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 8
                .Fields("descrizione").Value = "Oneri Struttura in Loco"
                .Update()
            End If
            .Close()
        End With

        With rrcd1
            ' This is the last of the nine seed IDs, and after it rrcd1 is left closed.
            .Open("Select * from ProgetiTipoSpesa where id = 9", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 9
                .Fields("descrizione").Value = "Oneri Struttura in Sede"
                .Update()
            End If
            .Close()
        End With

    End Sub

End Module
