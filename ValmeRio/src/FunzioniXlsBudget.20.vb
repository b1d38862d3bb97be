' Builds per-workstation report tables from the accounting ledger and exports project budgets to
' Excel workbooks through ADO and Excel automation. CaricaSalFinJournal fills the table Journal
' plus NomePc with one row per project, currency and site combination. It then computes a balance
' column for each account listed in the companion CP and Curr tables and removes rows whose
' balances are all zero. ControllaBudgets walks the open projects and, for each whose budget name
' passes VerificaNomeBudget, calls PreparaBudgetSerieXls and then Exp_Budget, which reads the
' EstraiBudget plus NomePc table and saves a filled copy of the ImportaBudget template. The
' methods share the module-level sql string, the connection cn and the rrcd recordsets, and each
' shows errors in a message box and resumes at the next statement.
Imports ADODB

Imports System.Reflection

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop


Partial Module FunzioniXlsBudget

    ''' <summary>
    ''' Needs the Journal, JournalCP and JournalCurr tables for NomePc, with the CP and Curr first
    ''' rows holding Col1 to ColNC; NC sets how many ColiBalance columns are computed and tested.
    ''' </summary>
    Private Sub CaricaSalFinJournal(DataInizio As Date, DataFine As Date, C_Sede As Double, NC As Integer, NoHw As Boolean)

        ' A failing statement shows its message and execution resumes at the next line, so one bad
        ' query does not stop the remaining columns or the final delete.
        On Error GoTo L0

        sql = "INSERT INTO "

        sql = sql & vbCrLf & "  Journal" & NomePc & " ("

        sql = sql & vbCrLf & "  idProgetto "
        sql = sql & vbCrLf & ",  IdValuta"
        sql = sql & vbCrLf & ",  idsede "
        sql = sql & vbCrLf & ",  idsedecompetenza "
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & "select   "
        sql = sql & vbCrLf & "  P.idprogettorendiconto "
        sql = sql & vbCrLf & ",  p.IdValuta"
        sql = sql & vbCrLf & ",  p.idsedeamm"
        sql = sql & vbCrLf & ",  p.idsedeCompetenza"
        sql = sql & vbCrLf & "  from "
        sql = sql & NomeContabilità & " P "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (p.idsedecompetenza=" & C_Sede & " )  "
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & " (P.datatransazione  between " & StringaData(DataInizio) & " and " & StringaData(DataFine) & " )  "
        ' The EXISTS test is tied to P only through the competence site: a site qualifies when any
        ' of its ledger rows uses a mastro 3 account whose idgruppi starts with C.IV.
        sql = sql & vbCrLf & " AND EXISTS ( select C.IdConto from " & NomeContabilità & " PP "
        sql = sql & vbCrLf & "   inner join conti C on PP.idconto=c.idconto"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (PP.idsedecompetenza=P.idsedecompetenza )  "
        ' With NoHw the group code must also end in 2, e.g. C.IV.1.2 matches but C.IV.1.1 does
        ' not.
        If NoHw Then
            sql = sql & vbCrLf & "  and ((C.idmastro = 3) and (C.idgruppi like 'C.IV.%2'))"
        Else
            sql = sql & vbCrLf & "  and ((C.idmastro = 3) and (C.idgruppi like 'C.IV.%'))"
        End If
        sql = sql & vbCrLf & " )  "
        ' Grouping on the four inserted columns gives one journal row per distinct project,
        ' currency, administrative site and competence site, however many transactions fall in the
        ' period.
        sql = sql & vbCrLf & " GROUP BY  "
        sql = sql & vbCrLf & "  P.idprogettorendiconto "
        sql = sql & vbCrLf & ",  p.IdValuta"
        sql = sql & vbCrLf & ",  p.idsedeamm"
        sql = sql & vbCrLf & ",  p.idsedeCompetenza"

        cn.Execute(sql)

        ' Only the first row of each recordset is read: the CP row gives the account id for each
        ' column and the Curr row gives the currency id paired with it.
        Dim rs As Recordset = rrcd1
        sql = "  SELECT * FROM Journal" & NomePc & "CP"
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        sql = "  SELECT * FROM   Journal" & NomePc & "Curr "
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Dim NC_I As Double
        Dim TP_I As Double
        For i = 1 To NC
            ' Clearing NC_I first matters because a null field raises an error, the handler
            ' resumes at the next line, and NC_I would otherwise keep the previous column's
            ' account.
            NC_I = 0
            NC_I = rs.Fields("Col" & i).Value
            TP_I = rrcd2.Fields("Col" & i).Value

            If IsNt(NC_I) = False Then

                sql = "UPDATE  "
                sql = sql & vbCrLf & "  Journal" & NomePc & " SET"
                ' The subquery sums deposits minus withdrawals for the journal row's own project,
                ' sites and currency on account NC_I. Because IdValuta must also equal TP_I, rows
                ' in other currencies match nothing and get null. Example: deposits 500 and
                ' withdrawals 200 in the period give 300.
                sql = sql & vbCrLf & " Col" & i & "Balance = (Select Sum(ImportoDepositi-ImportoPrelievi) As IMP from " & NomeContabilità
                sql = sql & vbCrLf & " WHERE"
                sql = sql & vbCrLf & " (Idprogettorendiconto = Journal" & NomePc & ".idProgetto)"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (IdSedeamm = Journal" & NomePc & ".IdSede)"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (idsedecompetenza = Journal" & NomePc & ".idsedecompetenza)"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " (IdValuta = Journal" & NomePc & ".IdValuta)"
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " (IdConto = " & NC_I & ")"
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " (IdValuta = " & TP_I & ")"
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " (datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine) & ")"
                ' Transactions that share number and site with any line on the Id_contoChiusuraP
                ' account are left out entirely, not just that line.
                sql = sql & vbCrLf & " and (NOT EXISTS"
                sql = sql & vbCrLf & " (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B  "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " )))"
                ' Transactions holding a line on the Id_contoApertura account are excluded only
                ' when that line is dated after DataInizio; such a line dated exactly on
                ' DataInizio still counts.
                sql = sql & vbCrLf & " and (NOT EXISTS"
                sql = sql & vbCrLf & " (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B  "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & " and datatransazione > " & StringaData(DataInizio)
                sql = sql & vbCrLf & " )))"
                sql = sql & vbCrLf & " )"

                cn.Execute(sql)

                ' Turning nulls into 0 lets the final delete compare each computed column with =
                ' 0, which a null would never satisfy.
                sql = "UPDATE  "
                sql = sql & vbCrLf & "  Journal" & NomePc & " SET"
                sql = sql & vbCrLf & " Col" & i & "Balance = 0 where Col" & i & "Balance is null"
                cn.Execute(sql)
            End If

        Next i

        rrcd2.Close()
        rs.Close() : rs = Nothing


        ' Rows whose computed balances are all zero are removed; with NC = 3 the condition reads
        ' Col1Balance =0 AND Col2Balance =0 AND Col3Balance =0, and with NC below 2 only
        ' Col1Balance is tested.
        sql = "DELETE FROM "
        sql = sql & vbCrLf & "  Journal" & NomePc & " where"
        sql = sql & vbCrLf & " Col1Balance =0"
        For i = 2 To NC
            sql = sql & vbCrLf & " AND  Col" & i & "Balance =0"
        Next
        cn.Execute(sql)

        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs the budget export for each project that is not closed and whose id is above 10000001,
    ''' treating a null chiuso the same as 0.
    ''' </summary>
    Public Sub ControllaBudgets()
        On Error GoTo L0

        Dim rs As Recordset = rrcd0
        ' Opening the shared rrcd0 fails if it is already open, so callers must leave it closed;
        ' it is closed again after the loop.
        rs.Open("select * from progetti where (chiuso = 0 or chiuso is null) and id > 10000001", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim C_Progetto As Double
        Dim C_Valuta As Double
        Do While Not rs.EOF

            Dim NomeBudget As String = rs.Fields("Description").Value
            Dim Titolobreve As String = rs.Fields("Titolobreve").Value
            C_Progetto = rs.Fields("ID").Value
            C_Valuta = rs.Fields("IdValutaReport").Value
            Dim StartData As Date = rs.Fields("IdDateStart").Value
            Dim ProrogaData As Date = rs.Fields("IdDateProroga").Value
            ' Projects whose Description fails VerificaNomeBudget are skipped; otherwise the
            ' preparation step runs before the export, with the same project, currency and dates.
            If VerificaNomeBudget(NomeBudget) = True Then

                ' Errors while preparing or exporting are shown by L0 and the loop continues.
                On Error GoTo L0
                PreparaBudgetSerieXls(NomeBudget, C_Progetto, C_Valuta, StartData, ProrogaData)
                Exp_Budget(NomeBudget, Titolobreve, C_Valuta, C_Progetto)
            End If
            rs.MoveNext()
        Loop
        rs.Close() : rs = Nothing

        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills the Budget sheet of the ImportaBudget template from A3 with budget lines plus heading
    ''' rows, then saves a copy named after the cleaned short title. It returns before opening Excel
    ''' when IsNt reports Nome_tabella.
    ''' </summary>
    Private Sub Exp_Budget(Nome_tabella As String, TitoloBreve As String, C_Valuta As Double, C_Progetto As Double)
        If IsNt(Nome_tabella) Then Exit Sub
        On Error GoTo L0
        Dim p As String = NomeFolderTemp & "\ImportaBudget.xlsx"
        GetExcel(p)
        MyXl.Application.Visible = True
        Dim s As String = "Budget"

        FocusSheet(s)
        MyXl.Application.Cells.Select()
        xlSheet.Cells(1, 1).Select()

        ' Rig, Col, i and rrD are shared module-level values; after these lines Rig is 3 and Col,
        ' i and rrD are 0.
        Rig = 2 : Col = 12
        Rig = 2

        rrD = 0
        On Error GoTo L0


        i = 0
        Col = 0
        Rig = Rig + 1

        Dim SiglaValuta As String = F_ValutaIso(C_Valuta)


        ' NumCol comes from F_ContaTitoli and decides whether the level-2 and level-3 heading
        ' queries are appended.
        Dim NumCol As Integer = F_ContaTitoli(C_Progetto)
        Dim NomeDellaValuta As String = SiglaValuta
        ' The first SELECT supplies the detail lines, and its column names, such as BudgetItem,
        ' name the columns of the whole UNION; the currency ISO code is written as a literal in
        ' every row.
        sql = "Select"
        sql = sql & vbCrLf & " Category +'.' as BudgetItem"
        sql = sql & vbCrLf & ", Number"
        sql = sql & vbCrLf & ", ContoReport"
        sql = sql & vbCrLf & ", nomeconto"
        sql = sql & vbCrLf & ", PdC"
        sql = sql & vbCrLf & ", UnMisura"
        sql = sql & vbCrLf & ", Quant"
        sql = sql & vbCrLf & ", Price "

        sql = sql & vbCrLf & ", '" & NomeDellaValuta & "' as Curr"
        sql = sql & vbCrLf & ", FirstBudgetApproved "
        sql = sql & vbCrLf & ", Revision1 "
        sql = sql & vbCrLf & ", Revision2 "
        sql = sql & vbCrLf & ", Revision3 "
        sql = sql & vbCrLf & ", Revision4 "
        sql = sql & vbCrLf & ", Revision5 "

        sql = sql & vbCrLf & ", Budget1 "
        sql = sql & vbCrLf & ", Budget2 "
        sql = sql & vbCrLf & ", Budget3 "
        sql = sql & vbCrLf & ", Budget4 "
        sql = sql & vbCrLf & ", Budget5 "
        sql = sql & vbCrLf & ", Budget6 "
        sql = sql & vbCrLf & ", Budget7 "
        sql = sql & vbCrLf & ", Budget8 "
        sql = sql & vbCrLf & ", Budget9 "
        sql = sql & vbCrLf & ", Budget10 "
        sql = sql & vbCrLf & ", Budget11 "
        sql = sql & vbCrLf & ", Budget12 "

        sql = sql & vbCrLf & " FROM EstraiBudget" & NomePc

        ' Each distinct level-1 title T1 adds one heading row with description Dt1 and every
        ' quantity and amount at 0; UNION also drops duplicate rows.
        sql = sql & vbCrLf & " UNION Select "

        sql = sql & vbCrLf & " T1"

        sql = sql & vbCrLf & ", '' as Number"
        sql = sql & vbCrLf & ", T1 as ContoReport"
        sql = sql & vbCrLf & ", Dt1 as nomeconto"

        sql = sql & vbCrLf & ", '' as PdC"
        sql = sql & vbCrLf & ", '' as UnMisura"
        sql = sql & vbCrLf & ", 0 as Quant"
        sql = sql & vbCrLf & ", 0 as Price "

        sql = sql & vbCrLf & ", '" & NomeDellaValuta & "' as Curr"

        sql = sql & vbCrLf & ", 0 as FirstBudgetApproved "
        sql = sql & vbCrLf & ", 0 as Revision1 "
        sql = sql & vbCrLf & ", 0 as Revision2 "
        sql = sql & vbCrLf & ", 0 as Revision3 "
        sql = sql & vbCrLf & ", 0 as Revision4 "
        sql = sql & vbCrLf & ", 0 as Revision5 "

        sql = sql & vbCrLf & ", 0 as Budget1 "
        sql = sql & vbCrLf & ", 0 as Budget2 "
        sql = sql & vbCrLf & ", 0 as Budget3 "
        sql = sql & vbCrLf & ", 0 as Budget4 "
        sql = sql & vbCrLf & ", 0 as Budget5 "
        sql = sql & vbCrLf & ", 0 as Budget6 "
        sql = sql & vbCrLf & ", 0 as Budget7 "
        sql = sql & vbCrLf & ", 0 as Budget8 "
        sql = sql & vbCrLf & ", 0 as Budget9 "
        sql = sql & vbCrLf & ", 0 as Budget10 "
        sql = sql & vbCrLf & ", 0 as Budget11 "
        sql = sql & vbCrLf & ", 0 as Budget12 "

        sql = sql & vbCrLf & " FROM EstraiBudget" & NomePc

        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " T1, Dt1"


        ' Level-2 headings join T1 and T2 with a dot, e.g. T1 = A and T2 = 1 give A.1; the HAVING
        ' drops groups where T2 is null, since concatenating with null yields null.
        If NumCol > 1 Then
            sql = sql & vbCrLf & " UNION Select "

            sql = sql & vbCrLf & " T1+'.'+T2 as T1"

            sql = sql & vbCrLf & ", '' as Number"
            sql = sql & vbCrLf & ", T1+'.'+T2 as ContoReport"
            sql = sql & vbCrLf & ", Dt2 as nomeconto"

            sql = sql & vbCrLf & ", '' as PdC"
            sql = sql & vbCrLf & ", '' as UnMisura"
            sql = sql & vbCrLf & ", 0 as Quant"
            sql = sql & vbCrLf & ", 0 as Price "

            sql = sql & vbCrLf & ", '" & NomeDellaValuta & "' as Curr"

            sql = sql & vbCrLf & ", 0 as FirstBudgetApproved "
            sql = sql & vbCrLf & ", 0 as Revision1 "
            sql = sql & vbCrLf & ", 0 as Revision2 "
            sql = sql & vbCrLf & ", 0 as Revision3 "
            sql = sql & vbCrLf & ", 0 as Revision4 "
            sql = sql & vbCrLf & ", 0 as Revision5 "

            sql = sql & vbCrLf & ", 0 as Budget1 "
            sql = sql & vbCrLf & ", 0 as Budget2 "
            sql = sql & vbCrLf & ", 0 as Budget3 "
            sql = sql & vbCrLf & ", 0 as Budget4 "
            sql = sql & vbCrLf & ", 0 as Budget5 "
            sql = sql & vbCrLf & ", 0 as Budget6 "
            sql = sql & vbCrLf & ", 0 as Budget7 "
            sql = sql & vbCrLf & ", 0 as Budget8 "
            sql = sql & vbCrLf & ", 0 as Budget9 "
            sql = sql & vbCrLf & ", 0 as Budget10 "
            sql = sql & vbCrLf & ", 0 as Budget11 "
            sql = sql & vbCrLf & ", 0 as Budget12 "

            sql = sql & vbCrLf & " FROM EstraiBudget" & NomePc

            sql = sql & vbCrLf & " GROUP BY"
            sql = sql & vbCrLf & " T1+'.'+T2"
            sql = sql & vbCrLf & ", Dt2"

            sql = sql & vbCrLf & " HAVING (NOT (T1 + '.' + T2 IS NULL))"

        End If
        ' Level-3 headings follow the same pattern with T3 and Dt3, e.g. A.1.2, and are added only
        ' when the project has more than two levels.
        If NumCol > 2 Then
            sql = sql & vbCrLf & " UNION Select "

            sql = sql & vbCrLf & " T1+'.'+T2+'.'+T3 as T1"

            sql = sql & vbCrLf & ", '' as Number"
            sql = sql & vbCrLf & ", T1+'.'+T2+'.'+T3 as ContoReport"
            sql = sql & vbCrLf & ", Dt3 as nomeconto"

            sql = sql & vbCrLf & ", '' as PdC"
            sql = sql & vbCrLf & ", '' as UnMisura"
            sql = sql & vbCrLf & ", 0 as Quant"
            sql = sql & vbCrLf & ", 0 as Price "

            sql = sql & vbCrLf & ", '" & NomeDellaValuta & "' as Curr"

            sql = sql & vbCrLf & ", 0 as FirstBudgetApproved "
            sql = sql & vbCrLf & ", 0 as Revision1 "
            sql = sql & vbCrLf & ", 0 as Revision2 "
            sql = sql & vbCrLf & ", 0 as Revision3 "
            sql = sql & vbCrLf & ", 0 as Revision4 "
            sql = sql & vbCrLf & ", 0 as Revision5 "

            sql = sql & vbCrLf & ", 0 as Budget1 "
            sql = sql & vbCrLf & ", 0 as Budget2 "
            sql = sql & vbCrLf & ", 0 as Budget3 "
            sql = sql & vbCrLf & ", 0 as Budget4 "
            sql = sql & vbCrLf & ", 0 as Budget5 "
            sql = sql & vbCrLf & ", 0 as Budget6 "
            sql = sql & vbCrLf & ", 0 as Budget7 "
            sql = sql & vbCrLf & ", 0 as Budget8 "
            sql = sql & vbCrLf & ", 0 as Budget9 "
            sql = sql & vbCrLf & ", 0 as Budget10 "
            sql = sql & vbCrLf & ", 0 as Budget11 "
            sql = sql & vbCrLf & ", 0 as Budget12 "

            sql = sql & vbCrLf & " FROM EstraiBudget" & NomePc

            sql = sql & vbCrLf & " GROUP BY"
            sql = sql & vbCrLf & " T1+'.'+T2+'.'+T3"
            sql = sql & vbCrLf & ", Dt3"

            sql = sql & vbCrLf & " HAVING (NOT (T1+'.'+T2+'.'+T3 IS NULL))"

        End If
        ' Sorting on BudgetItem places each heading before its lines when Category holds the same
        ' dotted path: heading A.1 sorts before detail value A.1. because it is its prefix.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " BudgetItem"
        sql = sql & vbCrLf & ",ContoReport"

        MyXl.Application.Visible = True

        ' The query result is written into the active Budget sheet starting at cell A3.
        Call ExportRsetInXls("A3", sql)
        ' The short title passes through Controlla_stringa before it becomes part of the file
        ' name.
        TitoloBreve = Controlla_stringa(TitoloBreve)
        Dim cartella As String = "C:\Coge\Cogedati\Agg_Budget_" & TitoloBreve
        MyXl.Application.Visible = False
        cartella = cartella & ".xlsx"

        ' SaveCopyAs writes the workbook to the new path while the open workbook keeps its
        ' template name.
        xlBook.SaveCopyAs(cartella)
        CloseExcel()

        Exit Sub
' Besides the message, the failing query text is saved with SalvaInTxtComando so it can be
' inspected, then execution resumes.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
