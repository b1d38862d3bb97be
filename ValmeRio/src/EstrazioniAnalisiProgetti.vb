' Builds report tables of project spending and budget figures in the database reached through
' cn_temp. Each loader refreshes the partial project extractions through
' StampeBilanci1_14.EstrazioniParzialiProgetti, opens the temp connection, drops and recreates its
' target table, then runs a query over progetti and partitadoppia on cn. Each result row is copied
' into the new table through rrcd1, with per-project amounts from StampaRicevuta lookups and
' F_ValoreBudgetEuro. The two fields below carry the progress-bar step and position through the
' copy loop. Every loader uses the shared sql string and the recordsets rrcd0 and rrcd1, and ends
' by calling Close_rrcd.
Imports ADODB

Module EstrazioniAnalisiProgetti
    ''' <summary>
    ''' Running position of Avvia_Bilanci.ProgressBar1, shared by all four loaders. It is reset to 0
    ''' at the start of each copy loop whose query returned rows.
    ''' </summary>
    Dim PP As Double
    ''' <summary>
    ''' Bar increment per copied row: the bar's Maximum divided by the row count of the current
    ''' query.
    ''' </summary>
    Dim P As Double

    ''' <summary>
    ''' Fills EstrazioneSpesoProgetti with one row per project and transaction year, leaving out
    ''' project 10000001. When Anno is given, only postings dated in that year count, and the WHERE
    ''' test on M.DataTransazione then also drops projects that have no posting at all.
    ''' </summary>
    Public Sub CaricaEstrazioneSpesoProgetti(Optional ByRef Anno As Integer = 0, Optional ByRef AnnoFine As Integer = 0)
        ' Resume Next covers only the DROP below, so a DROP on a table that does not exist does
        ' not stop the CREATE. From the CREATE on, any other failure in the method, such as a
        ' text too long for its column, reaches the caller.
        On Error Resume Next
        ' Wrapping Anno in parentheses passes a copy, so EstrazioniParzialiProgetti cannot change
        ' the caller's ByRef year. When IsNt reports no year, 0 is passed instead.
        If IsNothing.IsNt(Anno) = False Then
            StampeBilanci1_14.EstrazioniParzialiProgetti((Anno))
        Else
            StampeBilanci1_14.EstrazioniParzialiProgetti(0)
        End If

        ' Apri_SCTemp runs before the DROP and CREATE sent through EseguiSqlCommTmp, and before
        ' rrcd1 opens the new table on cn_temp.
        Call ApriDbSede.Apri_SCTemp()

        sql = " DROP Table [EstrazioneSpesoProgetti]  "
        Call EseguiSqlCommTmp(sql)
        On Error GoTo 0

        ' The table is rebuilt on every call, so rows from an earlier run never remain.
        ' Identity(1,1) numbers rows in insertion order, and the Decimal(9,2) quota columns hold
        ' at most 9999999.99.
        sql = " CREATE Table [EstrazioneSpesoProgetti]  ("
        sql = sql & vbCrLf & " IdAutonumber int not null Identity(1,1), "
        sql = sql & vbCrLf & " TitoloBreve nvarchar(50) null,"
        sql = sql & vbCrLf & " Anno int Null, "
        sql = sql & vbCrLf & " Donor nvarchar(20) Null, "
        sql = sql & vbCrLf & " IdDateStart smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateProroga smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateEnd smalldatetime  Null,"
        sql = sql & vbCrLf & " quotaong Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaTerzi Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaVal Decimal(9,2) not null default 0, "


        sql = sql & vbCrLf & " IdProgetto Int Null,"
        sql = sql & vbCrLf & " BudgetRealizzato Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " ImponibileForfait Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " percForfait Decimal(9,2) not null default 0)"

        Call EseguiSqlCommTmp(sql)

        ' Grouping by the posting year plus the project columns gives one row per project per year
        ' in which it has postings. For example, a project with postings in 2021 and 2022 and no
        ' year filter yields two rows, with Anno 2021 and 2022. With no filter, the left join also
        ' returns a project with no postings once, with Anno null.
        sql = " SELECT "
        sql = sql & vbCrLf & " Year(datatransazione) as Anno, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd,"
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progetti.id"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti  left JOIN"
        sql = sql & vbCrLf & " partitadoppia as M ON M.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & " where "
        ' Leaves out the single project with id 10000001. The other loaders instead keep only ids
        ' above that value.
        sql = sql & vbCrLf & " not progetti.id = 10000001 "
        ' Anno is an Integer, so it enters the SQL as a bare number such as 2023, with no quoting.
        If IsNothing.IsNt(Anno) = False Then
            sql = sql & vbCrLf & " and  YEAR(M.DataTransazione) = " & Anno
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " Year(datatransazione), "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal"

        ' rrcd1 opens the table just created, through cn_temp, with a keyset cursor and
        ' pessimistic locking so that AddNew and Update can write to it. rrcd0 reads the query
        ' through the main connection cn.
        rrcd1.Open("estrazionespesoprogetti", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The step is computed only when the query returned rows, which also keeps RecordCount
            ' above zero for the division. On an empty result the loop is skipped and the bar is
            ' never shown.
            If Not .EOF Then
                PP = 0
                P = 0
                ' Moving to the last row and back makes the cursor reach every row before
                ' RecordCount is read. MoveFirst then puts the cursor back at the start for the
                ' loop.
                .MoveLast()
                ' For example, a Maximum of 100 and 40 rows give P = 2.5, so PP reaches 100 after
                ' the 40th row.
                P = Avvia_Bilanci.ProgressBar1.Maximum / .RecordCount
                .MoveFirst()
                Avvia_Bilanci.ProgressBar1.Visible = True
            End If
            Do While Not .EOF

                ' Each source row becomes one new target row. Dates and quota columns are copied
                ' as they are, and the query's id goes into idprogetto.
                rrcd1.AddNew()
                rrcd1.Fields("Anno").Value = .Fields("Anno").Value
                rrcd1.Fields("iddatestart").Value = .Fields("iddatestart").Value
                rrcd1.Fields("IdDateProroga").Value = .Fields("IdDateProroga").Value
                rrcd1.Fields("iddateend").Value = .Fields("iddateend").Value
                rrcd1.Fields("QuotaOng").Value = .Fields("QuotaOng").Value
                rrcd1.Fields("QuotaTerzi").Value = .Fields("QuotaTerzi").Value
                rrcd1.Fields("QuotaVal").Value = .Fields("QuotaVal").Value
                rrcd1.Fields("idprogetto").Value = .Fields("id").Value

                ' These lookups take only the project id, plus a 0 where they take a second
                ' argument. So every year row of the same project gets the same title, donor and
                ' flat-rate figures.
                rrcd1.Fields("titolobreve").Value = StampaRicevuta.F_TitoloBreve(.Fields("id").Value)
                rrcd1.Fields("Donor").Value = StampaRicevuta.F_Donor(.Fields("id").Value)
                rrcd1.Fields("BudgetRealizzato").Value = StampaRicevuta.F_BudgetRealizzato(.Fields("id").Value, 0)
                rrcd1.Fields("ImponibileForfait").Value = StampaRicevuta.F_ImponibileForfait(.Fields("id").Value, 0)
                rrcd1.Fields("PercForfait").Value = StampaRicevuta.F_PercForfait(.Fields("id").Value)

                ' Update writes each row as soon as it is filled, one write per source row.
                rrcd1.Update()
                ' If one more step would go past Maximum, PP restarts at 0, so the value given to
                ' the bar never exceeds Maximum. With exact steps, the last row lands on Maximum
                ' itself.
                If PP + P > Avvia_Bilanci.ProgressBar1.Maximum Then
                    PP = 0
                End If

                PP = PP + P
                Avvia_Bilanci.ProgressBar1.Value = PP
                .MoveNext()

            Loop
            ' Only rrcd0 is closed inside the With block. rrcd1 stays open until Close_rrcd at the
            ' end.
            .Close()
        End With

        ' The bar is hidden in every case, including when the query returned no rows and the bar
        ' was never shown.
        Avvia_Bilanci.ProgressBar1.Visible = False


        ' Close_rrcd is reached only on the normal path. An error raised after On Error GoTo 0
        ' leaves the method before this call.
        Call Close_rrcd()

    End Sub
    ''' <summary>
    ''' Fills EstrazioneSpesoEBudget with one row per project, posting year and IdStato, for ids
    ''' above 10000001, adding budget, funds, income and contribution totals. The year parameters
    ''' are tested in the order Anno, AnnoSolo, AnnoFine, AnnoAncora, and only the first one given
    ''' sets the filter.
    ''' </summary>
    Public Sub CaricaEstrazioneSpesoEBudgetProgetti(Optional ByRef Anno As Integer = 0, Optional ByRef AnnoSolo As Integer = 0, Optional ByRef AnnoFine As Integer = 0, Optional ByRef AnnoAncora As Integer = 0)
        If IsNothing.IsNt(Anno) = False Then
            StampeBilanci1_14.EstrazioniParzialiProgetti((Anno))
        Else
            StampeBilanci1_14.EstrazioniParzialiProgetti(0)
        End If

        Call ApriDbSede.Apri_SCTemp()
        ' Resume Next starts only after Apri_SCTemp here, so a failure in the first calls reaches
        ' the caller, while a DROP on a missing table is skipped. On Error GoTo 0 restores normal
        ' handling before the CREATE.
        On Error Resume Next

        sql = " DROP Table [EstrazioneSpesoEBudget] "
        Call EseguiSqlCommTmp(sql)
        On Error GoTo 0

        sql = " CREATE Table [EstrazioneSpesoEBudget]  ("
        sql = sql & vbCrLf & " IdAutonumber int not null Identity(1,1), "
        sql = sql & vbCrLf & " IdStato int not null default 1, "
        sql = sql & vbCrLf & " TitoloBreve nvarchar(50) null,"
        sql = sql & vbCrLf & " Anno int null,"
        sql = sql & vbCrLf & " Donor nvarchar(20) Null, "
        sql = sql & vbCrLf & " Budget Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " IdDateStart smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateEnd smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateProroga smalldatetime  Null, "
        sql = sql & vbCrLf & " BudgetRealizzato Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " ImponibileForfait Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " percForfait Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " quotaong Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaTerzi Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaVal Decimal(9,2) not null default 0,"
        sql = sql & vbCrLf & " Idprogetto  Int Null, "
        sql = sql & vbCrLf & " FondiInviati Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondiRicevuti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " Introiti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " PagatoLoco Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoOng Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoONG Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoTerzi Decimal(18,2) not null default 0)"

        Call EseguiSqlCommTmp(sql)

        ' Without a year filter, the left joins keep projects that have no postings or no
        ' progettitermine row, and those rows get a null Anno or IdStato.
        sql = " SELECT "
        sql = sql & vbCrLf & " progettitermine.IdStato, "
        sql = sql & vbCrLf & " YEAR(M.DataTransazione) AS Anno,"
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal,"
        sql = sql & vbCrLf & " progetti.id "
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN partitadoppia M ON M.IdProgetto = progetti.ID"
        ' progettitermine is matched on its Id equal to the project id. If it holds several
        ' IdStato values for one project, each value forms its own group and its own output row.
        sql = sql & vbCrLf & "    left JOIN progettitermine ON progettitermine.Id = progetti.ID"
        sql = sql & vbCrLf & " where "
        ' Keeps only ids strictly above 10000001.
        sql = sql & vbCrLf & " progetti.id > 10000001 "

        ' Anno gives a cumulative filter. YEAR < Anno + 1 keeps every posting up to and including
        ' Anno: with Anno 2023, postings from 2019 to 2023 are kept, and each of those years gives
        ' its own row per project.
        If IsNothing.IsNt(Anno) = False Then
            ' The partial extraction runs again with the same year, so with Anno set it runs
            ' twice, once at the top and once here.
            StampeBilanci1_14.EstrazioniParzialiProgetti((Anno))

            sql = sql & vbCrLf & " and  YEAR(M.DataTransazione) < " & Anno + 1
        Else
            ' AnnoSolo keeps only postings dated in that one year and passes that year to the
            ' partial extraction.
            If IsNothing.IsNt(AnnoSolo) = False Then
                StampeBilanci1_14.EstrazioniParzialiProgetti((AnnoSolo))

                sql = sql & vbCrLf & " and  YEAR(M.DataTransazione) = " & AnnoSolo
            Else
                ' AnnoFine filters on the project's extension date instead of on postings.
                ' YEAR(IdDateProroga) > AnnoFine - 1 keeps extensions in AnnoFine or later:
                ' AnnoFine 2024 keeps 2024 and 2025. A null IdDateProroga drops the project, and
                ' the partial extraction is redone with 0.
                If IsNothing.IsNt(AnnoFine) = False Then
                    StampeBilanci1_14.EstrazioniParzialiProgetti(0)

                    sql = sql & vbCrLf & " and YEAR(IdDateProroga) >  " & AnnoFine - 1
                Else
                    ' Applies the same test as AnnoFine, reached only when Anno, AnnoSolo and
                    ' AnnoFine are all absent.
                    If IsNothing.IsNt(AnnoAncora) = False Then
                        StampeBilanci1_14.EstrazioniParzialiProgetti(0)

                        sql = sql & vbCrLf & " and YEAR(IdDateProroga) >  " & AnnoAncora - 1
                    Else
                        ' With no year at all, no condition is added, and every project above
                        ' 10000001 is read across all posting years.
                        StampeBilanci1_14.EstrazioniParzialiProgetti(0)

                    End If
                End If
            End If
        End If

        ' progettitermine.IdStato must appear in the grouping because it is selected. It therefore
        ' splits groups, but its value is not what the loop writes.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " YEAR(M.DataTransazione), "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettitermine.IdStato"

        rrcd1.Open("EstrazioneSpesoEBudget", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                PP = 0
                P = 0
                .MoveLast()
                P = Avvia_Bilanci.ProgressBar1.Maximum / .RecordCount
                .MoveFirst()
                Avvia_Bilanci.ProgressBar1.Visible = True
            End If
            Do While Not .EOF

                rrcd1.AddNew()
                rrcd1.Fields("Anno").Value = .Fields("Anno").Value
                rrcd1.Fields("iddatestart").Value = .Fields("iddatestart").Value
                rrcd1.Fields("IdDateProroga").Value = .Fields("IdDateProroga").Value
                rrcd1.Fields("iddateend").Value = .Fields("iddateend").Value
                rrcd1.Fields("QuotaOng").Value = .Fields("QuotaOng").Value
                rrcd1.Fields("QuotaTerzi").Value = .Fields("QuotaTerzi").Value
                rrcd1.Fields("QuotaVal").Value = .Fields("QuotaVal").Value
                rrcd1.Fields("idprogetto").Value = .Fields("id").Value

                rrcd1.Fields("titolobreve").Value = StampaRicevuta.F_TitoloBreve(.Fields("id").Value)
                rrcd1.Fields("Donor").Value = StampaRicevuta.F_Donor(.Fields("id").Value)
                rrcd1.Fields("BudgetRealizzato").Value = StampaRicevuta.F_BudgetRealizzato(.Fields("id").Value, 0)
                rrcd1.Fields("ImponibileForfait").Value = StampaRicevuta.F_ImponibileForfait(.Fields("id").Value, 0)
                rrcd1.Fields("PercForfait").Value = StampaRicevuta.F_PercForfait(.Fields("id").Value)
                ' IdStato is written from the F_IdStato lookup, not from the query's
                ' progettitermine.IdStato column.
                rrcd1.Fields("IdStato").Value = StampaRicevuta.F_IdStato(.Fields("id").Value)
                ' The budget and fund totals are per-project lookups, so, like the columns above,
                ' they repeat across every year row of the same project.
                rrcd1.Fields("Budget").Value = F_ValoreBudgetEuro(.Fields("id").Value)
                rrcd1.Fields("FondiInviati").Value = StampaRicevuta.F_FondiInviati(.Fields("id").Value, 0)
                rrcd1.Fields("FondiRicevuti").Value = StampaRicevuta.F_FondiRicevuti(.Fields("id").Value, 0)
                ' F_Introiti takes the project id as its second argument, not its first.
                rrcd1.Fields("Introiti").Value = StampaRicevuta.F_Introiti(0, .Fields("id").Value, 0)
                rrcd1.Fields("PagatoLoco").Value = StampaRicevuta.F_PagatoLoco(.Fields("id").Value, 0)
                rrcd1.Fields("ApportoOng").Value = StampaRicevuta.F_ApportoONG(.Fields("id").Value, 0)
                rrcd1.Fields("ApportoTerzi").Value = StampaRicevuta.F_ApportoTerzi(.Fields("id").Value, 0)
                rrcd1.Fields("FondoApportoONG").Value = StampaRicevuta.F_ImportoFondoApportoOng(.Fields("id").Value, 0)
                rrcd1.Fields("FondoApportoTerzi").Value = StampaRicevuta.F_ImportoFondoApportoterzi(.Fields("id").Value, 0)


                rrcd1.Update()

                If PP + P > Avvia_Bilanci.ProgressBar1.Maximum Then
                    PP = 0
                End If

                PP = PP + P
                Avvia_Bilanci.ProgressBar1.Value = PP
                .MoveNext()

            Loop
            .Close()
        End With

        Avvia_Bilanci.ProgressBar1.Visible = False


        ' Close_rrcd is reached only on the normal path. An error raised after the CREATE leaves
        ' the method before this call.
        Call Close_rrcd()

    End Sub
    ''' <summary>
    ''' Fills EstrazioneSpesoEBudgetTotale with one row per project and IdStato, for ids above
    ''' 10000001, counting postings up to a chosen year. It adds a DebitiSad column to the EBudget
    ''' set. Anno is ByRef, so when it is absent the caller's variable is set to the current year.
    ''' </summary>
    Public Sub CaricaEstrazioneSpesoEBudgetTotale(Optional ByRef Anno As Integer = 0, Optional ByRef AnnoSolo As Integer = 0, Optional ByRef AnnoFine As Integer = 0, Optional ByRef AnnoAncora As Integer = 0)
        If IsNothing.IsNt(Anno) = False Then
            StampeBilanci1_14.EstrazioniParzialiProgetti((Anno))
        Else
            StampeBilanci1_14.EstrazioniParzialiProgetti(0)
        End If

        Call ApriDbSede.Apri_SCTemp()
        ' From here to the end of the method, Resume Next stays in force. Any failing statement,
        ' including the CREATE, an AddNew or an Update, is skipped and execution goes on with the
        ' next one.
        On Error Resume Next
        ' The partial extraction runs a second time, after the temp connection is opened, with the
        ' same argument as the first call.
        If IsNothing.IsNt(Anno) = False Then
            StampeBilanci1_14.EstrazioniParzialiProgetti((Anno))
        Else
            StampeBilanci1_14.EstrazioniParzialiProgetti(0)
        End If
        On Error Resume Next

        sql = " DROP Table [EstrazioneSpesoEBudgetTotale]  "
        Call EseguiSqlCommTmp(sql)

        ' Same layout as EstrazioneSpesoEBudget, plus a DebitiSad column at the end.
        sql = " CREATE Table [EstrazioneSpesoEBudgetTotale] ("
        sql = sql & vbCrLf & " IdAutonumber int not null Identity(1,1), "
        sql = sql & vbCrLf & " Anno int null, "
        sql = sql & vbCrLf & " Donor nvarchar(20) Null, "
        sql = sql & vbCrLf & " IdStato int not null default 1, "
        sql = sql & vbCrLf & " TitoloBreve nvarchar(50) null,"
        sql = sql & vbCrLf & " Budget Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " IdDateStart smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateEnd smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateProroga smalldatetime  Null, "
        sql = sql & vbCrLf & " BudgetRealizzato Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " ImponibileForfait Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " percForfait Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " quotaong Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaTerzi Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaVal Decimal(9,2) not null default 0,"
        sql = sql & vbCrLf & " IdProgetto Int Null,"
        sql = sql & vbCrLf & " FondiInviati Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondiRicevuti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " Introiti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " PagatoLoco Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoOng Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoONG Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " DebitiSad Decimal(18,2) not null default 0)"

        Call EseguiSqlCommTmp(sql)

        ' Because Anno is ByRef, the caller also sees this current-year default after the method
        ' returns. It is set only after both partial-extraction calls, which therefore received 0.
        If IsNothing.IsNt(Anno) = True Then
            Anno = Year(Today)
        End If

        ' The year goes into the SELECT as a constant, as in SELECT 2023 as Anno, so every row
        ' carries the requested year. The posting year is not a grouping key here, so each project
        ' appears once, or once per IdStato value, instead of once per year.
        sql = " SELECT "
        sql = sql & Anno & " as Anno, "
        sql = sql & vbCrLf & " progettitermine.IdStato, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal,"
        sql = sql & vbCrLf & " progetti.id"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN partitadoppia M ON M.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN progettitermine ON progettitermine.Id = progetti.ID"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (progetti.id >10000001)"
        ' The opening parenthesis here and the closing one below are added under the same test, so
        ' the SQL stays balanced. Together the two tests read YEAR = Anno or YEAR < Anno + 1,
        ' which amounts to YEAR <= Anno. With Anno 2023, a project whose postings are all in 2024
        ' is left out, and one with any posting in 2023 or earlier is kept. A project with no
        ' postings has a null year and fails both tests.
        If IsNothing.IsNt(Anno) = False Then

            sql = sql & vbCrLf & " and ( YEAR(DataTransazione) = " & Anno

        End If
        If IsNothing.IsNt(Anno) = False Then
            sql = sql & vbCrLf & " or      YEAR(DataTransazione) < " & Anno + 1 & ")"
        End If

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettitermine.IdStato"

        ' rrcd1 opens the target by name, so this name must match the table created above.
        rrcd1.Open("EstrazioneSpesoEBudgetTotale", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                PP = 0
                P = 0
                .MoveLast()
                P = Avvia_Bilanci.ProgressBar1.Maximum / .RecordCount
                .MoveFirst()
                Avvia_Bilanci.ProgressBar1.Visible = True
            End If
            Do While Not .EOF

                rrcd1.AddNew()
                rrcd1.Fields("Anno").Value = .Fields("Anno").Value
                rrcd1.Fields("iddatestart").Value = .Fields("iddatestart").Value
                rrcd1.Fields("IdDateProroga").Value = .Fields("IdDateProroga").Value
                rrcd1.Fields("iddateend").Value = .Fields("iddateend").Value
                rrcd1.Fields("QuotaOng").Value = .Fields("QuotaOng").Value
                rrcd1.Fields("QuotaTerzi").Value = .Fields("QuotaTerzi").Value
                rrcd1.Fields("QuotaVal").Value = .Fields("QuotaVal").Value
                rrcd1.Fields("idprogetto").Value = .Fields("id").Value

                rrcd1.Fields("titolobreve").Value = StampaRicevuta.F_TitoloBreve(.Fields("id").Value)
                rrcd1.Fields("Donor").Value = StampaRicevuta.F_Donor(.Fields("id").Value)
                rrcd1.Fields("BudgetRealizzato").Value = StampaRicevuta.F_BudgetRealizzato(.Fields("id").Value, 0)
                rrcd1.Fields("ImponibileForfait").Value = StampaRicevuta.F_ImponibileForfait(.Fields("id").Value, 0)
                rrcd1.Fields("PercForfait").Value = StampaRicevuta.F_PercForfait(.Fields("id").Value)
                rrcd1.Fields("IdStato").Value = StampaRicevuta.F_IdStato(.Fields("id").Value)
                rrcd1.Fields("Budget").Value = F_ValoreBudgetEuro(.Fields("id").Value)
                rrcd1.Fields("FondiInviati").Value = StampaRicevuta.F_FondiInviati(.Fields("id").Value, 0)
                rrcd1.Fields("FondiRicevuti").Value = StampaRicevuta.F_FondiRicevuti(.Fields("id").Value, 0)
                rrcd1.Fields("Introiti").Value = StampaRicevuta.F_Introiti(0, .Fields("id").Value, 0)
                rrcd1.Fields("PagatoLoco").Value = StampaRicevuta.F_PagatoLoco(.Fields("id").Value, 0)
                rrcd1.Fields("ApportoOng").Value = StampaRicevuta.F_ApportoONG(.Fields("id").Value, 0)
                rrcd1.Fields("ApportoTerzi").Value = StampaRicevuta.F_ApportoTerzi(.Fields("id").Value, 0)
                rrcd1.Fields("FondoApportoONG").Value = StampaRicevuta.F_ImportoFondoApportoOng(.Fields("id").Value, 0)
                rrcd1.Fields("FondoApportoTerzi").Value = StampaRicevuta.F_ImportoFondoApportoterzi(.Fields("id").Value, 0)
                ' DebitiSad is the only column this loader adds beyond the EBudget set. Like the
                ' others, it depends only on the project id.
                rrcd1.Fields("DebitiSad").Value = StampaRicevuta.F_DebitoSad(.Fields("id").Value, 0)


                rrcd1.Update()

                If PP + P > Avvia_Bilanci.ProgressBar1.Maximum Then
                    PP = 0
                End If

                PP = PP + P
                Avvia_Bilanci.ProgressBar1.Value = PP
                .MoveNext()

            Loop
            .Close()

        End With

        Avvia_Bilanci.ProgressBar1.Visible = False


        ' Exit Sub keeps the normal path from running into the ERR_ lines below.
        Call Close_rrcd()
        Exit Sub
ERR_:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds EstrazioneSpesoEBudgetTotaleAnno with the same columns, query and per-project values
    ''' as CaricaEstrazioneSpesoEBudgetTotale. It differs in the target table and in where error
    ''' skipping starts: Resume Next is set only after both partial-extraction calls, so a failure
    ''' in those calls or in Apri_SCTemp reaches the caller. From the DROP on, failing statements
    ''' are skipped.
    ''' </summary>
    Public Sub CaricaEstrazioneSpesoEBudgetTotaleAnno(Optional ByRef Anno As Integer = 0, Optional ByRef AnnoSolo As Integer = 0, Optional ByRef AnnoFine As Integer = 0, Optional ByRef AnnoAncora As Integer = 0)
        If IsNothing.IsNt(Anno) = False Then
            StampeBilanci1_14.EstrazioniParzialiProgetti((Anno))
        Else
            StampeBilanci1_14.EstrazioniParzialiProgetti(0)
        End If

        Call ApriDbSede.Apri_SCTemp()
        ' Second call to the partial extraction with the same argument, made after the temp
        ' connection is opened.
        If IsNothing.IsNt(Anno) = False Then
            StampeBilanci1_14.EstrazioniParzialiProgetti((Anno))
        Else
            StampeBilanci1_14.EstrazioniParzialiProgetti(0)
        End If
        ' Stays in force to the end of the method, covering the DROP, the CREATE and every write
        ' in the copy loop.
        On Error Resume Next

        sql = " DROP Table [EstrazioneSpesoEBudgetTotaleAnno]  "
        Call EseguiSqlCommTmp(sql)

        sql = " CREATE Table [EstrazioneSpesoEBudgetTotaleAnno] ("
        sql = sql & vbCrLf & " IdAutonumber int not null Identity(1,1), "
        sql = sql & vbCrLf & " Anno int null, "
        sql = sql & vbCrLf & " Donor nvarchar(20) Null, "
        sql = sql & vbCrLf & " IdStato int not null default 1, "
        sql = sql & vbCrLf & " TitoloBreve nvarchar(50) null,"
        sql = sql & vbCrLf & " Budget Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " IdDateStart smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateEnd smalldatetime  Null, "
        sql = sql & vbCrLf & " IdDateProroga smalldatetime  Null, "
        sql = sql & vbCrLf & " BudgetRealizzato Decimal(18,2) not null default 0, "
        sql = sql & vbCrLf & " ImponibileForfait Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " percForfait Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " quotaong Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaTerzi Decimal(9,2) not null default 0, "
        sql = sql & vbCrLf & " QuotaVal Decimal(9,2) not null default 0,"
        sql = sql & vbCrLf & " IdProgetto Int Null,"
        sql = sql & vbCrLf & " FondiInviati Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondiRicevuti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " Introiti Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " PagatoLoco Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoOng Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " ApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoONG Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " FondoApportoTerzi Decimal(18,2) not null default 0,"
        sql = sql & vbCrLf & " DebitiSad Decimal(18,2) not null default 0)"

        Call EseguiSqlCommTmp(sql)

        ' Same ByRef default as in the Totale loader: an absent Anno becomes the current year for
        ' the caller too.
        If IsNothing.IsNt(Anno) = True Then
            Anno = Year(Today)
        End If

        sql = " SELECT "
        sql = sql & Anno & " as Anno, "
        sql = sql & vbCrLf & " progettitermine.IdStato, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal,"
        sql = sql & vbCrLf & " progetti.id"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN partitadoppia M ON M.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN progettitermine ON progettitermine.Id = progetti.ID"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (progetti.id >10000001)"
        ' Same cumulative filter as in the Totale loader, amounting to YEAR(DataTransazione) <=
        ' Anno, with balanced parentheses across the two tests.
        If IsNothing.IsNt(Anno) = False Then

            sql = sql & vbCrLf & " and ( YEAR(DataTransazione) = " & Anno

        End If
        If IsNothing.IsNt(Anno) = False Then
            sql = sql & vbCrLf & " or      YEAR(DataTransazione) < " & Anno + 1 & ")"
        End If

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettitermine.IdStato"

        ' Only the table name differs from the Totale loader, so the two tables can exist side by
        ' side without overwriting each other.
        rrcd1.Open("EstrazioneSpesoEBudgetTotaleAnno", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                PP = 0
                P = 0
                .MoveLast()
                P = Avvia_Bilanci.ProgressBar1.Maximum / .RecordCount
                .MoveFirst()
                Avvia_Bilanci.ProgressBar1.Visible = True
            End If
            Do While Not .EOF

                rrcd1.AddNew()
                rrcd1.Fields("Anno").Value = .Fields("Anno").Value
                rrcd1.Fields("iddatestart").Value = .Fields("iddatestart").Value
                rrcd1.Fields("IdDateProroga").Value = .Fields("IdDateProroga").Value
                rrcd1.Fields("iddateend").Value = .Fields("iddateend").Value
                rrcd1.Fields("QuotaOng").Value = .Fields("QuotaOng").Value
                rrcd1.Fields("QuotaTerzi").Value = .Fields("QuotaTerzi").Value
                rrcd1.Fields("QuotaVal").Value = .Fields("QuotaVal").Value
                rrcd1.Fields("idprogetto").Value = .Fields("id").Value

                rrcd1.Fields("titolobreve").Value = StampaRicevuta.F_TitoloBreve(.Fields("id").Value)
                rrcd1.Fields("Donor").Value = StampaRicevuta.F_Donor(.Fields("id").Value)
                rrcd1.Fields("BudgetRealizzato").Value = StampaRicevuta.F_BudgetRealizzato(.Fields("id").Value, 0)
                rrcd1.Fields("ImponibileForfait").Value = StampaRicevuta.F_ImponibileForfait(.Fields("id").Value, 0)
                rrcd1.Fields("PercForfait").Value = StampaRicevuta.F_PercForfait(.Fields("id").Value)
                rrcd1.Fields("IdStato").Value = StampaRicevuta.F_IdStato(.Fields("id").Value)
                rrcd1.Fields("Budget").Value = F_ValoreBudgetEuro(.Fields("id").Value)
                rrcd1.Fields("FondiInviati").Value = StampaRicevuta.F_FondiInviati(.Fields("id").Value, 0)
                rrcd1.Fields("FondiRicevuti").Value = StampaRicevuta.F_FondiRicevuti(.Fields("id").Value, 0)
                rrcd1.Fields("Introiti").Value = StampaRicevuta.F_Introiti(0, .Fields("id").Value, 0)
                rrcd1.Fields("PagatoLoco").Value = StampaRicevuta.F_PagatoLoco(.Fields("id").Value, 0)
                rrcd1.Fields("ApportoOng").Value = StampaRicevuta.F_ApportoONG(.Fields("id").Value, 0)
                rrcd1.Fields("ApportoTerzi").Value = StampaRicevuta.F_ApportoTerzi(.Fields("id").Value, 0)
                rrcd1.Fields("FondoApportoONG").Value = StampaRicevuta.F_ImportoFondoApportoOng(.Fields("id").Value, 0)
                rrcd1.Fields("FondoApportoTerzi").Value = StampaRicevuta.F_ImportoFondoApportoterzi(.Fields("id").Value, 0)
                ' As in the Totale loader, every value here comes from the project id alone, so it
                ' is the same for that project whichever year is requested.
                rrcd1.Fields("DebitiSad").Value = StampaRicevuta.F_DebitoSad(.Fields("id").Value, 0)


                rrcd1.Update()

                ' Same guard as the other loaders, keeping the bar's value within Maximum.
                If PP + P > Avvia_Bilanci.ProgressBar1.Maximum Then
                    PP = 0
                End If

                PP = PP + P
                Avvia_Bilanci.ProgressBar1.Value = PP
                .MoveNext()

            Loop
            .Close()

        End With

        Avvia_Bilanci.ProgressBar1.Visible = False


        ' Reached only after the loop finishes. Errors before this point are skipped by Resume
        ' Next, not sent to ERR_.
        Call Close_rrcd()
        Exit Sub
ERR_:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
