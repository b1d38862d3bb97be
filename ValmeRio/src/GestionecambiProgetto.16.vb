' Recomputes the FIFO exchange-rate fields of one project's partitadoppiafifo rows and publishes
' the results. It first zeroes converted amounts and rates on foreign-currency rows that are not
' final, then rebuilds two working tables, Entrate and Uscite, suffixed with NomePc. It loads
' income and repeats a fixed sequence of matching, numbering and conversion steps until the
' Entrate table has no row left with fatto = 0. After the loop it removes empty rows, derives each
' row's rate from its amounts, sums the split rows per original transaction into partitadoppia,
' and writes a listing of the Uscite rows to the TassiFifo sheet. The steps share module state:
' sql, cn, the rrcd0 and rrcd1 recordsets, NomePc, NomeContabilità, NumFifo and the Excel objects.
' Each recordset must therefore be closed before the next step opens it again.
Imports Microsoft.Office.Interop

Partial Module GestionecambiProgetto
    ''' <summary>
    ''' Recalculates FIFO exchange rates for project C_Progetto between DataInizio and DataFine.
    ''' C_ValutaRic is the report currency. The matching steps run until every income row is done,
    ''' then results are copied to partitadoppia and listed on the TassiFifo sheet.
    ''' </summary>
    Public Sub CalcolaCambiFiFo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_ValutaRic As Double)
        ' ContoPrecedente, Lt and U hold the account name, transaction number and city of the
        ' previous listed row, so repeated values can be left out of the sheet.
        Dim ContoPrecedente As String
        Dim Lt As Double
        Dim U As String
        ' The errore handler shows the message and resumes after the failing statement, so an
        ' error never ends the procedure.
        On Error GoTo errore
        ' Excel stays hidden while the recalculation runs. It is shown before the TassiFifo sheet
        ' is filled and hidden again once the listing is written.
        MyXl.Application.Visible = False
        ' Null definito is set to 0 first, so the "definito=0" filters below also reset rows that
        ' had no value.
        sql = "update partitadoppiafifo set definito=0 where(definito is null)"
        cn.Execute(sql)

        ' Each reset in this group is limited to this project, to rows with idValuta above 1001
        ' and to rows with definito = 0. Rows already marked final keep their converted amounts.
        sql = "update partitadoppiafifo set eurodepositi =0"
        sql += vbCrLf + " where"
        sql += vbCrLf + " idprogettorendiconto = " & C_Progetto
        sql += vbCrLf + " and idValuta >  1001"
        sql += vbCrLf + " and (definito=0)"
        cn.Execute(sql)

        sql = "update partitadoppiafifo set europrelievi =0"
        sql += vbCrLf + " where"
        sql += vbCrLf + " idprogettorendiconto = " & C_Progetto
        sql += vbCrLf + " and idValuta >  1001"
        sql += vbCrLf + " and (definito=0)"
        cn.Execute(sql)

        sql = "update partitadoppiafifo set darerendiconto =0"
        sql += vbCrLf + " where"
        sql += vbCrLf + " idprogettorendiconto = " & C_Progetto
        sql += vbCrLf + " and idValuta >  1001"
        sql += vbCrLf + " and (definito=0)"
        cn.Execute(sql)

        sql = "update partitadoppiafifo set avererendiconto =0"
        sql += vbCrLf + " where"
        sql += vbCrLf + " idprogettorendiconto = " & C_Progetto
        sql += vbCrLf + " and idValuta >  1001"
        sql += vbCrLf + " and (definito=0)"
        ' Unlike darerendiconto, avererendiconto is kept on rows where ReportLocked is set.
        sql += vbCrLf + " and (ReportLocked =0 or ReportLocked is null) "
        cn.Execute(sql)

        ' The rate reset has no definito filter, so final rows lose their rate here as well. It
        ' skips rows with SezIva or ReportLocked set, and the later ROUND update recomputes the
        ' rate only for rows whose definito is not 0.
        sql = "update partitadoppiafifo set tassocambio =0"
        sql += vbCrLf + " where"
        sql += vbCrLf + " idprogettorendiconto = " & C_Progetto
        sql += vbCrLf + " and idValuta >  1001"
        sql += vbCrLf + " and  (SezIva =0 or SezIva is null) "
        sql += vbCrLf + " and (ReportLocked =0 or ReportLocked is null) "
        cn.Execute(sql)

        ' Rows in the report currency always get rate 1, with no idValuta or definito filter.
        sql = "update partitadoppiafifo set tassocambio=1 where idprogettorendiconto=" & C_Progetto
        sql += vbCrLf + " and"
        sql += vbCrLf + " idValuta =  " & C_ValutaRic
        cn.Execute(sql)

        sql = "update partitadoppiafifo set eurodepositi=0, europrelievi=0, darerendiconto =0, avererendiconto =0"
        sql += vbCrLf + " where"
        sql += vbCrLf + " idprogettorendiconto = " & C_Progetto
        sql += vbCrLf + " and idValuta >  1001"
        sql += vbCrLf + " and  (SezIva =0 or SezIva is null) "
        sql += vbCrLf + " and (definito=0)"
        sql += vbCrLf + " and (ReportLocked =0 or ReportLocked is null) "
        cn.Execute(sql)

        ' Errors are ignored from here on, so a drop on a table that does not exist yet does not
        ' stop the create that follows.
        On Error Resume Next
        ' Working table names end in NomePc. Runs with different NomePc values use separate
        ' Entrate and Uscite tables.
        sql = "drop table Entrate" & NomePc
        cn.Execute(sql)
        ' Fatto defaults to 0 for every loaded row. The loop check further down keeps repeating
        ' the steps while any Entrate row still has fatto = 0, so one of the steps must set it for
        ' every row.
        sql = "create table Entrate" & NomePc
        sql += vbCrLf + " ( Idautonumber int not null identity(1,1),"
        sql += vbCrLf + " Data smalldatetime  not null,"
        sql += vbCrLf + " IdOrigine int not null,"
        sql += vbCrLf + " IdOrigineFiFo int not null,"
        sql += vbCrLf + " numerotransazione int not null,"
        sql += vbCrLf + " idsede  int not null,"
        sql += vbCrLf + " idValuta  int not null,"
        sql += vbCrLf + " idConto  int not null,"
        sql += vbCrLf + " Definito  bit not null default 0,"
        sql += vbCrLf + " idContoCp  int not null default 0,"
        sql += vbCrLf + " Entrate decimal(18,2) not null default 0,"
        sql += vbCrLf + " EntrateEuro decimal(18,2)  not null default 0,"
        sql += vbCrLf + " Uscite decimal(18,2)  not null default 0,"
        sql += vbCrLf + " UsciteEuro decimal(18,2)  not null default 0,"
        sql += vbCrLf + " Tasso decimal(18,6)  not null default 0,"
        sql += vbCrLf + " TassoResiduo decimal(18,6)  not null default 0,"
        sql += vbCrLf + " Residuo decimal(18,2)  not null default 0,"
        sql += vbCrLf + " ResiduoEuro decimal(18,2)  not null default 0,"
        sql += vbCrLf + " IsoValuta nvarchar(5) null,"
        sql += vbCrLf + " Description nvarchar(255) null,"
        sql += vbCrLf + " Fatto bit NOT NULL  DEFAULT 0)"
        cn.Execute(sql)
        sql = "drop table Uscite" & NomePc
        cn.Execute(sql)
        ' Uscite has the same amount and rate columns as Entrate plus the Oneri and Cassa
        ' transaction and office pairs, all defaulting to 0. Its rows are the ones listed on the
        ' TassiFifo sheet at the end.
        sql = "create table Uscite" & NomePc
        sql += vbCrLf + " ( Idautonumber int not null identity(1,1),"
        sql += vbCrLf + " Data smalldatetime  not null,"
        sql += vbCrLf + " IdOrigine int not null,"
        sql += vbCrLf + " IdOrigineFiFo int not null,"
        sql += vbCrLf + " numerotransazione int not null,"
        sql += vbCrLf + " idsede  int not null,"
        sql += vbCrLf + " idValuta  int not null,"
        sql += vbCrLf + " Definito  bit not null default 0,"
        sql += vbCrLf + " idConto  int not null,"
        sql += vbCrLf + " idContoCp  int not null default 0,"
        sql += vbCrLf + " Entrate decimal(18,2) not null default 0,"
        sql += vbCrLf + " EntrateEuro decimal(18,2)  not null default 0,"
        sql += vbCrLf + " Uscite decimal(18,2)  not null default 0,"
        sql += vbCrLf + " UsciteEuro decimal(18,2)  not null default 0,"
        sql += vbCrLf + " Tasso decimal(18,6)  not null default 0,"
        sql += vbCrLf + " TassoResiduo decimal(18,6)  not null default 0,"
        sql += vbCrLf + " Residuo decimal(18,2)  not null default 0,"
        sql += vbCrLf + " ResiduoEuro decimal(18,2)  not null default 0,"
        sql += vbCrLf + " IsoValuta nvarchar(5) null,"
        sql += vbCrLf + " Description nvarchar(255) null,"
        sql += vbCrLf + " numerotransazioneOneri int not null default 0,"
        sql += vbCrLf + " idsedeOneri  int not null default 0,"
        sql += vbCrLf + " numerotransazioneCassa int not null default 0,"
        sql += vbCrLf + " idsedeCassa  int not null default 0,"
        sql += vbCrLf + " Fatto bit NOT NULL  DEFAULT 0)"
        cn.Execute(sql)

        Close_rrcd()

        EntrateAperturaFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)
        ' The last argument is True for this first load and False for the reload inside the loop.
        CaricaEntrateFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic, True)

        ' Numbering right after the first load gives every new FIFO row of the project a temporary
        ' number before matching starts. Because NumFifo is not reset, the numbers keep rising
        ' across all the calls in this routine.
        AggiornaNumFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)

        ' C_Conto is shared module state and is cleared before the matching loop starts.
        C_Conto = 0
160:
        ' Label 160 marks the start of the matching loop. There is no iteration limit: the loop
        ' ends only when no Entrate row is left with fatto = 0.
        ApplicaFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)
        ' Inside the loop, AggiornaNumFifo runs after each step that can leave unnumbered FIFO
        ' rows, so the next step always sees a numbered table.
        AggiornaNumFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)
        ConvertiPDFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)
        ConvertiEntratePDFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)

        ' ConvertEntrateFifo is called with False here, in the same way as the reload below,
        ' unlike the first load, which passes True.
        ConvertEntrateFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic, False)
        AggiornaNumFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)
        CaricaEntrateFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic, False)
        AggiornaNumFifo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)
        ' Mode 1, 2 opens a keyset cursor with pessimistic locking. The recordset is closed on
        ' both branches before the jump, so it can be reopened.
        rrcd1.Open("select * from Entrate" & NomePc & " where fatto = 0", cn, 1, 2)
        If rrcd1.EOF Then
            rrcd1.Close()
        Else
            rrcd1.Close()
            GoTo 160
        End If
        ' BusteFiFo and AcquistiFiFo run once, only after the matching loop has ended.
        BusteFiFo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)
        AcquistiFiFo(DataInizio, DataFine, Check2, Option5, C_Progetto, C_ValutaRic)
        ' After matching, rows of this project with all four amounts at 0 are deleted.
        sql = "delete from partitadoppiafifo where importodepositi=0 and importoprelievi=0 and eurodepositi=0 and europrelievi=0 and idprogettorendiconto=" & C_Progetto
        sql += vbCrLf + " and"
        sql += vbCrLf + " idValuta >  1001"
        cn.Execute(sql)
        ' Turning null rates into 0 makes them count in the AVG below. For example, split rates of
        ' 1.2 and null average to 1.2 while the null remains, but to 0.6 once it has become 0,
        ' unless the ROUND update sets that row again.
        sql = "update partitadoppiafifo set tassocambio=0 where tassocambio is null and idprogettorendiconto=" & C_Progetto
        sql += vbCrLf + " and"
        sql += vbCrLf + " idValuta >  1001"
        cn.Execute(sql)
        ControllaArrotondamento(DataInizio, DataFine, C_Progetto, Option5)

        ' Errors in the rate update are ignored. The errore handler is restored just before the
        ' grouped recordset is opened.
        On Error Resume Next
        Close_rrcd()
        ' The rate is the local amount divided by the euro amount. For example, ImportoPrelievi
        ' 1500 and EuroPrelievi 1000 give 1.5. The non-zero euro filter avoids division by zero,
        ' and rows with definito = 0 are left as the matching steps set them.
        sql = "update partitadoppiafifo set tassocambio =ROUND((ImportoPrelievi + ImportoDepositi) / (EuroPrelievi + EuroDepositi), 6)"
        sql += vbCrLf + " where"
        sql += vbCrLf + " idprogettorendiconto = " & C_Progetto
        sql += vbCrLf + " and not (EuroPrelievi + EuroDepositi) =0"
        sql += vbCrLf + " and (not (definito =  0))"
        sql += vbCrLf + " and"
        sql += vbCrLf + " idValuta >  1001"
        sql += vbCrLf + " and  (SezIva =0 or SezIva is null) "
        cn.Execute(sql)
        With rrcd1
            ' This returns one row per IdOrigine, summing dare and avere over all FIFO split rows
            ' of that original transaction. The totals are then written back to the matching
            ' partitadoppia row.
            sql = "select "
            sql += vbCrLf + " IdOrigine,"
            sql += vbCrLf + " sum(darerendiconto) as darerendiconto,"
            sql += vbCrLf + " sum(avererendiconto) as avererendiconto,"
            ' The rate sent back is a plain average, not weighted by amount. Split rows at 1.5 and
            ' 1.7 give 1.6 whatever their sizes.
            sql += vbCrLf + " AVG(tassocambio) as Tassocambio"
            sql += vbCrLf + " from partitadoppiafifo"
            sql += vbCrLf + " where  idprogettorendiconto=" & C_Progetto
            ' Rows in the report currency are left out here. The bulk update after this loop sets
            ' them directly.
            sql += vbCrLf + " and not idValuta = " & C_ValutaRic
            If Option5 Then
                sql += vbCrLf + " and DataReport "
            Else
                sql += vbCrLf + " and datatransazione "
            End If
            ' BETWEEN includes both DataInizio and DataFine.
            sql += vbCrLf + " between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            sql += vbCrLf + " group by"
            sql += vbCrLf + " IdOrigine"
            ' From here on a failing statement is shown and skipped instead of ending the
            ' write-back.
            On Error GoTo errore
            ' A keyset cursor is needed for RecordCount. MoveLast makes the count complete before
            ' the percentage step is worked out.
            .Open(sql, cn, 1, 2)
            ' P and PP drive the progress bar. They are reset here so a previous run's position
            ' does not carry over.
            P = 0
            PP = 0
            P1 = 0
            PP1 = 0
            If Not .EOF Then
                .MoveLast()
                ' P is the share of the progress bar per record. With 40 records, P = 2.5 and the
                ' bar reaches 100 on the last record.
                P = 100 / rrcd1.RecordCount
                .MoveFirst()
            End If
            Do While Not .EOF
                ' IdOrigine holds the partitadoppia idTransazione copied when the FIFO rows were
                ' built, so it finds the source row of each group.
                sql = "select * from partitadoppia where idtransazione = " & .Fields("idorigine").Value
                rrcd0.Open(sql, cn, 1, 2)
                ' When no partitadoppia row matches, the field writes below raise an error. The
                ' errore handler shows it and resumes with the next statement.
                If rrcd0.EOF Then Stringa = .Fields("idorigine").Value
                rrcd0.Fields("Darerendiconto").Value = .Fields("Darerendiconto").Value
                rrcd0.Fields("AvereRendiconto").Value = .Fields("AvereRendiconto").Value
                rrcd0.Fields("TassoCambio").Value = Math.Round(.Fields("Tassocambio").Value, 6)
                ' IsoValuta records the report currency's ISO code on each updated source row.
                rrcd0.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(C_ValutaRic)
                rrcd0.Update()
                rrcd0.Close()
                ' Keeps PP at or below 100. If one more step would pass 100, PP restarts at 2 × P.
                If PP + P > 100 Then PP = P
                PP += P
                ' Progress is shown on whichever of the two forms islD reports, checking the first
                ' form before the second.
                If islD("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = CInt(PP)
                ElseIf islD("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = CInt(PP)
                End If
                .MoveNext()
            Loop
            .Close()
        End With
        ' Report-currency rows need no conversion: deposits become dare, withdrawals become avere
        ' and the rate is 1. A 200 deposit gives darerendiconto 200.
        sql = "update partitadoppia"
        sql += vbCrLf + " set"
        sql += vbCrLf + " darerendiconto=importodepositi,"
        sql += vbCrLf + " avererendiconto=importoprelievi,"
        sql += vbCrLf + " tassocambio=1,"
        sql += vbCrLf + " IsoValuta='" & ValutaIdeale.F_ValutaIso(C_ValutaRic) & "'"
        sql += vbCrLf + " where  idprogettorendiconto=" & C_Progetto
        sql += vbCrLf + " and idValuta = " & C_ValutaRic
        If Option5 Then
            sql += vbCrLf + " and DataReport "
        Else
            sql += vbCrLf + " and datatransazione "
        End If
        sql += vbCrLf + " between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        cn.Execute(sql)

        ' C_Conto is cleared again and the handler is restored before the sheet is written.
        MyXl.Application.Visible = True
        C_Conto = 0
        On Error GoTo errore
        ' After TassiFifo gets the focus, every cell is selected so the font settings below apply
        ' to the whole sheet.
        FocusSheet("TassiFifo")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' The second block sets the same font with Size 8. Together they leave the whole sheet in
        ' 8-point Times New Roman with no underline.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        Rig = 1
        Col = 1
        ' The project row supplies the header block in rows 1 to 5 of the sheet.
        rrcd0.Open("select * from progetti where id = " & C_Progetto, cn, 1, 2)
        N = 0
        ' Each header line is written only when IsNt returns False for its field. Sheet row 3 is
        ' always left empty.
        If IsNt(rrcd0.Fields("projectlocation").Value) = False Then
            MyXl.Application.Cells(1, 2).Value = "Project Location :"
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("projectlocation").Value
        End If

        If IsNt(rrcd0.Fields("kindofproject").Value) = False Then
            MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If

        If IsNt(rrcd0.Fields("number").Value) = False Then
            MyXl.Application.Cells(4, 2).Value = "Project Number:"
            MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If

        ' Duration and extension have no IsNt check, so they are written even when the date fields
        ' are empty.
        MyXl.Application.Cells(5, 2).Value = "Project Duration: From " & rrcd0.Fields("iddatestart").Value & " to " & rrcd0.Fields("iddateend").Value
        MyXl.Application.Cells(5, 6).Value = "Extention to  " & rrcd0.Fields("IdDateProroga").Value
        rrcd0.Close()

        Col = 0
        z = 8
        rr = 0
        ' Column headers go on row 7. Rig is then increased once, so data starts on row 8, and
        ' each account heading adds a further row.
        Rig = 7
        Col = 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Data"
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Nr.Reg"
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Sede"
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Descrizione"
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Valuta"
        Col += 1
        ' The group caption goes one row above the column headers, over column 6.
        MyXl.Application.Cells(Rig - 1, Col).Font.Bold = True
        MyXl.Application.Cells(Rig - 1, Col).Value = "  Movimento contabile"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Valuta"
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Avere Valuta"
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Avere Euro"
        ' Jumping to column 11 puts Tasso, Conto and Convertito over columns 11 to 13, which each
        ' data row fills.
        Col += 1
        Col += 1
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Tasso"
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Conto"
        Col += 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = "Convertito"
        Rig += 1
        ' The INNER JOINs leave out any Uscite row without a matching conti, ledger or elencosedi
        ' row. The ordering groups rows by currency and then by account, so one account used in
        ' two currencies gets two headings.
        sql = "SELECT     "
        sql += vbCrLf + " TOP 100 PERCENT "
        sql += vbCrLf + " Uscite" & NomePc & ".Data, "
        If Option5 Then
            sql += vbCrLf + " " & NomeContabilità & ".DataReport, "
        Else
            sql += vbCrLf + " " & NomeContabilità & ".datatransazione, "
        End If
        sql += vbCrLf + " Uscite" & NomePc & ".IsoValuta,"
        sql += vbCrLf + " Uscite" & NomePc & ".Entrate, "

        sql += vbCrLf + " " & NomeContabilità & ".ImportoDepositi,"
        sql += vbCrLf + "  Uscite" & NomePc & ".Uscite, "
        sql += vbCrLf + " " & NomeContabilità & ".ImportoPrelievi,"
        sql += vbCrLf + " Uscite" & NomePc & ".EntrateEuro, "
        sql += vbCrLf + " " & NomeContabilità & ".EuroDepositi, "
        sql += vbCrLf + " Uscite" & NomePc & ".UsciteEuro, "
        sql += vbCrLf + " " & NomeContabilità & ".EuroPrelievi,"
        sql += vbCrLf + " elencosedi.Città, "
        sql += vbCrLf + " " & NomeContabilità & ".NumeroTransazione, "
        sql += vbCrLf + " Uscite" & NomePc & ".numerotransazione AS Expr1,"
        sql += vbCrLf + " Uscite" & NomePc & ".idsede, "
        sql += vbCrLf + " " & NomeContabilità & ".Description, "
        sql += vbCrLf + " Uscite" & NomePc & ".TassoResiduo, "
        sql += vbCrLf + " " & NomeContabilità & ".TassoCambio,"
        sql += vbCrLf + " Uscite" & NomePc & ".idConto, "
        sql += vbCrLf + " Uscite" & NomePc & ".Description AS Expr2, "
        sql += vbCrLf + " Uscite" & NomePc & ".Idautonumber,"
        sql += vbCrLf + " Uscite" & NomePc & ".IdOrigine,"
        sql += vbCrLf + " Uscite" & NomePc & ".Fatto,"
        sql += vbCrLf + " conti.NomeConto"
        sql += vbCrLf + " FROM         "
        sql += vbCrLf + " Uscite" & NomePc & " "
        sql += vbCrLf + " INNER JOIN conti ON Uscite" & NomePc & ".idConto = conti.IdConto "
        sql += vbCrLf + " INNER JOIN " & NomeContabilità & " ON Uscite" & NomePc & ".IdOrigine = " & NomeContabilità & ".IdOrigine "
        sql += vbCrLf + " INNER JOIN elencosedi ON " & NomeContabilità & ".IdSede = elencosedi.IdSede"
        sql += vbCrLf + " ORDER BY "
        sql += vbCrLf + " Uscite" & NomePc & ".IsoValuta, "
        sql += vbCrLf + " Uscite" & NomePc & ".idConto, "
        sql += vbCrLf + " Uscite" & NomePc & ".Data, "
        If Option5 Then
            sql += vbCrLf + " " & NomeContabilità & ".DataReport, "
        Else
            sql += vbCrLf + " " & NomeContabilità & ".datatransazione, "
        End If
        sql += vbCrLf + " " & NomeContabilità & ".numerotransazione , "
        sql += vbCrLf + " ElencoSedi.Città"


        ' Mode 1, 2 is the same keyset and pessimistic pair used elsewhere in the routine.
        rrcd1.Open(sql, cn, 1, 2)

        ' Starting empty makes the first row print an account heading, unless its account name is
        ' empty.
        ContoPrecedente = ""
        ' Lt = 0 and U empty make the first row write its transaction details, unless its number
        ' is 0 and its city is empty.
        Lt = 0
        U = ""
        Do While rrcd1.EOF = False
            ' A new heading row is written whenever the account name changes from the previous
            ' row.
            If Not ContoPrecedente = rrcd1.Fields("nomeconto").Value Then
                Rig += 1
                ContoPrecedente = rrcd1.Fields("nomeconto").Value
                MyXl.Application.Cells(Rig, 1).Font.Bold = True
                MyXl.Application.Cells(Rig, 1).Value = "Conto uscite : " & rrcd1.Fields("nomeconto").Value

            End If
            Rig += 1
            Col = 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("data").Value
            ' Columns 2 to 7 are written only when the transaction number or city differs from the
            ' previous row. Two Uscite rows from transaction 15 in one city fill these columns
            ' once; the second row gets only column 1 and columns 9 to 13.
            If Not Lt = rrcd1.Fields("numerotransazione").Value Or Not U = rrcd1.Fields("città").Value Then
                Lt = rrcd1.Fields("numerotransazione").Value
                U = rrcd1.Fields("città").Value
                Col += 1
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("data").Value
                Col += 1
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("numerotransazione").Value
                Col += 1
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("città").Value
                Col += 1
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("Description").Value
                Col += 1
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("IsoValuta").Value
                Col += 1
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("importoprelievi").Value
                Col += 1

            Else
                ' Seven steps move Col from 1 to 8, the same column the other branch ends on, so
                ' the shared writes below land in the same columns either way.
                Col += 1
                Col += 1
                Col += 1
                Col += 1
                Col += 1
                Col += 1
                Col += 1
            End If
            ' Columns 9 to 13 are filled for every row: the Uscite amount, its euro value, the
            ' ledger TassoCambio, the account name and the fatto flag.
            Col += 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("Uscite").Value
            Col += 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("usciteeuro").Value
            Col += 1
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
            ' This TassoCambio comes from the ledger table in the join, not from the TassoResiduo
            ' of the Uscite row.
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("TassoCambio").Value
            Col += 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("nomeconto").Value
            Col += 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("fatto").Value
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        Close_rrcd()
        ' Excel is hidden again once the listing is written.
        MyXl.Application.Visible = False

' Stops normal flow from falling into the errore handler.
Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
