' Rebuilds a project's direct exchange-rate periods from its ledger movements and writes the
' working to an Excel sheet, all within one routine that reads and writes module-wide state. The
' connections cn and cn_temp, the recordsets rrcd0 to rrcd3 and rrcd20, the SQL buffer
' VariabiliComuni.sql, NomeContabilità, Id_Progetto and DataDef are shared with the rest of the
' module, so each recordset is closed before it is reopened. Control runs in stages: existing
' cambidiretti rows are trimmed, then a grouped purchase query is walked row by row while
' GrossBirr and NetEuro accumulate, each priced period goes into the scratch table TmpCambi on
' cn_temp, and the merged periods are finally copied back into cambidiretti. DataDef is read here
' but never set, so it must already hold the reference date when the holdings windows are built.
' Most errors are resumed past, so a failed step leaves earlier values in place and the run
' carries on.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports ValmeRio.GestisciExcel

Partial Module GestionecambiProgetto
    'Aggiorna cash e Bank se necessario
    Public Sub AggiornaCambiDrettiXls(ByRef Option5 As Boolean, ByRef DataF As Integer)

        ' Rebuilds the project's direct rates from the processing start onward. Rates that
        ' span the start are cut off and later ones are deleted. Then, for each currency and
        ' purchase date, a rate is computed from cash and bank holdings plus the purchase,
        ' each step is written to the sheet, the periods are copied into cambidiretti, and
        ' finally the first start and last end of each currency are adjusted. Option5 picks
        ' DataReport instead of datatransazione as the purchase date. DataF is only passed on
        ' to the Applica calls.
        Dim NV As Integer
        Dim NC As Integer
        Dim DC As Integer

        Dim GrossBirr As Decimal
        Dim NetEuro As Decimal
        Dim Tasso As Decimal

        Dim dataPeriodoInizio As Date
        Dim datainizioApplicazione As Date
        Dim DataFineApplicazione As Date
        Dim DataTransazione As Date

        Dim DI As Integer
        Dim VV As Integer

        Dim I1 As Double
        Dim J1 As Double

        Dim DataInizioCambio As Date
        Dim DataImpostata As Date
        Dim TassoP As Decimal

        Call IdgruppoLeggiCash(CassaLoco, BancaLoco, CTransf, CTransf1, CTerzi, CTerzi1, CDonor)

        I1 = 0
        ' IsLd guards every access to the CambiDiretti form, so the routine also runs when that
        ' form is not open. The bar starts at 0 here and only moves during the copy loop near the
        ' end, whose step is computed from the same bar's Maximum.
        If IsLd("cambidiretti") = True Then
            CambiDiretti.ProgressBar1.Value = 0
        End If

        ' NomeContabilità is the ledger table name spliced into every query, so it must not
        ' stay null.
        If IsNt(NomeContabilità) = True Then
            NomeContabilità = "Partitadoppia"
        End If
        J1 = 0

        Call DataInizioElaborazione()

        Dim DataStartElaborazioneCambi1 As String
        ' Captured once and reused in every query, update and delete below, so the trimming of old
        ' rates, the selection of purchases and the final start adjustment all work against one
        ' and the same cut-off, even if the function would return something else later in the run.
        DataStartElaborazioneCambi1 = DataStartElaborazioneCambi()

        ' Filtered by idprogettorendiconto, the same column that selects the project in every
        ' ledger query below. An aggregate without GROUP BY returns exactly one row, which is why
        ' the null test below can read the field without checking EOF first.
        TblInput = "Select "
        TblInput += " Min(" & NomeContabilità & ".DataReport) AS MinDiDataReport, "
        TblInput += " Min(" & NomeContabilità & ".DataTransazione) AS MinDiDataTransazione "
        TblInput += " FROM  " & NomeContabilità & " "
        TblInput += " where idprogettorendiconto = " & Id_Progetto

        rrcd2.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
        ' A null minimum means the project has no transaction, so the routine leaves before
        ' any rate, temp table or sheet is changed here.
        If IsNt(rrcd2.Fields("MinDiDataTransazione").Value) Then
            Call Close_rrcd()
            Exit Sub
        End If

        ' From here on every error is ignored. A failing statement is skipped, and execution
        ' continues with whatever values the variables hold.
        On Error Resume Next

        If rrcd2.EOF = False Then
            datainizioApplicazione = DateSerial(Year(rrcd2.Fields("MinDiDataTransazione").Value), Month(rrcd2.Fields("MinDiDataTransazione").Value), Day(rrcd2.Fields("MinDiDataTransazione").Value))
        Else
            datainizioApplicazione = DateSerial(2000, 1, 1)
        End If
        rrcd2.Close()

        ' Finds the currencies with a project rate that straddles the processing start, meaning it
        ' ends after the start and begins strictly before it. With start S, a rate running from S
        ' - 10 to S + 20 qualifies, while one beginning on S itself does not, because Inizio must
        ' be strictly earlier.
        VariabiliComuni.sql = "Select "
        VariabiliComuni.sql += vbCrLf + " max(fine) as fine,  "
        VariabiliComuni.sql += vbCrLf + " idValuta"
        VariabiliComuni.sql += vbCrLf + " FROM  cambidiretti "
        VariabiliComuni.sql += vbCrLf + " where "
        VariabiliComuni.sql += vbCrLf + " ("
        VariabiliComuni.sql += vbCrLf + " fine "
        ' The string from DataStartElaborazioneCambi is pasted into the SQL as is, so it must
        ' already be a complete date literal for the database.
        VariabiliComuni.sql += vbCrLf + " >" & DataStartElaborazioneCambi1
        VariabiliComuni.sql += vbCrLf + " ) AND"
        VariabiliComuni.sql += vbCrLf + " ("
        VariabiliComuni.sql += vbCrLf + " Inizio "
        VariabiliComuni.sql += vbCrLf + " <" & DataStartElaborazioneCambi1
        VariabiliComuni.sql += vbCrLf + " ) AND"
        VariabiliComuni.sql += vbCrLf + " ("
        VariabiliComuni.sql += vbCrLf + " IdProgetto = " & Id_Progetto
        VariabiliComuni.sql += vbCrLf + " )"
        VariabiliComuni.sql += vbCrLf + " group by "
        VariabiliComuni.sql += vbCrLf + " idValuta"
        rrcd2.Open(VariabiliComuni.sql, cn, adOpenKeyset, adLockPessimistic)
        If rrcd2.EOF = False Then
            On Error GoTo L2
            Do Until rrcd2.EOF
                ' For each currency with a rate spanning the processing start, every project
                ' rate of that currency ending after the start is cut to end on it.
                VariabiliComuni.sql = "update "
                VariabiliComuni.sql += vbCrLf + "  cambidiretti "
                VariabiliComuni.sql += vbCrLf + " set fine =  " & DataStartElaborazioneCambi1
                VariabiliComuni.sql += vbCrLf + " where "
                VariabiliComuni.sql += vbCrLf + " (idValuta = " & rrcd2.Fields("IdValuta").Value
                VariabiliComuni.sql += vbCrLf + ") and "
                VariabiliComuni.sql += vbCrLf + "( fine "
                VariabiliComuni.sql += vbCrLf + " >" & DataStartElaborazioneCambi1
                VariabiliComuni.sql += vbCrLf + ") AND"
                VariabiliComuni.sql += vbCrLf + " ("
                VariabiliComuni.sql += vbCrLf + " IdProgetto = " & Id_Progetto
                VariabiliComuni.sql += vbCrLf + " )"
                ' The update also reaches rates of that currency lying wholly after the start;
                ' their Fine becomes the start, but the delete further down removes them because
                ' their Inizio is after it. A rate beginning exactly on the start is neither
                ' selected nor deleted and keeps Inizio equal to the start.
                cn.Execute(VariabiliComuni.sql)
                rrcd2.MoveNext()
            Loop
        End If
        rrcd2.Close()

        On Error Resume Next
        Call Apri_SCTemp()
        ' On Error Resume Next is in force, so the CREATE failing because TmpCambi already
        ' exists is ignored. The DELETE then empties it, so every run starts with no rows.
        VariabiliComuni.sql = "CREATE TABLE [TmpCambi] ("
        VariabiliComuni.sql += vbCrLf + " [IdProgetto] int NULL,"
        VariabiliComuni.sql += vbCrLf + " [Inizio] smalldatetime NULL,"
        VariabiliComuni.sql += vbCrLf + " [Fine] smalldatetime NULL,"
        VariabiliComuni.sql += vbCrLf + " [GrossBirr] Decimal (18,2) NULL ,"
        VariabiliComuni.sql += vbCrLf + " [NetEuro] Decimal (18,2) NULL ,"
        ' Decimal(18,6) holds the 6 decimals the rate is rounded to.
        VariabiliComuni.sql += vbCrLf + " [TassoCalcolato] Decimal (18,6) NULL ,"
        VariabiliComuni.sql += vbCrLf + " [IdValuta] int NULL,"
        VariabiliComuni.sql += vbCrLf + " [IdSede] int NULL,"
        ' The identity column gives each inserted row its own key. The copy step groups rows
        ' without it, so the key never splits otherwise identical periods into separate groups.
        VariabiliComuni.sql += vbCrLf + " [IdAutoNumber] int not NULL identity(1,1)"
        VariabiliComuni.sql += vbCrLf + " )"
        ' TmpCambi is created and filled through cn_temp and read back through cn_temp in the copy
        ' step, never through cn, so both ends of the scratch table must use the same connection.
        cn_temp.Execute(VariabiliComuni.sql)
        ' Brings a TmpCambi that already exists to the same six-decimal TassoCalcolato, because
        ' the CREATE above is skipped silently in that case and the existing column could
        ' otherwise round the stored rate differently.
        cn_temp.Execute("ALTER TABLE TmpCambi ALTER COLUMN TassoCalcolato Decimal (18,6) NULL")

        cn_temp.Execute("Delete  from TmpCambi")

        ' Rates starting after the processing start are deleted and rebuilt by this run. Rates
        ' that began before it are kept, cut off at the start above.
        cn.Execute("Delete from CambiDiretti" & " where idprogetto = " & Id_Progetto & " and inizio > " & DataStartElaborazioneCambi1)

        ' The cell writes below all go through MyXl.Application.Cells, which addresses the active
        ' sheet, so every value lands on whatever sheet is active after FocusSheet runs.
        MyXl.Application.Visible = True

        ' The whole sheet is set to Times New Roman 8 before any value is written; the second
        ' block repeats the first and adds the size.
        FocusSheet("TassiDiCambioDiretti")
        ' Selecting every cell makes the two font blocks that follow apply to the whole sheet;
        ' activating A1 keeps the active cell at the top-left corner of that selection.
        MyXl.Application.Cells.Select()
        xlSheet("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' NV is the sheet row cursor and NC the column cursor. Each block writes at NV and then
        ' moves NV down, so earlier rows are reached only through the NV - 1 and NV - 2 offsets
        ' used for the totals rows.
        NV = 1
        NC = 1

        ' Opened updatable because a null InfoEuro is written back just below. It is not closed
        ' explicitly before the Close_rrcd call that follows the main loop, and rrcd0 is reopened
        ' only after that call.
        rrcd0.Open("select * from progetti where id = " & Id_Progetto, cn, adOpenKeyset, adLockPessimistic)

        ' A null InfoEuro is written back to the project row as 0 and read as False.
        If IsNt(rrcd0.Fields("InfoEuro").Value) = False Then
            InfoEuro = rrcd0.Fields("InfoEuro").Value
        Else
            rrcd0.Fields("InfoEuro").Value = 0
            rrcd0.Update()
            InfoEuro = False
        End If
        DC = 0
        ' Column 2 takes a label and column 3 the value. Each pair is written only when the
        ' project field is not null, so a missing field leaves both cells empty rather than
        ' showing a label with nothing beside it.
        If IsNt(rrcd0.Fields("projectlocation").Value) = False Then
            MyXl.Application.Cells(1, 2).value = "Project Location :"
            MyXl.Application.Cells(1, 3).value = rrcd0.Fields("projectlocation").Value
        End If
        If IsNt(rrcd0.Fields("kindofproject").Value) = False Then
            MyXl.Application.Cells(2, 2).value = "Kind of Project"
            MyXl.Application.Cells(2, 3).value = rrcd0.Fields("kindofproject").Value
        End If
        If IsNt(rrcd0.Fields("number").Value) = False Then
            MyXl.Application.Cells(4, 2).value = "Project Number:"
            MyXl.Application.Cells(4, 3).value = rrcd0.Fields("number").Value
        End If

        ' Unlike the fields above, the duration and extension dates are written without a null
        ' check, concatenated straight into the label text of row 5.
        MyXl.Application.Cells(5, 2).value = "Project Duration: From" & rrcd0.Fields("iddatestart").Value & " to " & rrcd0.Fields("iddateend").Value
        MyXl.Application.Cells(5, 6).value = "Extention to  " & rrcd0.Fields("IdDateProroga").Value
        ' NV is left on the last header row. The increment before the loop and the one at the
        ' start of a new currency put the first currency's column titles on row 7, leaving row 6
        ' empty.
        NV = 5
        NC = 0

        DI = 8
        VV = 0

        ' Per currency (IdValuta above 1001) and per date, this query sums movements on the
        ' transfer account with Definito 1 or -1 after the processing start. GrossBirr is
        ' currency withdrawn minus currency deposited, and NetTransferred is the same in euro.
        ' The SELECT, WHERE, GROUP BY and ORDER BY must all use the date column Option5 picks.
        VariabiliComuni.sql = " SELECT"
        VariabiliComuni.sql += vbCrLf + " IDValuta as ValutaCaricata,"
        If Option5 = True Then
            'raggruppa per DataReport
            VariabiliComuni.sql += vbCrLf + " DataReport"
        Else
            VariabiliComuni.sql += vbCrLf + " datatransazione"
        End If
        VariabiliComuni.sql += vbCrLf + " as IdDate,"
        VariabiliComuni.sql += vbCrLf + " SUM(ImportoPrelievi-importodepositi) AS GrossBirr,"
        VariabiliComuni.sql += vbCrLf + " SUM(EuroPrelievi-eurodepositi) AS NetTransferred"
        VariabiliComuni.sql += vbCrLf + " From "
        ' The join to conti adds no output column; as an inner join it only drops ledger lines
        ' whose account has no matching conti row.
        VariabiliComuni.sql += vbCrLf + " " & NomeContabilità & " inner join conti on conti.idconto=" & NomeContabilità & ".idconto"
        VariabiliComuni.sql += vbCrLf + " WHERE"
        VariabiliComuni.sql += vbCrLf + " (idprogettorendiconto = " & Id_Progetto
        VariabiliComuni.sql += vbCrLf + ") and "
        VariabiliComuni.sql += vbCrLf + " (idValuta > 1001  ) "
        VariabiliComuni.sql += vbCrLf + " AND ("
        VariabiliComuni.sql += vbCrLf + " " & NomeContabilità & "."
        If Option5 = True Then
            VariabiliComuni.sql += vbCrLf + "DataReport"
        Else
            VariabiliComuni.sql += vbCrLf + "datatransazione"
        End If
        VariabiliComuni.sql += vbCrLf + " >" & DataStartElaborazioneCambi1
        VariabiliComuni.sql += vbCrLf + " ) AND ("
        VariabiliComuni.sql += vbCrLf + "           ("
        VariabiliComuni.sql += vbCrLf + "               (" & NomeContabilità & ".idconto = " & F_ContoTransfers() & ")"
        VariabiliComuni.sql += vbCrLf + "           ) "
        VariabiliComuni.sql += vbCrLf + "           and (Definito =1 or definito=-1)"
        VariabiliComuni.sql += vbCrLf + "       )"
        ' Transactions with the same NumeroTransazione and idsede that have any line on either
        ' closing account are left out entirely.
        VariabiliComuni.sql += vbCrLf + " and (NOT EXISTS"
        VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf + " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        VariabiliComuni.sql += vbCrLf + "  WHERE"
        VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf + " (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql + vbCrLf + " and B.idsede = " & NomeContabilità & ".idsede)"
        VariabiliComuni.sql += vbCrLf + " and ("
        VariabiliComuni.sql += vbCrLf + " b.idconto = " & Id_contoChiusuraP()
        VariabiliComuni.sql += vbCrLf + " or"
        VariabiliComuni.sql += vbCrLf + " b.idconto = " & Id_contoChiusuraE()
        VariabiliComuni.sql += vbCrLf + ")))  "
        VariabiliComuni.sql += vbCrLf + " GROUP BY "
        VariabiliComuni.sql += vbCrLf + " IDValuta,"
        If Option5 = True Then
            VariabiliComuni.sql += vbCrLf + " DataReport"
        Else
            VariabiliComuni.sql += vbCrLf + " datatransazione"
        End If
        ' The loop detects a currency change only by comparing with the previous row, and it
        ' takes each period's end from the next row's date, so this ordering is required.
        VariabiliComuni.sql += vbCrLf + " order by "
        VariabiliComuni.sql += vbCrLf + " IDValuta,"
        If Option5 = True Then
            VariabiliComuni.sql += vbCrLf + " DataReport"
        Else
            VariabiliComuni.sql += vbCrLf + " datatransazione"
        End If

        ' L2 does Resume Next, so this handler also just skips the failing statement.
        On Error GoTo L2
        ' rrcd1 stays open and positioned for the whole loop. The holdings queries use rrcd3 and
        ' the inserts use rrcd20 so they never move it, and rrcd1 is reused for the cambidiretti
        ' lookups only after it is closed following the loop.
        rrcd1.Open(VariabiliComuni.sql, cn, adOpenKeyset, adLockPessimistic)
        NV = NV + 1
        ' J1 is set to 0 again right before the loop; that initial value is what forces the first
        ' purchase row into the new-currency branch.
        J1 = 0

        Do Until rrcd1.EOF
            ' J1 holds the previous row's currency and starts at 0. The query only takes
            ' IdValuta above 1001, so the first row always takes the False branch. False means
            ' a new currency: write the header and seed the opening holdings. True means
            ' another purchase date of the same currency. This depends on the main query being
            ' ordered by IDValuta and then by date; unordered rows would restart a currency's
            ' block.
            Select Case J1 = rrcd1.Fields("ValutaCaricata").Value
                Case False
                    ' Twelve column titles open each currency block: date, currency and account
                    ' label, then three amount, euro and rate triplets for balance, receipts and
                    ' payments. Every rate formula below relies on this layout, dividing column NC
                    ' - 2 by NC - 1.
                    NV = NV + 1
                    NC = 1
                    MyXl.Application.Cells(NV, NC).Select()
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Data"
                    NC = 2

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Valuta"
                    NC = 3

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Conto"
                    NC = 4

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Imp. Valuta"
                    NC = 5

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Euro"
                    NC = 6

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Tasso"
                    NC = 7

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Entrate in Valuta"
                    NC = 8

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Entrate in Euro"
                    NC = 9

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Tasso"
                    NC = 10

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Uscite in Valuta"
                    NC = 11

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Uscite in Euro"
                    NC = 12

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = "Tasso"

                    ' J1 switches only after the header is written; TassoPrecedente and the
                    ' holdings queries below read the new value.
                    J1 = CDbl(rrcd1.Fields("ValutaCaricata").Value)

                    ' DataDef is read right after this call, and every holdings window in this
                    ' block and in the later purchase dates starts on the day after it.
                    VariabiliComuni.sql = DataStartElaborazione()
                    ' DateSerial rolls day overflow over. With DataDef on the last day of a
                    ' month, Day + 1 gives the 1st of the next month. A purchase on the 1st
                    ' gives day 0, which is the last day of the previous month. DataImpostata
                    ' is the day after DataDef; DataTransazione is the day before the
                    ' currency's first purchase date.
                    DataImpostata = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
                    DataTransazione = DateSerial(Year(rrcd1.Fields("iddate").Value), Month(rrcd1.Fields("iddate").Value), Day(rrcd1.Fields("iddate").Value) - 1)
                    Select Case DataTransazione

                        ' The day before the first purchase is DataDef itself, so the purchase
                        ' falls on the day after DataDef and there is no gap period to price.
                        Case DataDef
                            ' No holdings rows are written in this branch. The call receives the
                            ' period dates, the currency, the rate, both running totals and the
                            ' row cursor NV, which are the same values the gap branch fills in by
                            ' itself.
                            Call CaricaRiportiPrecedenti(DataImpostata, DataTransazione, J1, Tasso, GrossBirr, NetEuro, NV)
                            ' The two dates are set again to the values computed above, so after
                            ' this branch the next priced period still starts the day after
                            ' DataDef and ends the day before the first purchase, whatever the
                            ' call did with them.
                            DataImpostata = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
                            DataTransazione = DateSerial(Year(rrcd1.Fields("iddate").Value), Month(rrcd1.Fields("iddate").Value), Day(rrcd1.Fields("iddate").Value) - 1)

                        ' There are days between DataDef and the first purchase. That gap
                        ' first receives the rate TassoPrecedente returns for DataDef. At the
                        ' end of this branch it receives the rate computed from the cash and
                        ' bank holdings of the gap, passed with the same DataImpostata and
                        ' DataTransazione.
                        Case Else
                            ' CDec gives the rate taken from TassoPrecedente the same Decimal type
                            ' as Tasso before it is passed to the three Applica calls.
                            TassoP = CDec(TassoPrecedente(J1, DataDef))

                            ' The three Applica calls always run in this order with the same
                            ' currency, rate and period. Every place below that prices a period
                            ' repeats this trio, so a new pricing step should call all three with
                            ' matching arguments.
                            Call Applica_Temporanea(J1, DataImpostata, DataTransazione, TassoP, Option5, DataF)

                            Call Applica_direttoNew(J1, TassoP, DataImpostata, DataTransazione, Option5, DataF)

                            Call Applica_direttoValutaNew(J1, TassoP, DataImpostata, DataTransazione, Option5, DataF)

                            ' Cash holdings of the currency (group codes C.IV.2 and C.IV.3
                            ' under IDmacro 1) over the gap. Without GROUP BY the aggregate
                            ' always returns exactly one row, with NULL sums when nothing
                            ' matches, so the reads below find a row and the totals stay 0.
                            VariabiliComuni.sql = " SELECT"
                            ' The six sums fill the three triplets on the sheet: net balance in
                            ' columns 4 and 5, receipts in 7 and 8, payments in 10 and 11. Only
                            ' the two net balances feed the running totals.
                            VariabiliComuni.sql += vbCrLf + " SUM( ImportoDepositi - ImportoPrelievi ) AS saldoValuta,"
                            VariabiliComuni.sql += vbCrLf + " SUM( EuroDepositi - EuroPrelievi  ) AS SaldoEuro,"
                            VariabiliComuni.sql += vbCrLf + " SUM( ImportoDepositi  ) AS EntrateValuta,"
                            VariabiliComuni.sql += vbCrLf + " SUM( ImportoPrelievi ) AS UsciteValuta,"
                            VariabiliComuni.sql += vbCrLf + " SUM( EuroDepositi) AS EntrateEuro,"
                            VariabiliComuni.sql += vbCrLf + " SUM( EuroPrelievi  ) AS UsciteEuro"
                            VariabiliComuni.sql += vbCrLf + " From "
                            VariabiliComuni.sql += vbCrLf + " GruppiCogeRiclCee "
                            VariabiliComuni.sql += vbCrLf + " INNER JOIN"
                            VariabiliComuni.sql += vbCrLf + " gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
                            VariabiliComuni.sql += vbCrLf + " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
                            VariabiliComuni.sql += vbCrLf + " INNER JOIN"
                            ' Ledger lines reach the classification codes through gruppicoge,
                            ' which is matched on both code and macro, so a group whose macro
                            ' differs from GruppiCogeRiclCee's is not counted.
                            VariabiliComuni.sql += vbCrLf + " " & NomeContabilità & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo"
                            VariabiliComuni.sql += vbCrLf + " WHERE "
                            VariabiliComuni.sql += vbCrLf + " ((GruppiCogeRiclCee.IDmacro = 1) AND ((IdCodice LIKE N'C.IV.2%') or (IdCodice LIKE N'C.IV.3%')))"
                            VariabiliComuni.sql += vbCrLf + " AND "
                            VariabiliComuni.sql += vbCrLf + " (idprogettorendiconto = " & Id_Progetto
                            VariabiliComuni.sql += vbCrLf + " ) "
                            VariabiliComuni.sql += vbCrLf + " AND ("
                            VariabiliComuni.sql += vbCrLf + " IdValuta = " & J1
                            VariabiliComuni.sql += vbCrLf + " ) "
                            VariabiliComuni.sql += vbCrLf + " AND ("
                            ' Recomputed from the purchase row, so it equals DataTransazione at
                            ' this point and the holdings window ends on the day before the first
                            ' purchase.
                            dataPeriodoInizio = DateSerial(Year(rrcd1.Fields("iddate").Value), Month(rrcd1.Fields("iddate").Value), Day(rrcd1.Fields("iddate").Value) - 1)
                            ' The window filters on DataReport even when Option5 is False and
                            ' purchases are grouped by datatransazione. Movements dated on or
                            ' before DataDef fall outside it and do not count toward the
                            ' holdings.
                            VariabiliComuni.sql += vbCrLf + " DataReport between " & StringaData(DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)) + " and " + StringaData(dataPeriodoInizio)
                            VariabiliComuni.sql += vbCrLf + ") "
                            On Error GoTo L2
                            rrcd3.Open(VariabiliComuni.sql, cn, adOpenKeyset, adLockPessimistic)
                            ' Both totals restart at 0 for each new currency. The cash sums become
                            ' the base and the bank sums are then added on top of them.
                            GrossBirr = 0
                            NetEuro = 0
                            If IsNt(rrcd3.Fields("saldoValuta").Value) = False Then
                                GrossBirr = CDec(rrcd3.Fields("saldoValuta").Value)
                            End If
                            If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                                NetEuro = CDec(rrcd3.Fields("saldoeuro").Value)
                            End If
                            NV = NV + 1
                            NC = 1
                            MyXl.Application.Cells(NV, NC).Select()
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = DataTransazione

                            NC = 2
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                            NC = 3
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = "Cassa"

                            NC = 4
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            ' Columns 4 and 5 start at 0 so the Esistenza Iniziale sums two
                            ' rows below have a number when the loop writes no row.
                            MyXl.Application.Cells(NV, NC).Value = 0

                            NC = 5
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = 0
                            ' The ungrouped cash query returns a single row, so this loop writes
                            ' columns 4 to 12 once, replacing the zero seeds with the sums for the
                            ' window.
                            Do Until rrcd3.EOF
                                NC = 4
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("saldoValuta").Value

                                NC = 5
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("saldoeuro").Value

                                NC = 6
                                MyXl.Application.Cells(NV, NC).Font.Bold = True
                                If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                                    ' Rate columns hold currency per euro, rounded to 5
                                    ' decimals. For example, 150000 in currency against 1000
                                    ' euro shows 150.
                                    MyXl.Application.Cells(NV, NC).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
                                End If

                                NC = 7
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("EntrateValuta").Value

                                NC = 8
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("entrateeuro").Value

                                NC = 9
                                MyXl.Application.Cells(NV, NC).Font.Bold = True
                                ' With NC at 9, NC - 2 and NC - 1 are the currency and euro
                                ' receipts; the same pattern at column 12 divides payments in
                                ' column 10 by column 11. The rate is written only when the euro
                                ' cell holds a value.
                                If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                    MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                                End If

                                NC = 10
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("usciteValuta").Value

                                NC = 11
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("usciteeuro").Value

                                NC = 12
                                MyXl.Application.Cells(NV, NC).Font.Bold = True
                                If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                    MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                                End If

                                rrcd3.MoveNext()
                            Loop
                            rrcd3.Close()

                            ' Bank holdings (group code C.IV.1). Unlike the cash query this
                            ' one groups by idprogettorendiconto. With no matching movement it
                            ' therefore returns no row at all, the field reads raise, and L2
                            ' resumes at the next statement.
                            VariabiliComuni.sql = " SELECT"
                            VariabiliComuni.sql += vbCrLf + " SUM( ImportoDepositi - ImportoPrelievi ) AS saldoValuta,"
                            VariabiliComuni.sql += vbCrLf + " SUM( EuroDepositi - EuroPrelievi  ) AS SaldoEuro,"
                            VariabiliComuni.sql += vbCrLf + " SUM( ImportoDepositi  ) AS EntrateValuta,"
                            VariabiliComuni.sql += vbCrLf + " SUM( ImportoPrelievi ) AS UsciteValuta,"
                            VariabiliComuni.sql += vbCrLf + " SUM( EuroDepositi) AS EntrateEuro,"
                            VariabiliComuni.sql += vbCrLf + " SUM( EuroPrelievi  ) AS UsciteEuro"
                            VariabiliComuni.sql += vbCrLf + " From "
                            VariabiliComuni.sql += vbCrLf + " GruppiCogeRiclCee "
                            VariabiliComuni.sql += vbCrLf + " INNER JOIN"
                            VariabiliComuni.sql += vbCrLf + " gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
                            VariabiliComuni.sql += vbCrLf + " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
                            VariabiliComuni.sql += vbCrLf + " INNER JOIN"
                            VariabiliComuni.sql += vbCrLf + " " & NomeContabilità & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo"
                            VariabiliComuni.sql += vbCrLf + " WHERE "
                            VariabiliComuni.sql += vbCrLf + " ((GruppiCogeRiclCee.IDmacro = 1) AND ((IdCodice LIKE N'C.IV.1%') ))"
                            VariabiliComuni.sql += vbCrLf + " AND "
                            VariabiliComuni.sql += vbCrLf + " (idprogettorendiconto = " & Id_Progetto
                            VariabiliComuni.sql += vbCrLf + " ) "
                            VariabiliComuni.sql += vbCrLf + " AND ("
                            VariabiliComuni.sql += vbCrLf + " IdValuta = " & J1
                            VariabiliComuni.sql += vbCrLf + " ) "
                            VariabiliComuni.sql += vbCrLf + " AND ("
                            dataPeriodoInizio = DateSerial(Year(rrcd1.Fields("iddate").Value), Month(rrcd1.Fields("iddate").Value), Day(rrcd1.Fields("iddate").Value) - 1)
                            VariabiliComuni.sql += vbCrLf + " DataReport between " & StringaData(DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)) + " and " + StringaData(dataPeriodoInizio)
                            VariabiliComuni.sql += vbCrLf + ") "
                            VariabiliComuni.sql += vbCrLf + " GROUP BY "
                            VariabiliComuni.sql += vbCrLf + " idprogettorendiconto "
                            On Error GoTo L2
                            rrcd3.Open(VariabiliComuni.sql, cn, adOpenKeyset, adLockPessimistic)

                            ' Bank sums are added onto the cash totals, so GrossBirr and NetEuro
                            ' now hold the combined opening holdings. Cash 300,000 plus bank
                            ' 1,000,000 in currency gives a GrossBirr of 1,300,000.
                            If IsNt(rrcd3.Fields("saldoValuta").Value) = False Then
                                GrossBirr = GrossBirr + rrcd3.Fields("saldoValuta").Value
                            End If
                            If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                                NetEuro = NetEuro + rrcd3.Fields("saldoeuro").Value
                            End If
                            NV = NV + 1
                            NC = 1
                            MyXl.Application.Cells(NV, NC).Select()
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = DataTransazione

                            NC = 2
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                            NC = 3
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = "Banca "

                            NC = 4
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            ' Same zero seeding as the cash row, needed here because this
                            ' grouped query can return no row.
                            MyXl.Application.Cells(NV, NC).Value = 0

                            NC = 5
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = 0
                            Do Until rrcd3.EOF
                                NC = 4
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("saldoValuta").Value

                                NC = 5
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("saldoeuro").Value

                                NC = 6
                                MyXl.Application.Cells(NV, NC).Font.Bold = True
                                If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                                    MyXl.Application.Cells(NV, NC).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
                                End If

                                NC = 7
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("EntrateValuta").Value

                                NC = 8
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("entrateeuro").Value

                                NC = 9
                                MyXl.Application.Cells(NV, NC).Font.Bold = True
                                If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                    MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                                End If

                                NC = 10
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("usciteValuta").Value

                                NC = 11
                                MyXl.Application.Cells(NV, NC).Font.Bold = False
                                MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("usciteeuro").Value

                                NC = 12
                                MyXl.Application.Cells(NV, NC).Font.Bold = True
                                If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                    MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                                End If

                                rrcd3.MoveNext()
                            Loop
                            NC = 6
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
                            End If

                            NV = NV + 1
                            NC = 1
                            MyXl.Application.Cells(NV, NC).Select()
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = DataTransazione

                            NC = 2
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                            NC = 3
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = "Esistenza Iniziale"

                            NC = 4
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            ' Cash row plus bank row. The three rows must stay in this order
                            ' for the NV - 2 and NV - 1 offsets to point at them.
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 5
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            ' Rates in this row are recomputed from the summed cells in columns 4
                            ' and 5, not averaged from the cash and bank rates above.
                            NC = 6
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                            End If

                            NC = 7
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 8
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 9
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                            End If

                            NC = 10
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 11
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 12
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                            End If
                            rrcd3.Close()

                            If (IsNt(NetEuro) = False) And (IsNt(GrossBirr) = False) Then

                                ' Rate of the opening holdings, currency per euro, rounded to
                                ' 6 decimals. GrossBirr 1,300,000 and NetEuro 10,000 give 130.
                                ' A zero NetEuro raises in the division, L2 resumes past it,
                                ' and Tasso keeps its previous value for the calls below.
                                Tasso = Math.Round(GrossBirr / NetEuro, 6)
                                Call Applica_Temporanea(J1, DataImpostata, DataTransazione, Tasso, Option5, DataF)

                                Call Applica_direttoNew(J1, Tasso, DataImpostata, DataTransazione, Option5, DataF)

                                Call Applica_direttoValutaNew(J1, Tasso, DataImpostata, DataTransazione, Option5, DataF)
                                ' Only a period whose start is not after its end is stored in
                                ' TmpCambi. DataImpostata is DataDef + 1 and DataTransazione the
                                ' day before the purchase, so a one-day gap gives two equal dates
                                ' and is still stored.
                                If DataImpostata <= DataTransazione Then
                                    'inserire il tasso nel DB localmente
                                    VariabiliComuni.sql = "select * from TmpCambi"
                                    ' The whole TmpCambi table is opened only to append one row;
                                    ' Update writes it and Close frees rrcd20 for the next insert.
                                    rrcd20.Open(VariabiliComuni.sql, cn_temp, adOpenKeyset, adLockPessimistic)
                                    With rrcd20
                                        .AddNew()
                                        .Fields("IdValuta").Value = J1
                                        .Fields("Inizio").Value = DataImpostata
                                        .Fields("Fine").Value = DataTransazione
                                        .Fields("idprogetto").Value = Id_Progetto
                                        ' The site comes from Sede_progetto for the project just
                                        ' stored, and Id_Progetto does not change during the run,
                                        ' so every TmpCambi row of one run carries the same site.
                                        .Fields("idsede").Value = Sede_progetto(.Fields("idprogetto").Value)
                                        .Fields("TassoCalcolato").Value = Tasso
                                        .Fields("grossbirr").Value = GrossBirr
                                        .Fields("neteuro").Value = NetEuro
                                        .Update()
                                        .Close()
                                    End With
                                End If
                            End If

                            NV = NV + 1
                            NC = 1
                            MyXl.Application.Cells(NV, NC).Select()
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            ' The purchase rows carry the purchase date itself, while the holdings
                            ' rows above carry the day before it.
                            MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("iddate").Value

                            NC = 2
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                            NC = 3
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = "Acquisto Valuta"

                            NC = 4
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            ' The purchase amounts go into both the balance columns 4 and 5 and
                            ' the receipts columns 7 and 8, so the totals row below can add them
                            ' to the opening holdings in each triplet.
                            MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("grossbirr").Value

                            NC = 5
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("netTransferred").Value

                            NC = 6
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                            End If

                            NC = 7
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("grossbirr").Value

                            NC = 8
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("netTransferred").Value

                            NC = 9
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            ' This date's purchase is added to the opening holdings, so the
                            ' rate at the end of the loop body reflects holdings plus
                            ' purchase.
                            If IsNt(rrcd1.Fields("grossbirr").Value) = False Then
                                GrossBirr = GrossBirr + rrcd1.Fields("grossbirr").Value
                            End If

                            If IsNt(rrcd1.Fields("netTransferred").Value) = False Then
                                NetEuro = NetEuro + rrcd1.Fields("netTransferred").Value
                            End If
                            If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                            End If

                            NV = NV + 1
                            NC = 1
                            MyXl.Application.Cells(NV, NC).Select()
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("iddate").Value

                            NC = 2
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                            NC = 3
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = "Totale Disp.Valuta"

                            ' Opening holdings two rows up plus the purchase one row up. Holdings
                            ' of 1,300,000 for 10,000 euro plus a purchase of 1,400,000 for 10,000
                            ' euro give 2,700,000 and 20,000, so column 6 shows a rate of 135.
                            NC = 4
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 5
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 6
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                            End If

                            NC = 7
                            MyXl.Application.Cells(NV, NC).Font.Bold = False
                            MyXl.Application.Cells(NV, NC).Value = 0

                            NC = 8
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = 0

                            ' Columns 7 and 8 of this row are written three times; only the last
                            ' write, the net of receipts minus payments further down, stays in the
                            ' cell.
                            NC = 7
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 8
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                            NC = 9
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                            End If

                            NC = 7
                            MyXl.Application.Cells(NV, NC).Font.Bold = True

                            ' Net availability is receipts minus payments over the two rows
                            ' above. Opening receipts of 500 and payments of 200, plus a
                            ' purchase of 1000, give 500 + 1000 - 200 - 0 = 1300.
                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value - MyXl.Application.Cells(NV - 2, NC + 3).Value - MyXl.Application.Cells(NV - 1, NC + 3).Value

                            NC = 8
                            MyXl.Application.Cells(NV, NC).Font.Bold = True

                            MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value - MyXl.Application.Cells(NV - 2, NC + 3).Value - MyXl.Application.Cells(NV - 1, NC + 3).Value

                            NC = 9
                            MyXl.Application.Cells(NV, NC).Font.Bold = True
                            If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                                MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                            End If
                    End Select

                ' Another purchase date of the same currency. Holdings are recomputed from
                ' DataDef + 1 to DataTransazione, which the previous row set to the day before
                ' this purchase.
                Case Else
                    VariabiliComuni.sql = " SELECT"
                    VariabiliComuni.sql += vbCrLf + " SUM( ImportoDepositi - ImportoPrelievi ) AS saldoValuta,"
                    VariabiliComuni.sql += vbCrLf + " SUM( EuroDepositi - EuroPrelievi  ) AS SaldoEuro,"
                    VariabiliComuni.sql += vbCrLf + " SUM( ImportoDepositi  ) AS EntrateValuta,"
                    VariabiliComuni.sql += vbCrLf + " SUM( ImportoPrelievi ) AS UsciteValuta,"
                    VariabiliComuni.sql += vbCrLf + " SUM( EuroDepositi) AS EntrateEuro,"
                    VariabiliComuni.sql += vbCrLf + " SUM( EuroPrelievi  ) AS UsciteEuro"
                    VariabiliComuni.sql += vbCrLf + " From "
                    VariabiliComuni.sql += vbCrLf + " GruppiCogeRiclCee "
                    VariabiliComuni.sql += vbCrLf + " INNER JOIN"
                    VariabiliComuni.sql += vbCrLf + " gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
                    VariabiliComuni.sql += vbCrLf + " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
                    VariabiliComuni.sql += vbCrLf + " INNER JOIN"
                    VariabiliComuni.sql += vbCrLf + " " & NomeContabilità & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo"
                    VariabiliComuni.sql += vbCrLf + " WHERE "
                    VariabiliComuni.sql += vbCrLf + " ((GruppiCogeRiclCee.IDmacro = 1) AND ((IdCodice LIKE N'C.IV.2%') or (IdCodice LIKE N'C.IV.3%')))"

                    VariabiliComuni.sql += vbCrLf + " AND "
                    VariabiliComuni.sql += vbCrLf + " (idprogettorendiconto = " & Id_Progetto
                    VariabiliComuni.sql += vbCrLf + " ) "
                    VariabiliComuni.sql += vbCrLf + " AND ("
                    VariabiliComuni.sql += vbCrLf + " IdValuta = " & J1
                    VariabiliComuni.sql += vbCrLf + " ) "
                    VariabiliComuni.sql += vbCrLf + " AND "
                    VariabiliComuni.sql += vbCrLf + " ("
                    ' Same DataReport window rule as the first purchase, but it ends at the
                    ' day before this purchase instead of the first one.
                    VariabiliComuni.sql += vbCrLf + " DataReport between " & StringaData(DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)) + " and " + StringaData(DataTransazione)
                    VariabiliComuni.sql += vbCrLf + ")"
                    VariabiliComuni.sql += vbCrLf + " GROUP BY "
                    VariabiliComuni.sql += vbCrLf + " idprogettorendiconto "
                    ' Like the bank query, this cash query is grouped, so a currency with no cash
                    ' movement in the window returns no row. The field reads then raise, L2 skips
                    ' them, and both totals stay at the 0 set just below.
                    rrcd3.Open(VariabiliComuni.sql, cn, adOpenKeyset, adLockPessimistic)
                    ' Totals restart for each later purchase date, so holdings are recomputed from
                    ' the ledger over the whole window instead of carrying the previous row's
                    ' totals forward.
                    GrossBirr = 0
                    NetEuro = 0
                    If IsNt(rrcd3.Fields("saldoValuta").Value) = False Then
                        GrossBirr = CDec(rrcd3.Fields("saldoValuta").Value)
                    End If
                    If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                        NetEuro = CDec(rrcd3.Fields("saldoeuro").Value)
                    End If

                    NV = NV + 1
                    NC = 1
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = DataTransazione

                    NC = 2
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                    NC = 3
                    MyXl.Application.Cells(NV, NC).Font.Bold = False

                    MyXl.Application.Cells(NV, NC).Value = "Cassa"

                    NC = 4
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = 0

                    NC = 5
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = 0
                    Do Until rrcd3.EOF
                        NC = 4
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("saldoValuta").Value

                        NC = 5
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("saldoeuro").Value

                        NC = 6
                        MyXl.Application.Cells(NV, NC).Font.Bold = True
                        If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                            MyXl.Application.Cells(NV, NC).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
                        End If

                        NC = 7
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("EntrateValuta").Value

                        NC = 8
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("entrateeuro").Value

                        NC = 9
                        MyXl.Application.Cells(NV, NC).Font.Bold = True
                        If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                            MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                        End If

                        NC = 10
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("usciteValuta").Value

                        NC = 11
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("usciteeuro").Value

                        NC = 12
                        MyXl.Application.Cells(NV, NC).Font.Bold = True
                        If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                            MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                        End If

                        rrcd3.MoveNext()
                    Loop
                    rrcd3.Close()
                    VariabiliComuni.sql = " SELECT"
                    VariabiliComuni.sql += vbCrLf + " SUM( ImportoDepositi - ImportoPrelievi ) AS saldoValuta,"
                    VariabiliComuni.sql += vbCrLf + " SUM( EuroDepositi - EuroPrelievi  ) AS SaldoEuro,"
                    VariabiliComuni.sql += vbCrLf + " SUM( ImportoDepositi  ) AS EntrateValuta,"
                    VariabiliComuni.sql += vbCrLf + " SUM( ImportoPrelievi ) AS UsciteValuta,"
                    VariabiliComuni.sql += vbCrLf + " SUM( EuroDepositi) AS EntrateEuro,"
                    VariabiliComuni.sql += vbCrLf + " SUM( EuroPrelievi  ) AS UsciteEuro"
                    VariabiliComuni.sql += vbCrLf + " From "
                    VariabiliComuni.sql += vbCrLf + " GruppiCogeRiclCee "
                    VariabiliComuni.sql += vbCrLf + " INNER JOIN"
                    VariabiliComuni.sql += vbCrLf + " gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
                    VariabiliComuni.sql += vbCrLf + " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
                    VariabiliComuni.sql += vbCrLf + " INNER JOIN"
                    VariabiliComuni.sql += vbCrLf + " " & NomeContabilità & " ON gruppicoge.IDGruppo = " & NomeContabilità & ".idgruppo"
                    VariabiliComuni.sql += vbCrLf + " WHERE "
                    VariabiliComuni.sql += vbCrLf + " ((GruppiCogeRiclCee.IDmacro = 1) AND ((IdCodice LIKE N'C.IV.1%') ))"

                    VariabiliComuni.sql += vbCrLf + " AND "
                    VariabiliComuni.sql += vbCrLf + " (idprogettorendiconto = " & Id_Progetto
                    VariabiliComuni.sql += vbCrLf + " ) "
                    VariabiliComuni.sql += vbCrLf + " AND ("
                    VariabiliComuni.sql += vbCrLf + " IdValuta = " & J1
                    VariabiliComuni.sql += vbCrLf + " ) "
                    VariabiliComuni.sql += vbCrLf + " AND "
                    VariabiliComuni.sql += vbCrLf + " ("
                    VariabiliComuni.sql += vbCrLf + " DataReport between " & StringaData(DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)) + " and " + StringaData(DataTransazione)
                    VariabiliComuni.sql += vbCrLf + ")"
                    VariabiliComuni.sql += vbCrLf + " GROUP BY "
                    VariabiliComuni.sql += vbCrLf + " idprogettorendiconto "
                    rrcd3.Open(VariabiliComuni.sql, cn, adOpenKeyset, adLockPessimistic)
                    ' Bank sums add onto the cash totals just read, as in the first-purchase
                    ' branch, before the rate of the holdings is taken.
                    If IsNt(rrcd3.Fields("saldoValuta").Value) = False Then
                        GrossBirr = GrossBirr + rrcd3.Fields("saldoValuta").Value
                    End If
                    If IsNt(rrcd3.Fields("saldoValuta").Value) = False Then
                        NetEuro = NetEuro + rrcd3.Fields("saldoeuro").Value
                    End If

                    NV = NV + 1
                    NC = 1
                    MyXl.Application.Cells(NV, NC).Select()
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = DataTransazione

                    NC = 2
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                    NC = 3
                    MyXl.Application.Cells(NV, NC).Font.Bold = False

                    MyXl.Application.Cells(NV, NC).Value = "Banca "

                    NC = 4
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = 0

                    NC = 5
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = 0
                    Do Until rrcd3.EOF
                        NC = 4
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("saldoValuta").Value

                        NC = 5
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("saldoeuro").Value

                        NC = 6
                        MyXl.Application.Cells(NV, NC).Font.Bold = True
                        If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                            MyXl.Application.Cells(NV, NC).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
                        End If

                        NC = 7
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("EntrateValuta").Value

                        NC = 8
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("entrateeuro").Value

                        NC = 9
                        MyXl.Application.Cells(NV, NC).Font.Bold = True
                        If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                            MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                        End If

                        NC = 10
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("usciteValuta").Value

                        NC = 11
                        MyXl.Application.Cells(NV, NC).Font.Bold = False
                        MyXl.Application.Cells(NV, NC).Value = rrcd3.Fields("usciteeuro").Value

                        NC = 12
                        MyXl.Application.Cells(NV, NC).Font.Bold = True
                        If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                            MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                        End If

                        rrcd3.MoveNext()
                    Loop
                    NC = 6
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(rrcd3.Fields("saldoeuro").Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(rrcd3.Fields("saldoValuta").Value / rrcd3.Fields("saldoeuro").Value, 5)
                    End If
                    NV = NV + 1
                    NC = 1
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = DataTransazione

                    NC = 2
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                    NC = 3
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = "Esistenza Iniziale"

                    NC = 4
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 5
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 6
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                    End If

                    NC = 7
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 8
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 9
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                    End If

                    NC = 10
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 11
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 12
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                    End If
                    rrcd3.Close()
                    ' Rate of the holdings before this purchase. It goes to the same
                    ' DataImpostata to DataTransazione range the previous row already passed
                    ' to the Applica calls at the end of its body.
                    Tasso = Math.Round(GrossBirr / NetEuro, 6)
                    Call Applica_Temporanea(J1, DataImpostata, DataTransazione, Tasso, Option5, DataF)
                    Call Applica_direttoNew(J1, Tasso, DataImpostata, DataTransazione, Option5, DataF)

                    Call Applica_direttoValutaNew(J1, Tasso, DataImpostata, DataTransazione, Option5, DataF)

                    NV = NV + 1
                    NC = 1

                    NC = 1
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    ' Built like the first-purchase branch. GrossBirr and NetEuro gain this date's
                    ' purchase a few lines down, so the rate computed after the Select covers
                    ' holdings plus purchase.
                    MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("iddate").Value

                    NC = 2

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                    NC = 3
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = "Acquisto Valuta"

                    NC = 4
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("grossbirr").Value

                    NC = 5
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("netTransferred").Value

                    NC = 6
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                    End If

                    NC = 7
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("grossbirr").Value

                    NC = 8
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("netTransferred").Value

                    NC = 9
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(rrcd1.Fields("grossbirr").Value) = False Then
                        GrossBirr = GrossBirr + rrcd1.Fields("grossbirr").Value
                    End If

                    If IsNt(rrcd1.Fields("netTransferred").Value) = False Then
                        NetEuro = NetEuro + rrcd1.Fields("netTransferred").Value
                    End If
                    If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                    End If

                    NV = NV + 1
                    NC = 1

                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = rrcd1.Fields("iddate").Value

                    NC = 2
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = DesValuta(J1)

                    NC = 3
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = "Totale Disp.Valuta"

                    NC = 4
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 5
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 6
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                    End If

                    NC = 7
                    MyXl.Application.Cells(NV, NC).Font.Bold = False
                    MyXl.Application.Cells(NV, NC).Value = 0

                    NC = 8
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = 0

                    NC = 7
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 8
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value

                    NC = 9
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                    End If

                    NC = 7
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value - MyXl.Application.Cells(NV - 2, NC + 3).Value - MyXl.Application.Cells(NV - 1, NC + 3).Value

                    NC = 8
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    MyXl.Application.Cells(NV, NC).Value = MyXl.Application.Cells(NV - 2, NC).Value + MyXl.Application.Cells(NV - 1, NC).Value - MyXl.Application.Cells(NV - 2, NC + 3).Value - MyXl.Application.Cells(NV - 1, NC + 3).Value

                    NC = 9
                    MyXl.Application.Cells(NV, NC).Font.Bold = True
                    If IsNt(MyXl.Application.Cells(NV, NC - 1).Value) = False Then
                        MyXl.Application.Cells(NV, NC).Value = Math.Round(MyXl.Application.Cells(NV, NC - 2).Value / MyXl.Application.Cells(NV, NC - 1).Value, 5)
                    End If

            End Select

            ' The current purchase date, without the one-day shift, becomes the start of the
            ' next rate period.
            DataTransazione = DateSerial(Year(rrcd1.Fields("iddate").Value), Month(rrcd1.Fields("iddate").Value), Day(rrcd1.Fields("iddate").Value))

            ' Leaves one empty row after each purchase block; the next block's first write is
            ' preceded by another increment.
            NV = NV + 1
            rrcd1.MoveNext()

            ' MoveNext has already run, so these fields belong to the next row while J1 still
            ' holds the current currency. If the next row has the same currency, the rate just
            ' computed covers this date up to the day before the next purchase. Otherwise it
            ' runs from this date to the fixed end date used throughout this routine.
            If rrcd1.EOF = False Then
                Select Case J1
                    Case rrcd1.Fields("ValutaCaricata").Value
                        DataImpostata = DateSerial(Year(DataTransazione), Month(DataTransazione), Day(DataTransazione))

                        ' Example: purchases of the same currency on the 10th and the 25th of a
                        ' month give a period from the 10th to the 24th for the rate just
                        ' computed.
                        DataTransazione = DateSerial(Year(rrcd1.Fields("iddate").Value), Month(rrcd1.Fields("iddate").Value), Day(rrcd1.Fields("iddate").Value) - 1)
                    Case Else
                        DataImpostata = DateSerial(Year(DataTransazione), Month(DataTransazione), Day(DataTransazione))

                        ' A currency's last period ends on the fixed end date, the same one
                        ' the final update writes.
                        DataTransazione = DateSerial(2025, 12, 31)
                End Select

            Else
                DataImpostata = DateSerial(Year(DataTransazione), Month(DataTransazione), Day(DataTransazione))
                DataTransazione = DateSerial(2025, 12, 31)
            End If

            ' Keeps a period from starting after it ends; such a start is moved onto the end
            ' date.
            If DataImpostata > DataTransazione Then
                DataImpostata = DataTransazione
            End If
            ' Rate for the period just set, for example 1,300,000 / 10,000 = 130. With NetEuro
            ' at 0 both lines raise, L2 skips them, and the previous Tasso is applied and
            ' stored below.
            Tasso = GrossBirr / NetEuro
            Tasso = Math.Round(GrossBirr / NetEuro, 6)

            ' This trio runs once per purchase row, after the next period's dates have been set,
            ' so each rate covers the interval that follows its own purchase date.
            Call Applica_Temporanea(J1, DataImpostata, DataTransazione, Tasso, Option5, DataF)

            Call Applica_direttoNew(J1, Tasso, DataImpostata, DataTransazione, Option5, DataF)

            Call Applica_direttoValutaNew(J1, Tasso, DataImpostata, DataTransazione, Option5, DataF)

            'inserire il tasso nel DB localmente
            VariabiliComuni.sql = "select * from TmpCambi"
            ' Each purchase row appends one TmpCambi row for the period just priced, holding the
            ' combined holdings and purchase totals; when the gap period was stored it precedes
            ' this row.
            rrcd20.Open(VariabiliComuni.sql, cn_temp, adOpenKeyset, adLockPessimistic)
            With rrcd20
                .AddNew()
                .Fields("IdValuta").Value = J1
                .Fields("Inizio").Value = DataImpostata
                .Fields("Fine").Value = DataTransazione
                .Fields("idprogetto").Value = Id_Progetto
                .Fields("idsede").Value = Sede_progetto(.Fields("idprogetto").Value)
                .Fields("TassoCalcolato").Value = Tasso
                .Fields("grossbirr").Value = GrossBirr
                .Fields("neteuro").Value = NetEuro
                .Update()
                .Close()
            End With

        Loop

        ' Runs once more after the loop with the last currency, rate and period. If the main
        ' query returned no row, J1 is 0, Tasso is 0 and both dates hold the default Date
        ' value.
        Call Applica_Temporanea(J1, DataImpostata, DataTransazione, Tasso, Option5, DataF)

        Call Applica_direttoNew(J1, Tasso, DataImpostata, DataTransazione, Option5, DataF)

        Call Applica_direttoValutaNew(J1, Tasso, DataImpostata, DataTransazione, Option5, DataF)

        ' rrcd1 is closed here so the copy step can reopen it for each cambidiretti lookup.
        rrcd1.Close()

        Call Close_rrcd()

        Call Apri_SCTemp()
        TblInput = "SELECT "
        TblInput += " TmpCambi.IdProgetto,"
        TblInput += " TmpCambi.Inizio,"
        TblInput += " TmpCambi.Fine,"
        TblInput += " TmpCambi.IdValuta,"
        ' Rows that share project, period, currency, site and rate are merged and their
        ' amounts summed, so repeated inserts for one period yield one row to copy.
        TblInput += " TmpCambi.IdSede,sum(TmpCambi.GrossBirr) as grossbirr,sum(TmpCambi.NetEuro) as neteuro, "
        TblInput += " TmpCambi.TassoCalcolato"
        TblInput += " From TmpCambi"
        TblInput += " GROUP BY "
        TblInput += " TmpCambi.IdProgetto,"
        TblInput += " TmpCambi.Inizio,"
        TblInput += " TmpCambi.Fine,"
        TblInput += " TmpCambi.IdValuta,"
        TblInput += " TmpCambi.IdSede, "
        TblInput += " TmpCambi.TassoCalcolato"

        ' Read through cn_temp, the same connection the scratch rows were written through.
        rrcd0.Open(TblInput, cn_temp, adOpenKeyset, adLockPessimistic)

        ' Nothing to copy; the start and end adjustments at ChiudiExcel still run.
        If rrcd0.EOF = True Then
            GoTo ChiudiExcel
        End If
        ' Passi and Passo_attuale are the progress counters of the copy loop and are reset here
        ' before it starts.
        Passi = 0
        Passo_attuale = 0
        If rrcd0.EOF = False Then
            ' MoveLast comes before RecordCount so the count covers every row; MoveFirst then
            ' rewinds for the copy loop. Passi is the progress step per row: a maximum of 100
            ' over 8 rows gives 12.5. A step of exactly 1 becomes 0.5.
            rrcd0.MoveLast()
            Passi = rrcd0.RecordCount
            If IsLd("cambidiretti") = True Then
                Passi = Math.Round(CambiDiretti.ProgressBar1.Maximum / Passi, 6)
            End If
            If Passi = 1 Then Passi = 0.5
            rrcd0.MoveFirst()
        End If

        ' Inserimento nella tabella cambidiretti dei tassi di cambio diretto e calcolato
        Do Until rrcd0.EOF

            ' FormatDateTime with format 2 keeps only the short date, so any time part is
            ' dropped before the value is used as the lookup key.
            DataInizioCambio = FormatDateTime(rrcd0.Fields("Inizio").Value, 2)
            DataFineApplicazione = FormatDateTime(rrcd0.Fields("Fine").Value, 2)
            DataFineApplicazione = DateSerial(Year(DataFineApplicazione), Month(DataFineApplicazione) + 1, -1)

            ' The lookup key is project, currency and start date. The ORDER BY and the
            ' MoveFirst below settle which row is used if several share the key.
            TblOutput = "select * from cambidiretti  "
            TblOutput += " where "
            TblOutput += " ("
            TblOutput += " Inizio = " & StringaData(DataInizioCambio)
            TblOutput += " ) "
            TblOutput += " AND "
            TblOutput += " ("

            TblOutput = TblOutput + " IdValuta = " & rrcd0.Fields("IdValuta").Value
            TblOutput += " ) AND"

            TblOutput += " ("
            TblOutput += " IdProgetto = " & Id_Progetto
            TblOutput += " )"

            TblOutput += " order by idprogetto,idValuta,Inizio,Fine "

            rrcd1.Open(TblOutput, cn, adOpenKeyset, adLockPessimistic)

            With rrcd1
                ' No rate starts on this date yet, so one is created with Tasso equal to
                ' TassoCalcolato.
                If .EOF Then
                    .AddNew()
                    .Fields("TassoCalcolato").Value = rrcd0.Fields("TassoCalcolato").Value
                    .Fields("Tasso").Value = rrcd0.Fields("TassoCalcolato").Value
                    ' A new row stores the raw Inizio and Fine from TmpCambi, not the short-date
                    ' value that served as the lookup key.
                    .Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
                    .Fields("Fine").Value = rrcd0.Fields("Fine").Value
                    .Fields("idprogetto").Value = Id_Progetto
                    .Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                Else
                    .MoveFirst()
                    ' An existing Tasso is replaced only when it is null or 1; any other value
                    ' is kept, while TassoCalcolato is always refreshed. The replacement uses
                    ' the summed amounts, for example 2,600,000 / 20,000 = 130.
                    If IsNt(.Fields("Tasso").Value) Or (.Fields("Tasso").Value = 1) Then
                        .Fields("Tasso").Value = Math.Round(rrcd0.Fields("grossbirr").Value / rrcd0.Fields("neteuro").Value, 6)
                    End If
                    .Fields("TassoCalcolato").Value = Math.Round(rrcd0.Fields("TassoCalcolato").Value, 6)

                End If
                ' Update saves either the new row or the edited fields, and Close lets the next
                ' group reopen rrcd1 with its own query.
                .Update()
                .Close()
            End With

            ' Advances by the per-row step and is capped at the bar's maximum.
            Passo_attuale = Passo_attuale + Passi
            If IsLd("cambidiretti") = True Then
                If Passo_attuale > CambiDiretti.ProgressBar1.Maximum Then Passo_attuale = CambiDiretti.ProgressBar1.Maximum
                CambiDiretti.ProgressBar1.Value = CInt(Passo_attuale)
            End If
            rrcd0.MoveNext()
        Loop

' Reached both after the copy loop and directly when TmpCambi had no rows, so the start and end
' adjustments always run.
ChiudiExcel:
        Call Close_rrcd()
        ' For each currency, the earliest rate starting after the processing start is moved to
        ' begin on the day after DataDef. The first rebuilt period starts there whatever date
        ' the loop gave it.
        If IsDate(DataDef) = True Then
            VariabiliComuni.sql = "Select "
            VariabiliComuni.sql += vbCrLf + " min(inizio) as inizio,  "
            VariabiliComuni.sql += vbCrLf + " idValuta"
            VariabiliComuni.sql += vbCrLf + " FROM  cambidiretti "
            VariabiliComuni.sql += vbCrLf + " where "
            VariabiliComuni.sql += vbCrLf + " ("
            VariabiliComuni.sql += vbCrLf + " inizio "
            VariabiliComuni.sql += vbCrLf + " >" & DataStartElaborazioneCambi1
            VariabiliComuni.sql += vbCrLf + " ) AND"
            VariabiliComuni.sql += vbCrLf + " ("
            VariabiliComuni.sql += vbCrLf + " IdProgetto = " & Id_Progetto
            VariabiliComuni.sql += vbCrLf + " )"
            VariabiliComuni.sql += vbCrLf + " group by "
            VariabiliComuni.sql += vbCrLf + " idValuta"
            rrcd2.Open(VariabiliComuni.sql, cn, adOpenKeyset, adLockPessimistic)
            If rrcd2.EOF = False Then
                On Error GoTo L2
                Do Until rrcd2.EOF
                    dataPeriodoInizio = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
                    VariabiliComuni.sql = "update "
                    VariabiliComuni.sql += vbCrLf + " cambidiretti "
                    VariabiliComuni.sql += vbCrLf + " set inizio =  " & StringaData(dataPeriodoInizio)
                    VariabiliComuni.sql += vbCrLf + " where "
                    VariabiliComuni.sql += vbCrLf + " (idValuta = " & rrcd2.Fields("IdValuta").Value
                    VariabiliComuni.sql += vbCrLf + ") and "
                    VariabiliComuni.sql += vbCrLf + "( inizio "
                    ' Each currency's first rebuilt rate is matched by its exact Inizio, so only
                    ' rows starting on that earliest date are moved to the day after DataDef;
                    ' later periods keep their own starts.
                    VariabiliComuni.sql += vbCrLf + " =" & StringaData(rrcd2.Fields("Inizio").Value)
                    VariabiliComuni.sql += vbCrLf + ") AND"
                    VariabiliComuni.sql += vbCrLf + " ("
                    VariabiliComuni.sql += vbCrLf + " IdProgetto = " & Id_Progetto
                    VariabiliComuni.sql += vbCrLf + " )"
                    cn.Execute(VariabiliComuni.sql)
                    rrcd2.MoveNext()
                Loop
            End If
            rrcd2.Close()
        End If

        ' For each currency, the rows with the project's latest Fine are extended to the fixed
        ' end date, whatever their start.
        VariabiliComuni.sql = "Select "
        VariabiliComuni.sql += vbCrLf + " max(fine) as fine,  "
        VariabiliComuni.sql += vbCrLf + " idValuta"
        VariabiliComuni.sql += vbCrLf + " FROM  cambidiretti "
        VariabiliComuni.sql += vbCrLf + " where "
        VariabiliComuni.sql += vbCrLf + " ("
        VariabiliComuni.sql += vbCrLf + " IdProgetto = " & Id_Progetto
        VariabiliComuni.sql += vbCrLf + " )"
        VariabiliComuni.sql += vbCrLf + " group by "
        VariabiliComuni.sql += vbCrLf + " idValuta"
        rrcd2.Open(VariabiliComuni.sql, cn, adOpenKeyset, adLockPessimistic)
        If rrcd2.EOF = False Then
            On Error GoTo L2
            Do Until rrcd2.EOF
                dataPeriodoInizio = DateSerial(2025, 12, 31)
                VariabiliComuni.sql = "update "
                VariabiliComuni.sql += vbCrLf + " cambidiretti "
                VariabiliComuni.sql += vbCrLf + " set fine =  " & StringaData(dataPeriodoInizio)
                VariabiliComuni.sql += vbCrLf + " where "
                VariabiliComuni.sql += vbCrLf + " (idValuta = " & rrcd2.Fields("IdValuta").Value
                VariabiliComuni.sql += vbCrLf + ") and "
                VariabiliComuni.sql += vbCrLf + "( fine "
                ' Matches by exact Fine, so every row sharing the latest end of a currency moves
                ' to the fixed end date, and rows ending earlier are left as they are. Rows
                ' already ending on that date are rewritten with the same value.
                VariabiliComuni.sql += vbCrLf + " =" & StringaData(rrcd2.Fields("Fine").Value)
                VariabiliComuni.sql += vbCrLf + ") AND"
                VariabiliComuni.sql += vbCrLf + " ("
                VariabiliComuni.sql += vbCrLf + " IdProgetto = " & Id_Progetto
                VariabiliComuni.sql += vbCrLf + " )"
                cn.Execute(VariabiliComuni.sql)
                rrcd2.MoveNext()
            Loop
        End If
        rrcd2.Close()

        ' Hidden again once the sheet is complete.
        MyXl.Application.Visible = False

        ' Exit Sub stops normal flow before the L2 handler, which is meant to be entered only
        ' through an error.
        Exit Sub
        Resume ChiudiExcel
' Target of every On Error GoTo L2; execution continues after the statement that failed.
L2:
        Resume Next

    End Sub

End Module
