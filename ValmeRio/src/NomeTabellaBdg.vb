' Reads project facts through the shared ADO connection cn: title, number, start, end and
' extension dates, co-financing share, report counts, and the earliest and latest dates in the
' bookkeeping table named by NomeContabilità. It also builds a combined budget table for a main
' project and the projects linked to it. Queries are built as SQL text in shared string buffers
' (sql, TblInput, TblOutput) and run on keyset, pessimistic-lock recordsets, which are closed
' after the needed value is copied out. Lookups return an empty string or zero when IsNt rejects
' the project id or no row matches. Nome_TabellaBudgetRaggr also sets Id_Progetto and the
' Stringa_Unione* strings, which are ' or column = id' pieces ready to append after an existing
' WHERE condition.
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Module NomeTabellaBdg
    ''' <summary>
    ''' Main project id found by Nome_TabellaBudgetRaggr. Being module-level, it keeps its value
    ''' between calls and is reset to 0 only when the main project row cannot be read.
    ''' </summary>
    Dim C_ProgettoPrincipale As Integer
    Public NomeTabellaBudget As String
    ''' <summary>
    ''' Makes sure ProgettiTitoli exists and holds a copy of each Progetti row's id, idfinanziatore,
    ''' Type, Number and Description, stamped with the current NomePc. With On Error Resume Next, a
    ''' CREATE TABLE that fails because the table already exists is ignored and the insert still
    ''' runs, so the sub can be called again and again. Any other failure is skipped silently as
    ''' well.
    ''' </summary>
    Public Sub Agg_BudgetStoria()
        On Error Resume Next


        ' idAutonumber is filled by the identity and is the only NOT NULL column. The copied
        ' columns carry the same names as their Progetti sources.
        sql = "create table ProgettiTitoli ("
        sql = sql & vbCrLf & " idAutonumber int not null identity(1,1),"
        sql = sql & vbCrLf & " id int null,"
        sql = sql & vbCrLf & " idfinanziatore int null,"
        sql = sql & vbCrLf & " Type nvarchar(10) NULL,"
        sql = sql & vbCrLf & " Number nvarchar(30) null,"
        sql = sql & vbCrLf & " Description nvarchar(50) null,"
        sql = sql & vbCrLf & " NomePc nvarchar(200) null)"

        cn.Execute(sql)

        ' Only projects whose id is not yet in ProgettiTitoli are copied, so a rerun adds new
        ' projects without duplicating old ones. Rows already copied are not refreshed when
        ' Progetti changes.
        sql = "insert into ProgettiTitoli ("
        sql = sql & vbCrLf & " id ,"
        sql = sql & vbCrLf & " idfinanziatore,"
        sql = sql & vbCrLf & " Type,"
        sql = sql & vbCrLf & " Number ,"
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " NomePc)"
        sql = sql & vbCrLf & " select"
        sql = sql & vbCrLf & " id ,"
        sql = sql & vbCrLf & " idfinanziatore,"
        sql = sql & vbCrLf & " Type,"
        sql = sql & vbCrLf & " Number ,"
        sql = sql & vbCrLf & " Description,"
        ' NomePc is written as a literal with its single quotes doubled, so a value such as PC'1
        ' becomes 'PC''1' and the statement stays valid.
        sql = sql & vbCrLf & "'" & Replace(NomePc, "'", "''") & "'"
        sql = sql & vbCrLf & " from progetti P"
        sql = sql & vbCrLf & " where not exists (select id from Progettititoli PT where PT.id= p.id)"
        cn.Execute(sql)


    End Sub

    ''' <summary>
    ''' Counts the 'Report' rows of DateReport for the project whose IdData is earlier than the day
    ''' after DataFinePeriodo, so it covers everything up to the end of that day. Returns 0, the
    ''' default value, when IsNt rejects the project id.
    ''' </summary>
    Public Function Seleziona_InterimDef(ByRef C_Progetto As Double, ByRef DataFinePeriodo As Date) As Double

        If IsNt(C_Progetto) Then Exit Function

        Seleziona_InterimDef = 0
        Dim DataIniPeriodo As Date
        ' DateSerial rolls an overflowing day into the next month or year. An end date of 31 Dec
        ' 2023 gives DateSerial(2023, 12, 32) = 1 Jan 2024, so the strict < below still takes
        ' every row dated 31 Dec.
        DataIniPeriodo = DateSerial(Year(DataFinePeriodo), Month(DataFinePeriodo), Day(DataFinePeriodo) + 1)
        TblOutput = "SELECT count(IdData)as numeroRevisioni"
        TblOutput = TblOutput & "  FROM DateReport where DateReport.id = "
        TblOutput = TblOutput & C_Progetto
        TblOutput = TblOutput & " and DateReport.KindOfReport = "
        TblOutput = TblOutput & "'Report'"
        ' The cut-off literal comes from MinoreStringaData; Seleziona_Interim builds the same
        ' condition with an explicit CONVERT instead.
        TblOutput = TblOutput & " and DateReport.IdData < " & MinoreStringaData(DataIniPeriodo)
        ' rrcd22 is a shared recordset, so each branch below closes it before the function returns
        ' and another caller reuses it.
        rrcd22.Open(TblOutput, cn, adOpenKeyset, adLockPessimistic)
        ' A COUNT with no GROUP BY returns exactly one row, holding zero when nothing matches, so
        ' the value normally comes from the Else branch.
        If rrcd22.EOF Then
            Seleziona_InterimDef = 0
            rrcd22.Close()
        Else
            Seleziona_InterimDef = rrcd22.Fields("numeroRevisioni").Value
            rrcd22.Close()
        End If

    End Function


    ''' <summary>
    ''' Same count as Seleziona_InterimDef, but the cut-off date is sent as text through
    ''' CONVERT(DATETIME, ..., 102), and an empty result would give 1 instead of 0.
    ''' </summary>
    Public Function Seleziona_Interim(ByRef C_Progetto As Double, ByRef DataFinePeriodo As Date) As Double

        If IsNt(C_Progetto) Then Exit Function
        If IsNt(C_Progetto) Then
            Seleziona_Interim = 12
            Exit Function
        End If

        Dim DataIniPeriodo As Date
        ' Again the day after the period end: for 30 Apr 2024 it is 1 May 2024.
        DataIniPeriodo = DateSerial(Year(DataFinePeriodo), Month(DataFinePeriodo), Day(DataFinePeriodo) + 1)
        TblOutput = "SELECT count(IdData)as numeroRevisioni"
        TblOutput = TblOutput & "  FROM DateReport where DateReport.id = "
        TblOutput = TblOutput & C_Progetto
        TblOutput = TblOutput & " and DateReport.KindOfReport = "
        TblOutput = TblOutput & "'Report'"
        TblOutput = TblOutput & " and DateReport.IdData < "
        ' Year, month and day are joined without zero padding, so 1 May 2024 is sent as
        ' '2024-5-1'.
        TblOutput = TblOutput & "CONVERT(DATETIME, '" & Year(DataIniPeriodo) & "-" & Month(DataIniPeriodo) & "-" & Day(DataIniPeriodo) & "', 102)"
        rrcd22.Open(TblOutput, cn, adOpenKeyset, adLockPessimistic)
        If rrcd22.EOF Then
            Seleziona_Interim = 1
            rrcd22.Close()
        Else
            Seleziona_Interim = rrcd22.Fields("numeroRevisioni").Value
            rrcd22.Close()
        End If

    End Function
    ''' <summary>
    ''' Returns the titolobreve field of the project's Progetti row, or an empty string when IsNt
    ''' rejects the id or no row matches.
    ''' </summary>
    Public Function F_TitoloProgetto(ByRef C_Progetto As Double) As String
        Dim rsPr As New ADODB.Recordset
        F_TitoloProgetto = ""
        If IsNt(C_Progetto) Then Exit Function

        ' TblInput is a shared buffer that the other Progetti lookups and Nome_TabellaBudgetRaggr
        ' also overwrite, so its content holds only until the next such call.
        TblInput = "Select * from Progetti where id = " & C_Progetto
        With rsPr
            .Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then F_TitoloProgetto = .Fields("titolobreve").Value
            .Close()
        End With


    End Function
    ''' <summary>
    ''' Returns the earliest of the project's start date from F_DateStart and the first DataReport,
    ''' datatransazione and datafattura in the bookkeeping table. Example: start 1 Mar, first
    ''' transaction 20 Feb and first invoice 15 Feb give 15 Feb. A database error jumps to errore,
    ''' and the function then returns an empty string.
    ''' </summary>
    Public Function F_DataMinProgetto(ByRef C_Progetto As Double) As String
        Dim rsx As New ADODB.Recordset
        F_DataMinProgetto = ""
        Dim dataM As Date
        Dim datax As Date
        ' The start date is the baseline, and a bookkeeping date replaces it only when it is
        ' strictly earlier.
        dataM = F_DateStart(C_Progetto)


        With rsx

            On Error GoTo errore

            ' Only the first row of each ascending query is read. Null dates are left out, so that
            ' row holds the earliest date whenever one exists.
            .Open("Select DataReport as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto & " and DataReport is not null order by DataReport", cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    datax = .Fields("data").Value
                    If datax < dataM Then dataM = datax

                End If
            End If
            .Close()

            On Error GoTo errore

            ' Same scan for the transaction date. At this point dataM holds the smaller of the
            ' start date and the first report date.
            .Open("Select datatransazione as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto & " and datatransazione is not null order by datatransazione", cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    datax = .Fields("data").Value
                    If datax < dataM Then dataM = datax

                End If
            End If
            .Close()



            ' Last scan, for the invoice date, compared with the running minimum.
            .Open("Select datafattura as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto & " and datafattura is not null order by datafattura", cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    datax = .Fields("data").Value
                    If datax < dataM Then dataM = datax

                End If
            End If
            .Close()


        End With
        ' The Date becomes text in the current culture's format when it is assigned to the String
        ' result.
        If IsDate(dataM) Then F_DataMinProgetto = dataM

Exit Function

errore:
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the latest of the project's DataReport, datatransazione and datafattura values.
    ''' There is no baseline: dataM starts as the default Date, midnight of 1 Jan of year 1, and the
    ''' first query overwrites it directly. Errors return an empty string.
    ''' </summary>
    Public Function F_DataRepMaxProgetto(ByRef C_Progetto As Double) As String
        Dim rsx As New ADODB.Recordset
        F_DataRepMaxProgetto = ""
        Dim dataM As Date
        Dim datax As Date
        With rsx
            On Error GoTo errore

            ' This query has no IS NOT NULL filter. SQL Server sorts nulls last in descending
            ' order, so the first row holds the latest non-null date whenever the project has one.
            .Open("Select DataReport as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto & " order by DataReport Desc", cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    dataM = .Fields("data").Value

                End If
            End If
            .Close()

            On Error GoTo errore

            ' A later transaction or invoice date replaces the report date. With report 10 Jun,
            ' transaction 12 Jun and invoice 5 Jun, the result is 12 Jun.
            .Open("Select datatransazione as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto & " order by datatransazione DESC", cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    datax = .Fields("data").Value
                    If datax > dataM Then dataM = datax

                End If
            End If
            .Close()

            .Open("Select datafattura as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto & " order by datafattura DESC", cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    datax = .Fields("data").Value
                    If datax > dataM Then dataM = datax

                End If
            End If
            .Close()


        End With
        ' When no query yields a date, dataM still holds its default value, and that value is what
        ' gets converted to text.
        If IsDate(dataM) Then F_DataRepMaxProgetto = dataM

Exit Function

errore:
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the earlier of the project start date from F_DateStart and the first non-null
    ''' DataReport. Unlike F_DataMinProgetto, it ignores transaction and invoice dates and assigns
    ''' the result with no IsDate check.
    ''' </summary>
    Public Function F_DataRepMinProgetto(ByRef C_Progetto As Double) As String
        Dim rsx As New ADODB.Recordset
        F_DataRepMinProgetto = ""
        Dim dataM As Date
        Dim datax As Date
        dataM = F_DateStart(C_Progetto)
        With rsx
            On Error GoTo errore

            .Open("Select DataReport as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto & " and DataReport is not null order by DataReport", cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    datax = .Fields("data").Value
                    If datax < dataM Then dataM = datax

                End If
            End If
            .Close()


        End With

        F_DataRepMinProgetto = dataM

        Exit Function

errore:
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the latest DataReport of the project as text. It returns an empty string when there
    ''' are no rows, when the top row fails the IsNt check, or when a database error occurs.
    ''' </summary>
    Public Function F_DataMaxProgetto(ByRef C_Progetto As Double) As String
        F_DataMaxProgetto = ""
        Dim rsx As New ADODB.Recordset

        On Error GoTo errore

        With rsx

            ' Descending order on SQL Server puts nulls last, so the first row carries the latest
            ' report date whenever one exists.
            .Open("Select DataReport as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto & " order by DataReport desc", cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    F_DataMaxProgetto = .Fields("data").Value

                End If
            End If
            .Close()


        End With
        Exit Function

errore:
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the latest invoice date of the project. It leaves out every row whose transaction
    ''' also posts to one of the accounts returned by Id_contoApertura, Id_contoChiusuraP or
    ''' Id_contoChiusuraE. C_Progetto is passed ByVal here, unlike the other lookups. An error jumps
    ''' to label c, and the function returns an empty string.
    ''' </summary>
    Public Function F_DataMaxDocProgetto(ByVal C_Progetto As Double) As String
        F_DataMaxDocProgetto = ""
        Dim rsx As New ADODB.Recordset
        On Error GoTo c

        With rsx
            Dim stemp As String

            ' TOP 10 with descending order only trims the result; just the first row is read.
            stemp = "Select top 10 datafattura as Data  from " & NomeContabilità & " where idprogetto = " & C_Progetto
            stemp = stemp & " and (NOT EXISTS"
            ' The correlated subquery matches rows that share NumeroTransazione and idsede. The
            ' outer table has no alias, so the subquery refers to it by its full name. Example: a
            ' transaction with an expense row and a row on the account from Id_contoApertura is
            ' dropped entirely, both rows included.
            stemp = stemp & " (SELECT  * FROM  " & NomeContabilità & " AS B "
            stemp = stemp & "  WHERE"
            stemp = stemp & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            stemp = stemp & " and B.idsede = " & NomeContabilità & ".idsede"
            stemp = stemp & " and ("
            ' The three account ids are fetched while the string is built, one function call each.
            stemp = stemp & " b.idconto = " & Id_contoApertura()
            stemp = stemp & " or"
            stemp = stemp & " b.idconto = " & Id_contoChiusuraP()
            stemp = stemp & " or"
            stemp = stemp & " b.idconto = " & Id_contoChiusuraE()
            stemp = stemp & " )))  "
            stemp = stemp & " order by datafattura desc"


            .Open(stemp, cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("data").Value) Then
                    F_DataMaxDocProgetto = .Fields("data").Value

                End If
            End If
            .Close()


        End With
        Exit Function

c:
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the IdDateStart value of the project row as text, or an empty string for an id that
    ''' IsNt rejects or a missing row.
    ''' </summary>
    Public Function F_DataInizio(ByRef C_Progetto As Double) As String
        Dim rsPr As New ADODB.Recordset
        F_DataInizio = ""
        If IsNt(C_Progetto) Then Exit Function

        TblInput = "Select * from Progetti where id = " & C_Progetto
        With rsPr
            .Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then F_DataInizio = .Fields("IdDateStart").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the IdDateEnd value of the project row, with the same empty-string cases as
    ''' F_DataInizio.
    ''' </summary>
    Public Function F_DataFine(ByRef C_Progetto As Double) As String
        Dim rsPr As New ADODB.Recordset
        F_DataFine = ""
        If IsNt(C_Progetto) Then Exit Function

        TblInput = "Select * from Progetti where id = " & C_Progetto
        With rsPr
            .Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then F_DataFine = .Fields("IdDateEnd").Value
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Returns IdDateProroga, or an empty string when that field fails IsNt. AndAlso keeps the
    ''' field from being read when the recordset is at EOF.
    ''' </summary>
    Public Function F_DataProroga(ByRef C_Progetto As Double) As String
        Dim rsPr As New ADODB.Recordset
        F_DataProroga = ""
        If IsNt(C_Progetto) Then Exit Function

        TblInput = "Select * from Progetti where id = " & C_Progetto
        With rsPr
            .Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF AndAlso Not IsNt(.Fields("IdDateProroga").Value) Then F_DataProroga = .Fields("IdDateProroga").Value
            .Close()
        End With

    End Function

    ''' <summary>
    ''' Returns the project's Number with each underscore turned into a space, so AB_12_3 becomes AB
    ''' 12 3.
    ''' </summary>
    Public Function F_NumeroProgetto(ByRef C_Progetto As Double) As String
        Dim rsPr As New ADODB.Recordset
        F_NumeroProgetto = ""
        If IsNt(C_Progetto) Then Exit Function

        TblInput = "Select * from Progetti where id = " & C_Progetto
        With rsPr
            .Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then F_NumeroProgetto = Replace(.Fields("Number").Value, "_", " ")
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Returns Perc from BudgetsCoFinanziatori for the project and contact pair. It returns 0 when
    ''' either id fails IsNt or no row exists, and it uses the first returned row if several match.
    ''' </summary>
    Public Function F_QuotaCofinaziamento(ByRef C_Progetto As Double, ByRef C_Contatto As Double) As Decimal
        F_QuotaCofinaziamento = 0
        If IsNt(C_Progetto) Then Exit Function

        If IsNt(C_Contatto) Then Exit Function
        Dim rs As New ADODB.Recordset
        With rs
            sql = "select * from BudgetsCoFinanziatori"
            sql = sql & vbCrLf & " where idprogetto  =" & C_Progetto
            sql = sql & vbCrLf & " and idcontatto=" & C_Contatto
            .Open(sql, cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                F_QuotaCofinaziamento = .Fields("Perc").Value

            End If
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Builds a combined budget table for the group a project belongs to and returns its name:
    ''' 'Raggr' plus the main project's Description. A group is a main project plus the projects
    ''' linked to it in Progettitermine through idprogettoprincipale, and every copied row carries
    ''' the main project id in ID. It returns an empty string when the project is missing or in no
    ''' group, when the user declines, or when the main project row is missing.
    ''' </summary>
    Public Function Nome_TabellaBudgetRaggr(ByRef id As Double) As String
        Dim rs As New ADODB.Recordset
        Dim rsT As New ADODB.Recordset
        Dim ripFondi As New ADODB.Recordset

        On Error GoTo errore
        Nome_TabellaBudgetRaggr = ""
        ' The group flag and filter strings are cleared first, so a call that stops early leaves
        ' none from an earlier group. Stringa_UnionePP is cleared later, only when a group is
        ' built.
        S_Unione = False
        Stringa_Unione = ""
        Stringa_UnioneT = ""
        Stringa_UnioneC = ""
        Stringa_UnioneP = ""
        Stringa_UnioneID = ""
        Stringa_UnioneIDProg = ""
        Stringa_UnioneIDProposta = ""

        ' rs shows whether this project is a member. The left join keeps the project row even
        ' without a Progettitermine entry, leaving idprogettoprincipale null in that case.
        rs.Open("select *,idprogettoprincipale from progetti left join progettitermine on progetti.id = progettitermine.id where progetti.id = " & id, cn, adOpenKeyset, adLockPessimistic)
        sql = "select * from Progettitermine where idprogettoprincipale = " & id
        ' ripFondi shows whether this project is itself a main project, meaning other
        ' Progettitermine rows name it as idprogettoprincipale.
        ripFondi.Open(sql, cn, adOpenKeyset, adLockPessimistic)

        ' Unknown project id: both recordsets are closed before the message is shown.
        If rs.EOF Then
            rs.Close()
            ripFondi.Close()
            MsgBox(S_NoBudget())
            Nome_TabellaBudgetRaggr = ""
            Exit Function
        End If
        '' Inizio Raggruppamento

        If Not IsNt(rs.Fields("idprogettoprincipale").Value) Or Not ripFondi.EOF Then
            On Error GoTo errore

            ' A member takes the main id from its own link, and a main project takes it from the
            ' first linked row, which holds its own id. Example: project 9 linked to main 4 gives
            ' 4, and project 4 with members 9 and 11 also gives 4.
            If Not IsNt(rs.Fields("idprogettoprincipale").Value) Then
                C_ProgettoPrincipale = rs.Fields("idprogettoprincipale").Value
            Else
                If Not ripFondi.EOF Then
                    C_ProgettoPrincipale = ripFondi.Fields("idprogettoprincipale").Value
                End If
            End If

            ' These five shared message strings are set just before S_Ask() is called below.
            ITA = "Raggruppo i budget per la stampa del rendiconto?"
            ENG = "Should I group the budgets to print reports?"
            ESP = "Debo grupo los presupuestos para imprimir informes?"
            POR = "Devo grupo dos orçamentos para imprimir relatórios?"
            FRA = "Dois-je regrouper les budgets d'imprimer des rapports?"

            If IsNt(C_ProgettoPrincipale) Then
                rs.Close()
                ripFondi.Close()
                MsgBox(S_NoBudget())
                Nome_TabellaBudgetRaggr = ""
                Exit Function
            End If
            ' S_Unione was set to False at the start, so this branch is always taken and the user
            ' is always asked. Answering No goes to uscita, which returns an empty string.
            If S_Unione = False Then
                S_Unione = False
                Stringa_Unione = ""
                Stringa_UnioneT = ""
                Stringa_UnioneC = ""
                Stringa_UnioneP = ""
                Stringa_UnioneID = ""
                Stringa_UnioneIDProg = ""
                If MsgBox(S_Ask(), vbQuestion + vbYesNo) = vbNo Then GoTo uscita
            End If

            S_Unione = True

        End If

        ' A project that is neither a member nor a main project never sets S_Unione, so it returns
        ' an empty string here with no table built.
        rs.Close()
        ripFondi.Close()
        If S_Unione = False Then
            Exit Function
        End If

        ' rsT reads the main project. Its Description names the main project's own budget table
        ' and also forms the combined table's name.
        rsT.Open("select * from progetti where id = " & C_ProgettoPrincipale, cn, adOpenKeyset, adLockPessimistic)

        ' If the main project row is gone, the group state, C_ProgettoPrincipale included, is
        ' reset and an empty name is returned.
        If rsT.EOF Then
            rsT.Close()
            C_ProgettoPrincipale = 0
            S_Unione = False
            Stringa_Unione = ""
            Stringa_UnioneT = ""
            Stringa_UnioneC = ""
            Stringa_UnioneP = ""
            Stringa_UnioneID = ""
            Stringa_UnioneIDProg = ""
            Exit Function
        End If

        ' Example: a main project with Description Bdg4 gives the table RaggrBdg4, filled first
        ' from the table Bdg4.
        Nome_TabellaBudgetRaggr = "Raggr" & rsT.Fields("Description").Value
        TblInput = rsT.Fields("Description").Value
        rsT.Close()

        ' Dropping first makes each call rebuild the table from scratch. The error from dropping a
        ' table that does not exist yet is ignored, and then the normal handler is restored.
        On Error Resume Next

        cn.Execute("drop table " & Nome_TabellaBudgetRaggr)
        On Error GoTo errore


        ' Each source table is read by these same column names, so a column added here must also
        ' be added to the two insert statements below, in the same order.
        sql = " CREATE TABLE " & Nome_TabellaBudgetRaggr
        sql = sql & vbCrLf & "     ("
        sql = sql & vbCrLf & " ID int NULL,"
        sql = sql & vbCrLf & " IDConto int NULL,"
        sql = sql & vbCrLf & " IDValuta int NULL,"
        sql = sql & vbCrLf & " Numeroconto varchar(255) NULL,"
        sql = sql & vbCrLf & " Nomeconto varchar(255) NULL,"
        sql = sql & vbCrLf & " IDTipoConto int NULL,"
        sql = sql & vbCrLf & " ContoReport varchar(255) NULL,"
        sql = sql & vbCrLf & " Expenses_1_1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_2_1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_1_2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_2_2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_1_3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_2_3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_1_4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_2_4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_1_5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_2_5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_1_6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Expenses_2_6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_1_1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_2_1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_1_2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_2_2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_1_3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_2_3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_1_4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_2_4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_1_5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_2_5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_1_6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " euroexpenses_2_6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_1_1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_2_1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_1_2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_2_2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_1_3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_2_3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_1_4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_2_4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_1_5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_2_5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_1_6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budget_2_6 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budgetapproved Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Budgetproposal Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Revision1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Revision2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Revision3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Revision4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " Revision5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " BudgetRevised1 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " BudgetRevised2 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " BudgetRevised3 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " BudgetRevised4 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " BudgetRevised5 Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " PContribution int NULL,"
        sql = sql & vbCrLf & " O_Contribution int NULL,"
        ' The three share columns are NOT NULL with default 0, but the inserts copy them
        ' explicitly. A null in the source therefore makes the insert fail, and errore reports it.
        sql = sql & vbCrLf & " QuotaTerzi decimal(9, 2) not NULL default 0,"
        sql = sql & vbCrLf & " QuotaOng decimal(9, 2) not NULL default 0,"
        sql = sql & vbCrLf & " QuotaAltri decimal(9, 2) not NULL default 0"

        sql = sql & vbCrLf & " )"

        cn.Execute(sql)

        ' The main project's own rows are copied first, from its budget table named in TblInput.
        sql = " insert into " & Nome_TabellaBudgetRaggr
        sql = sql & vbCrLf & "     ("
        sql = sql & vbCrLf & " ID ,"
        sql = sql & vbCrLf & " IDConto ,"
        sql = sql & vbCrLf & " IDValuta ,"
        sql = sql & vbCrLf & " Numeroconto ,"
        sql = sql & vbCrLf & " Nomeconto ,"
        sql = sql & vbCrLf & " IDTipoConto ,"
        sql = sql & vbCrLf & " ContoReport ,"
        sql = sql & vbCrLf & " Expenses_1_1 ,"
        sql = sql & vbCrLf & " Expenses_2_1 ,"
        sql = sql & vbCrLf & " Expenses_1_2 ,"
        sql = sql & vbCrLf & " Expenses_2_2 ,"
        sql = sql & vbCrLf & " Expenses_1_3 ,"
        sql = sql & vbCrLf & " Expenses_2_3 ,"
        sql = sql & vbCrLf & " Expenses_1_4 ,"
        sql = sql & vbCrLf & " Expenses_2_4 ,"
        sql = sql & vbCrLf & " Expenses_1_5 ,"
        sql = sql & vbCrLf & " Expenses_2_5 ,"
        sql = sql & vbCrLf & " Expenses_1_6 ,"
        sql = sql & vbCrLf & " Expenses_2_6 ,"
        sql = sql & vbCrLf & " euroexpenses_1_1 ,"
        sql = sql & vbCrLf & " euroexpenses_2_1 ,"
        sql = sql & vbCrLf & " euroexpenses_1_2 ,"
        sql = sql & vbCrLf & " euroexpenses_2_2 ,"
        sql = sql & vbCrLf & " euroexpenses_1_3 ,"
        sql = sql & vbCrLf & " euroexpenses_2_3 ,"
        sql = sql & vbCrLf & " euroexpenses_1_4 ,"
        sql = sql & vbCrLf & " euroexpenses_2_4 ,"
        sql = sql & vbCrLf & " euroexpenses_1_5 ,"
        sql = sql & vbCrLf & " euroexpenses_2_5 ,"
        sql = sql & vbCrLf & " euroexpenses_1_6 ,"
        sql = sql & vbCrLf & " euroexpenses_2_6 ,"
        sql = sql & vbCrLf & " Budget_1_1 ,"
        sql = sql & vbCrLf & " Budget_2_1 ,"
        sql = sql & vbCrLf & " Budget_1_2 ,"
        sql = sql & vbCrLf & " Budget_2_2 ,"
        sql = sql & vbCrLf & " Budget_1_3 ,"
        sql = sql & vbCrLf & " Budget_2_3 ,"
        sql = sql & vbCrLf & " Budget_1_4 ,"
        sql = sql & vbCrLf & " Budget_2_4 ,"
        sql = sql & vbCrLf & " Budget_1_5 ,"
        sql = sql & vbCrLf & " Budget_2_5 ,"
        sql = sql & vbCrLf & " Budget_1_6 ,"
        sql = sql & vbCrLf & " Budget_2_6 ,"
        sql = sql & vbCrLf & " Budgetapproved ,"
        sql = sql & vbCrLf & " Budgetproposal ,"
        sql = sql & vbCrLf & " Revision1 ,"
        sql = sql & vbCrLf & " Revision2 ,"
        sql = sql & vbCrLf & " Revision3 ,"
        sql = sql & vbCrLf & " Revision4 ,"
        sql = sql & vbCrLf & " Revision5 ,"
        sql = sql & vbCrLf & " BudgetRevised1 ,"
        sql = sql & vbCrLf & " BudgetRevised2 ,"
        sql = sql & vbCrLf & " BudgetRevised3 ,"
        sql = sql & vbCrLf & " BudgetRevised4 ,"
        sql = sql & vbCrLf & " BudgetRevised5 ,"
        sql = sql & vbCrLf & " PContribution ,"
        sql = sql & vbCrLf & " O_Contribution, "
        sql = sql & vbCrLf & " QuotaTerzi,"
        sql = sql & vbCrLf & " QuotaOng,"
        sql = sql & vbCrLf & " QuotaAltri"

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " select "
        ' The main project's own accounts are filed under the main project id, the same id the
        ' loop below uses. Id_Progetto is set to the main project only after this insert.
        sql = sql & C_ProgettoPrincipale & ","
        sql = sql & vbCrLf & " IDConto ,"
        sql = sql & vbCrLf & " IDValuta ,"
        sql = sql & vbCrLf & " Numeroconto ,"
        sql = sql & vbCrLf & " Nomeconto ,"
        sql = sql & vbCrLf & " IDTipoConto ,"
        sql = sql & vbCrLf & " ContoReport ,"
        sql = sql & vbCrLf & " Expenses_1_1 ,"
        sql = sql & vbCrLf & " Expenses_2_1 ,"
        sql = sql & vbCrLf & " Expenses_1_2 ,"
        sql = sql & vbCrLf & " Expenses_2_2 ,"
        sql = sql & vbCrLf & " Expenses_1_3 ,"
        sql = sql & vbCrLf & " Expenses_2_3 ,"
        sql = sql & vbCrLf & " Expenses_1_4 ,"
        sql = sql & vbCrLf & " Expenses_2_4 ,"
        sql = sql & vbCrLf & " Expenses_1_5 ,"
        sql = sql & vbCrLf & " Expenses_2_5 ,"
        sql = sql & vbCrLf & " Expenses_1_6 ,"
        sql = sql & vbCrLf & " Expenses_2_6 ,"
        sql = sql & vbCrLf & " euroexpenses_1_1 ,"
        sql = sql & vbCrLf & " euroexpenses_2_1 ,"
        sql = sql & vbCrLf & " euroexpenses_1_2 ,"
        sql = sql & vbCrLf & " euroexpenses_2_2 ,"
        sql = sql & vbCrLf & " euroexpenses_1_3 ,"
        sql = sql & vbCrLf & " euroexpenses_2_3 ,"
        sql = sql & vbCrLf & " euroexpenses_1_4 ,"
        sql = sql & vbCrLf & " euroexpenses_2_4 ,"
        sql = sql & vbCrLf & " euroexpenses_1_5 ,"
        sql = sql & vbCrLf & " euroexpenses_2_5 ,"
        sql = sql & vbCrLf & " euroexpenses_1_6 ,"
        sql = sql & vbCrLf & " euroexpenses_2_6 ,"
        sql = sql & vbCrLf & " Budget_1_1 ,"
        sql = sql & vbCrLf & " Budget_2_1 ,"
        sql = sql & vbCrLf & " Budget_1_2 ,"
        sql = sql & vbCrLf & " Budget_2_2 ,"
        sql = sql & vbCrLf & " Budget_1_3 ,"
        sql = sql & vbCrLf & " Budget_2_3 ,"
        sql = sql & vbCrLf & " Budget_1_4 ,"
        sql = sql & vbCrLf & " Budget_2_4 ,"
        sql = sql & vbCrLf & " Budget_1_5 ,"
        sql = sql & vbCrLf & " Budget_2_5 ,"
        sql = sql & vbCrLf & " Budget_1_6 ,"
        sql = sql & vbCrLf & " Budget_2_6 ,"
        sql = sql & vbCrLf & " Budgetapproved ,"
        sql = sql & vbCrLf & " Budgetproposal ,"
        sql = sql & vbCrLf & " Revision1 ,"
        sql = sql & vbCrLf & " Revision2 ,"
        sql = sql & vbCrLf & " Revision3 ,"
        sql = sql & vbCrLf & " Revision4 ,"
        sql = sql & vbCrLf & " Revision5 ,"
        sql = sql & vbCrLf & " BudgetRevised1 ,"
        sql = sql & vbCrLf & " BudgetRevised2 ,"
        sql = sql & vbCrLf & " BudgetRevised3 ,"
        sql = sql & vbCrLf & " BudgetRevised4 ,"
        sql = sql & vbCrLf & " BudgetRevised5 ,"
        sql = sql & vbCrLf & " PContribution ,"
        sql = sql & vbCrLf & " O_Contribution ,"
        sql = sql & vbCrLf & " QuotaTerzi,"
        sql = sql & vbCrLf & " QuotaOng,"
        sql = sql & vbCrLf & " QuotaAltri"


        sql = sql & vbCrLf & " from "
        sql = sql & TblInput

        cn.Execute(sql)

        ''''''''''''''''''''''

        On Error GoTo errore
        ' Lists the projects whose Progettitermine row names the main project, with the
        ' Description that names each one's budget table.
        sql = "select progetti.id, progetti.Description, progettitermine.idprogettoprincipale "
        sql = sql & vbCrLf & " from progetti "
        sql = sql & vbCrLf & " inner join progettitermine on progetti.id = progettitermine.id "
        sql = sql & vbCrLf & " where progettitermine.idprogettoprincipale = " & C_ProgettoPrincipale

        rs.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        ' Id_Progetto is set to the main id here, and the loop stamps it into every member row.
        Id_Progetto = C_ProgettoPrincipale

        ' Only these four strings are cleared here. Stringa_UnioneC, Stringa_UnioneID,
        ' Stringa_UnioneIDProg and Stringa_UnioneIDProposta rely on the reset at the start of the
        ' function.
        Stringa_Unione = ""
        Stringa_UnioneT = ""
        Stringa_UnioneP = ""
        Stringa_UnionePP = ""
        ' First pass: each member appends ' or column = id' to every filter string. Example:
        ' members 9 and 11 give Stringa_Unione = ' or  idprogettorendiconto = 9 or
        ' idprogettorendiconto = 11'.
        Do While Not rs.EOF
            Stringa_Unione = Stringa_Unione & " or  idprogettorendiconto = " & rs.Fields("id").Value
            Stringa_UnioneP = Stringa_UnioneP & " or " & NomeContabilità & ".idprogetto = " & rs.Fields("id").Value
            Stringa_UnionePP = Stringa_UnionePP & " or P.idprogetto = " & rs.Fields("id").Value
            Stringa_UnioneC = Stringa_UnioneC & " or Conti.idprogetto = " & rs.Fields("id").Value
            Stringa_UnioneT = Stringa_UnioneT & " or ContiTitoli.idprogetto = " & rs.Fields("id").Value
            Stringa_UnioneID = Stringa_UnioneID & " or Progetti.ID = " & rs.Fields("id").Value
            Stringa_UnioneIDProg = Stringa_UnioneIDProg & " or idprogetto = " & rs.Fields("id").Value
            Stringa_UnioneIDProposta = Stringa_UnioneIDProposta & " or idproposta = " & rs.Fields("id").Value
            rs.MoveNext()
        Loop
        ' Rewinds the same keyset recordset for a second pass, which copies each member's budget
        ' rows.
        rs.MoveFirst()

        Do While Not rs.EOF

            TblInput = rs.Fields("Description").Value


            ' Opening the table name as a recordset tests whether the member's budget table can be
            ' read. On failure, salta resumes at lavoracariconti, which moves to the next member
            ' without an insert. Resume also clears the error so the handler works again for the
            ' next member.
            On Error GoTo salta
            rrcd20.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
            rrcd20.Close()
            ' After a successful test, the general handler is restored before the insert.
            On Error GoTo errore
            GoTo cariconti

salta:
            Resume lavoracariconti

cariconti:

            sql = " insert into " & Nome_TabellaBudgetRaggr
            sql = sql & vbCrLf & "     ("
            sql = sql & vbCrLf & " ID ,"
            sql = sql & vbCrLf & " IDConto ,"
            sql = sql & vbCrLf & " IDValuta ,"
            sql = sql & vbCrLf & " Numeroconto ,"
            sql = sql & vbCrLf & " Nomeconto ,"
            sql = sql & vbCrLf & " IDTipoConto ,"
            sql = sql & vbCrLf & " ContoReport ,"
            sql = sql & vbCrLf & " Expenses_1_1 ,"
            sql = sql & vbCrLf & " Expenses_2_1 ,"
            sql = sql & vbCrLf & " Expenses_1_2 ,"
            sql = sql & vbCrLf & " Expenses_2_2 ,"
            sql = sql & vbCrLf & " Expenses_1_3 ,"
            sql = sql & vbCrLf & " Expenses_2_3 ,"
            sql = sql & vbCrLf & " Expenses_1_4 ,"
            sql = sql & vbCrLf & " Expenses_2_4 ,"
            sql = sql & vbCrLf & " Expenses_1_5 ,"
            sql = sql & vbCrLf & " Expenses_2_5 ,"
            sql = sql & vbCrLf & " Expenses_1_6 ,"
            sql = sql & vbCrLf & " Expenses_2_6 ,"
            sql = sql & vbCrLf & " euroexpenses_1_1 ,"
            sql = sql & vbCrLf & " euroexpenses_2_1 ,"
            sql = sql & vbCrLf & " euroexpenses_1_2 ,"
            sql = sql & vbCrLf & " euroexpenses_2_2 ,"
            sql = sql & vbCrLf & " euroexpenses_1_3 ,"
            sql = sql & vbCrLf & " euroexpenses_2_3 ,"
            sql = sql & vbCrLf & " euroexpenses_1_4 ,"
            sql = sql & vbCrLf & " euroexpenses_2_4 ,"
            sql = sql & vbCrLf & " euroexpenses_1_5 ,"
            sql = sql & vbCrLf & " euroexpenses_2_5 ,"
            sql = sql & vbCrLf & " euroexpenses_1_6 ,"
            sql = sql & vbCrLf & " euroexpenses_2_6 ,"
            sql = sql & vbCrLf & " Budget_1_1 ,"
            sql = sql & vbCrLf & " Budget_2_1 ,"
            sql = sql & vbCrLf & " Budget_1_2 ,"
            sql = sql & vbCrLf & " Budget_2_2 ,"
            sql = sql & vbCrLf & " Budget_1_3 ,"
            sql = sql & vbCrLf & " Budget_2_3 ,"
            sql = sql & vbCrLf & " Budget_1_4 ,"
            sql = sql & vbCrLf & " Budget_2_4 ,"
            sql = sql & vbCrLf & " Budget_1_5 ,"
            sql = sql & vbCrLf & " Budget_2_5 ,"
            sql = sql & vbCrLf & " Budget_1_6 ,"
            sql = sql & vbCrLf & " Budget_2_6 ,"
            sql = sql & vbCrLf & " Budgetapproved ,"
            sql = sql & vbCrLf & " Budgetproposal ,"
            sql = sql & vbCrLf & " Revision1 ,"
            sql = sql & vbCrLf & " Revision2 ,"
            sql = sql & vbCrLf & " Revision3 ,"
            sql = sql & vbCrLf & " Revision4 ,"
            sql = sql & vbCrLf & " Revision5 ,"
            sql = sql & vbCrLf & " BudgetRevised1 ,"
            sql = sql & vbCrLf & " BudgetRevised2 ,"
            sql = sql & vbCrLf & " BudgetRevised3 ,"
            sql = sql & vbCrLf & " BudgetRevised4 ,"
            sql = sql & vbCrLf & " BudgetRevised5 ,"
            sql = sql & vbCrLf & " PContribution ,"
            sql = sql & vbCrLf & " O_Contribution, "
            sql = sql & vbCrLf & " QuotaTerzi,"
            sql = sql & vbCrLf & " QuotaOng,"
            sql = sql & vbCrLf & " QuotaAltri"

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " select "
            ' Member rows get the main project id rather than their own, so the combined table
            ' holds one id for the whole group.
            sql = sql & Id_Progetto & ","
            sql = sql & vbCrLf & " IDConto ,"
            sql = sql & vbCrLf & " IDValuta ,"
            sql = sql & vbCrLf & " Numeroconto ,"
            sql = sql & vbCrLf & " Nomeconto ,"
            sql = sql & vbCrLf & " IDTipoConto ,"
            sql = sql & vbCrLf & " ContoReport ,"
            sql = sql & vbCrLf & " Expenses_1_1 ,"
            sql = sql & vbCrLf & " Expenses_2_1 ,"
            sql = sql & vbCrLf & " Expenses_1_2 ,"
            sql = sql & vbCrLf & " Expenses_2_2 ,"
            sql = sql & vbCrLf & " Expenses_1_3 ,"
            sql = sql & vbCrLf & " Expenses_2_3 ,"
            sql = sql & vbCrLf & " Expenses_1_4 ,"
            sql = sql & vbCrLf & " Expenses_2_4 ,"
            sql = sql & vbCrLf & " Expenses_1_5 ,"
            sql = sql & vbCrLf & " Expenses_2_5 ,"
            sql = sql & vbCrLf & " Expenses_1_6 ,"
            sql = sql & vbCrLf & " Expenses_2_6 ,"
            sql = sql & vbCrLf & " euroexpenses_1_1 ,"
            sql = sql & vbCrLf & " euroexpenses_2_1 ,"
            sql = sql & vbCrLf & " euroexpenses_1_2 ,"
            sql = sql & vbCrLf & " euroexpenses_2_2 ,"
            sql = sql & vbCrLf & " euroexpenses_1_3 ,"
            sql = sql & vbCrLf & " euroexpenses_2_3 ,"
            sql = sql & vbCrLf & " euroexpenses_1_4 ,"
            sql = sql & vbCrLf & " euroexpenses_2_4 ,"
            sql = sql & vbCrLf & " euroexpenses_1_5 ,"
            sql = sql & vbCrLf & " euroexpenses_2_5 ,"
            sql = sql & vbCrLf & " euroexpenses_1_6 ,"
            sql = sql & vbCrLf & " euroexpenses_2_6 ,"
            sql = sql & vbCrLf & " Budget_1_1 ,"
            sql = sql & vbCrLf & " Budget_2_1 ,"
            sql = sql & vbCrLf & " Budget_1_2 ,"
            sql = sql & vbCrLf & " Budget_2_2 ,"
            sql = sql & vbCrLf & " Budget_1_3 ,"
            sql = sql & vbCrLf & " Budget_2_3 ,"
            sql = sql & vbCrLf & " Budget_1_4 ,"
            sql = sql & vbCrLf & " Budget_2_4 ,"
            sql = sql & vbCrLf & " Budget_1_5 ,"
            sql = sql & vbCrLf & " Budget_2_5 ,"
            sql = sql & vbCrLf & " Budget_1_6 ,"
            sql = sql & vbCrLf & " Budget_2_6 ,"
            sql = sql & vbCrLf & " Budgetapproved ,"
            sql = sql & vbCrLf & " Budgetproposal ,"
            sql = sql & vbCrLf & " Revision1 ,"
            sql = sql & vbCrLf & " Revision2 ,"
            sql = sql & vbCrLf & " Revision3 ,"
            sql = sql & vbCrLf & " Revision4 ,"
            sql = sql & vbCrLf & " Revision5 ,"
            sql = sql & vbCrLf & " BudgetRevised1 ,"
            sql = sql & vbCrLf & " BudgetRevised2 ,"
            sql = sql & vbCrLf & " BudgetRevised3 ,"
            sql = sql & vbCrLf & " BudgetRevised4 ,"
            sql = sql & vbCrLf & " BudgetRevised5 ,"
            sql = sql & vbCrLf & " PContribution ,"
            sql = sql & vbCrLf & " O_Contribution ,"
            sql = sql & vbCrLf & " QuotaTerzi,"
            sql = sql & vbCrLf & " QuotaOng,"
            sql = sql & vbCrLf & " QuotaAltri"


            sql = sql & vbCrLf & " from "
            sql = sql & TblInput

            ' An insert error goes to errore, which shows the message and uses Resume Next to
            ' carry on with the next member.
            cn.Execute(sql)
lavoracariconti:
            rs.MoveNext()
        Loop
        ' The returned name is the one set from the main project's Description, even when some
        ' inserts failed and were only reported.
        rs.Close()
        Exit Function

' Reached only when the user declines grouping; both recordsets are still open at that point and
' are closed here.
uscita:
        rs.Close()
        ripFondi.Close()
        Exit Function

' Any error under this handler is shown to the user and execution continues with the following
' statement, so a failed create or insert does not stop the function.
errore:
        MsgBox(Err.Description)
        Resume Next

    End Function

End Module
