' Fills the "Wip" worksheet of the Excel workbook held in MyXl with one project's financial
' position, read from a single Stampasal row chosen by Id_Progetto. FocusSheet selects the sheet
' and Intesta writes the heading from the period and revision arguments before any data rows are
' placed. The shared module fields Rig and Col act as the write cursor, and each block moves them
' to place a label, a field value or a formula. Formulas use relative R1C1 references, so they
' depend on the exact row and column layout built here. Excel is shown during the export and
' hidden again at the end.
Imports ADODB
Partial Module FunzioniXlsBudget
    Public Sub ExpWip(ByRef DCInterim As Integer, ByRef DataAvvio As Date, ByRef DataClose As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef DcValuta As String, ByRef Nome_tabella As String, ByRef Option5 As Boolean, ByRef DateArray() As Date)
        Dim Rsnew As ADODB.Recordset
        FocusSheet("Wip")
        MyXl.Application.Visible = True ' excel visibile
        Intesta(DCInterim, DataAvvio, DataClose, DataInizio, DataFine, C_periodo, N_revisione, DcValuta, DateArray)
        ' The row cursor is set after Intesta so the body starts at row 6, below the heading;
        ' every relative formula below assumes this fixed starting point.
        Rig = 5
        RigaInizio = 0
        RigaFine = 0
        Stringa = ""
        'lavoro il db 
        'ExpWip
        sql = "select * from Stampasal where idprogetto =" & Id_Progetto
        ' rrcd2 is a shared recordset. It is closed under Resume Next so a recordset that is not
        ' open does not stop the export before it is reopened.
        Rsnew = rrcd2
        On Error Resume Next
        Rsnew.Close()
        Rsnew.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' From here any error jumps to L0, which resumes at the next statement. A failing cell
        ' write, such as reading Fields when the query returned no row, leaves that cell empty and
        ' the export goes on.
        On Error GoTo L0
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Last Report : "
        Col = 2
        ' Only the current record after Open is read, which is the first matching Stampasal row.
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("DataRendiconto").Value
        Col = 3
        MyXl.Application.Cells(Rig, Col).Value = "Value : "
        Col = 4
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("UltimoReport").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value = "Budget"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "BookKeeping"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Eligible Costs"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Budget Balance"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "% Spent"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "% Balance"

        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("s_budgetapproved").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("S_contabilità").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("S_contabilitàEl").Value
        Col = Col + 1
        ' Row 8, column 4: =RC[-3]-RC[-1] is column 1 minus column 3, that is the approved budget
        ' minus eligible costs.
        Stringa = "=RC[-3]-RC[-1]"
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        Col = Col + 1
        ' Column 5 is column 3 divided by column 1, eligible costs over budget. A zero budget
        ' gives Excel's division error here and in the next formula.
        Stringa = "=RC[-2]/RC[-4]"
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        Col = Col + 1
        ' Column 6 is column 4 divided by column 1, the remaining balance over the budget.
        Stringa = "=RC[-2]/RC[-5]"
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        'ExpWip
        Rig = Rig + 2
        Rig = Rig + 1
        Rig = Rig + 1
        Rig = Rig + 1
        ' The row steps add up to 7, so the cash block starts at row 15 and leaves blank rows
        ' below the budget table.
        Rig = Rig + 2
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Cash from Donor"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("Introiti").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Loans Received"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("LoanRec").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Reimbursement to HQ"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("RimborsiAOng").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Loans to projects"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("LoanSent").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Balance"
        Col = Col + 1
        ' Row 19 adds rows 15 and 16 and subtracts rows 17 and 18: donor cash plus loans received,
        ' minus HQ reimbursements and loans to projects.
        Stringa = "=R[-4]C+R[-3]C-R[-2]C-R[-1]C"
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Funds Assigned:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("Sent").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Funds Received:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("Ricevuto").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Balance:"
        Col = Col + 1
        ' Row 22 is row 20 minus row 21, funds assigned minus funds received.
        Stringa = "=R[-2]C-R[-1]C"
        MyXl.Application.Cells(Rig, Col).Value = Stringa

        'ExpWip
        Rig = Rig + 2
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Funds Received:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("Ricevuto").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Local spent Cash "
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("Speso").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Suppliers paid by HQ:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("ForLocoDaHQ").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Local Supplier/Local Staff  paid::"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("FornitoriLoco").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Local Creditors:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("OngFornitoriLoco").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Local Payment to Exp.:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("ExpLoco").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Local Creditors"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("fornitoridebiti").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Other Local Debts"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("AltriDebiti").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Local Liquidity:"
        Col = Col + 1
        ' Row 29, column 2 adds column 2 of rows 24 to 27. Row 27 has no column 2 value, so in
        ' effect it sums funds received, HQ-paid suppliers and local creditors.
        Stringa = "=R[-5]C+R[-4]C+R[-3]C+R[-2]C"
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Balance at disposal"
        Col = Col + 1
        ' Column 4 of row 29 takes the local liquidity in column 2 of the same row and subtracts
        ' column 4 of rows 24 to 28: spent cash, supplier payments, payments to expatriates,
        ' creditors and other debts.
        Stringa = "=RC[-2]-R[-5]C-R[-4]C-R[-3]C-R[-2]C-R[-1]C"
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        'ExpWip
        Rig = Rig + 2
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Liquidity:"
        Col = Col + 1
        ' Row 31, column 2 is funds received (row 24, column 2) minus column 4 of rows 24, 25, 26
        ' and 28. Row 27 (fornitoridebiti) is skipped, unlike the row 29 formula.
        MyXl.Application.Cells(Rig, Col).Value = "=R[-7]C-R[-7]C[2]-R[-6]C[2]-R[-5]C[2]-R[-3]C[2]"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Cash Balance:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("SafeBalance").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Bank Balance:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("BankBalance").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Liquidity:"
        Col = Col + 1
        ' Row 33, column 4 adds the cash balance (row 31) and the bank balance (row 32).
        Stringa = "=R[-2]C+R[-1]C"
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        'ExpWip
        Rig = Rig + 2
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Spent HQ:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("SpesoItalia").Value
        Col = Col + 1
        Col = Col + 1
        ' Columns 4 and 5 of row 35 head the Debit and Paid columns filled on rows 36 to 38.
        MyXl.Application.Cells(Rig, Col).Value = "Debit"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Paid"
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Spent Loco:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("SpesoLoco").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Spent Cash:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("SpesoLocoCash").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("Speso").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Spent Creditor:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("SpesoLocoDeb").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("FornitoriLoco").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Spent Other Debts:"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("SpesoLocoOther").Value
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Rsnew.Fields("AltriDebiti").Value
        'ExpWip
        Rig = Rig + 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Value = "Total"
        Col = Col + 1
        ' Row 39 applies the same relative SUM to columns 2, 4 and 5, each covering rows 35 to 38.
        ' The text headers on row 35 are ignored by SUM.
        Stringa = "=SUM(R[-4]C:R[-1]C)"
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        ' The shared recordset is closed and released, and the shared cursor fields are reset to 0
        ' so later exports start from a known state.
        Rsnew.Close()
        Rsnew = Nothing
        Col = 0
        Rig = 0
        RigaInizio = 0
        RigaFine = 0
        MyXl.Application.Visible = False
        ' This leaves before L0 so the handler runs only when an error occurs.
        Exit Sub
L0:
        Resume Next
    End Sub
End Module
