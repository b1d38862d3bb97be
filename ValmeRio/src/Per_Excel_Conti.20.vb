Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Module Per_Excel_Conti

    ''' <summary>
    ''' Writes the ledger total row on the next row, then clears the sub-account, account and ledger
    ''' accumulators so the next ledger starts from zero. Its ledger figures include the last
    ''' account only if TotaleConto has already run.
    ''' </summary>
    Private Sub TotaleMastro()
        ' Any failing Excel call is skipped and the procedure carries on, so a row may be left
        ' partly written.
        On Error Resume Next
        Riga = Riga + 1
        For i = 1 To 26
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next i
        ' Only the code "IT" gets the Italian label; every other language value falls back to
        ' English.
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 4).Value = "Totale Mastro"
            Case Else
                MyXl.Application.Cells(Riga, 4).Value = "Total Ledger"
        End Select
        MyXl.Application.Cells(Riga, 5).Value = memoria_Mastro
        Stringa1 = RipMastroDv
        Stringa2 = RipMastroAv
        Stringa3 = RipMastroD
        Stringa4 = RipMastroA
        ' The Dv and Av totals go to columns H and I, the D and A totals to K and L, and column J
        ' stays blank.
        MyXl.Application.Cells(Riga, 8).Value = RipMastroDv
        MyXl.Application.Cells(Riga, 9).Value = RipMastroAv
        MyXl.Application.Cells(Riga, 11).Value = RipMastroD
        MyXl.Application.Cells(Riga, 12).Value = RipMastroA
        ' Column M gets a live formula rather than a number: on row 40 it becomes =K40-L40, so
        ' with 100 in K and 40 in L it shows 60.
        MyXl.Application.Cells(Riga, 13).Value = "=K" & Riga & "-L" & Riga

        RipSContoDv = 0
        RipSContoAv = 0
        RipSContoD = 0
        RipSContoA = 0
        RipSConto = 0
        RipSContoV = 0

        RipMastroDv = 0
        RipMastroAv = 0
        RipMastroD = 0
        RipMastroA = 0
        RipSContoV = 0

        RipContoDv = 0
        RipContoAv = 0
        RipContoD = 0
        RipContoA = 0
        RipConto = 0
        RipContoV = 0

        ' Styles columns A to Z as a ledger row (Times New Roman 10, fill colour index 46) through
        ' the selection that the Select call has just moved to each cell.
        For i = 1 To 26
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
            MyXl.Application.Selection.Font.NAME = "Times New Roman"
            MyXl.Application.Selection.Font.Size = 10
            MyXl.Application.Selection.Interior.ColorIndex = 46
        Next i

    End Sub
    ''' <summary>
    ''' Prints the account total after leaving one blank row, then adds the account accumulators
    ''' into the ledger ones before clearing the account and sub-account levels.
    ''' </summary>
    Private Sub TotaleConto()
        On Error Resume Next
        Riga = Riga + 2
        For i = 1 To 26
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next i
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 4).Value = "Totale Conto"
            Case Else
                MyXl.Application.Cells(Riga, 4).Value = "Total Account"
        End Select
        MyXl.Application.Cells(Riga, 5).Value = memoria_Conto
        Stringa1 = RipContoDv
        Stringa2 = RipContoAv
        Stringa3 = RipContoD
        Stringa4 = RipContoA
        MyXl.Application.Cells(Riga, 8).Value = RipContoDv
        MyXl.Application.Cells(Riga, 9).Value = RipContoAv
        MyXl.Application.Cells(Riga, 11).Value = RipContoD
        MyXl.Application.Cells(Riga, 12).Value = RipContoA
        MyXl.Application.Cells(Riga, 13).Value = "=K" & Riga & "-L" & Riga

        ' This roll-up must come before the reset below, or the ledger would receive zeros. For
        ' example, a ledger D of 500 plus an account D of 120 gives 620.
        RipMastroDv = RipMastroDv + RipContoDv
        RipMastroAv = RipMastroAv + RipContoAv
        RipMastroD = RipMastroD + RipContoD
        RipMastroA = RipMastroA + RipContoA

        RipSContoDv = 0
        RipSContoAv = 0
        RipSContoD = 0
        RipSContoA = 0
        RipSConto = 0
        RipSContoV = 0

        RipSContoDv = 0
        RipSContoAv = 0
        RipSContoD = 0
        RipSContoA = 0
        RipSConto = 0
        RipSContoV = 0

        RipContoDv = 0
        RipContoAv = 0
        RipContoD = 0
        RipContoA = 0
        RipConto = 0
        RipContoV = 0

        For i = 1 To 26
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
            MyXl.Application.Selection.Font.NAME = "Times New Roman"
            MyXl.Application.Selection.Font.Size = 9
            MyXl.Application.Selection.Interior.ColorIndex = 27
        Next i
    End Sub
    ''' <summary>
    ''' Prints the sub-account total from the running accumulators, then adds them into the account
    ''' accumulators and clears the sub-account ones.
    ''' </summary>
    Private Sub TotaleSConto()
        ' On any error the handler at the end resumes at the statement after the one that failed.
        On Error GoTo erroreAnagraficaSConto
        Riga = Riga + 1
        ' The column A label is read from the record before the current one, and MoveNext returns
        ' the cursor when both moves succeed. If a move fails, the handler skips the failing step
        ' and goes on.
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
        rrcd1.MoveNext()
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 4).Value = "Totale S/Conto"
            Case Else
                MyXl.Application.Cells(Riga, 4).Value = "Total Sub Account"
        End Select
        MyXl.Application.Cells(Riga, 5).Value = memoria_SConto
        MyXl.Application.Cells(Riga, 8).Value = RipSContoDv
        MyXl.Application.Cells(Riga, 9).Value = RipSContoAv
        MyXl.Application.Cells(Riga, 11).Value = RipSContoD
        MyXl.Application.Cells(Riga, 12).Value = RipSContoA
        MyXl.Application.Cells(Riga, 13).Value = "=K" & Riga & "-L" & Riga

        For i = 1 To 26
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
            MyXl.Application.Selection.Font.NAME = "Times New Roman"
            MyXl.Application.Selection.Font.Size = 9
            MyXl.Application.Selection.Interior.ColorIndex = 27
        Next i
        RipContoDv = RipContoDv + RipSContoDv
        RipContoAv = RipContoAv + RipSContoAv
        RipContoD = RipContoD + RipSContoD
        RipContoA = RipContoA + RipSContoA
        ' RipConto holds the account's running net: for example, D at 350 and A at 200 give 150.
        RipConto = RipContoD - RipContoA
        RipSContoDv = 0
        RipSContoAv = 0
        RipSContoD = 0
        RipSContoA = 0
        RipSConto = 0
        Exit Sub
erroreAnagraficaSConto:
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes a sub-account row whose H, I, K and L cells are SUM formulas over the rows from
    ''' RigaInizioSConto down. It then reads the calculated results back into the sub-account
    ''' accumulators and the grand total.
    ''' </summary>
    Private Sub ParzialeSConto()
        On Error GoTo erroreAnagraficaSConto
        Riga = Riga + 1
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
        rrcd1.MoveNext()
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 4).Value = "Totale S/Conto"
            Case Else
                MyXl.Application.Cells(Riga, 4).Value = "Gran Sub/account"
        End Select
        MyXl.Application.Cells(Riga, 5).Value = memoria_SConto
        ' With no detail rows the start would equal this row, and the SUM would include its own
        ' cell; moving the start up one row avoids that self-reference.
        If RigaInizioSConto = Riga Then
            RigaInizioSConto = Riga - 1
        End If
        ' For example, RigaInizioSConto 5 and Riga 9 give =sum(H5:H8).
        Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
        Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
        Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
        Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"
        MyXl.Application.Cells(Riga, 8).Value = Stringa1
        MyXl.Application.Cells(Riga, 9).Value = Stringa2
        MyXl.Application.Cells(Riga, 11).Value = Stringa3
        MyXl.Application.Cells(Riga, 12).Value = Stringa4
        MyXl.Application.Cells(Riga, 13).Value = "=K" & Riga & "-L" & Riga

        For i = 1 To 26
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
            MyXl.Application.Selection.Font.NAME = "Times New Roman"
            MyXl.Application.Selection.Font.Size = 8
            MyXl.Application.Selection.Interior.ColorIndex = 36
        Next i
        ' These values are read after Excel has evaluated the formulas, so the accumulators
        ' receive numbers rather than formula text.
        RipSContoDv = RipSContoDv + MyXl.Application.Cells(Riga, 8).Value
        RipSContoAv = RipSContoAv + MyXl.Application.Cells(Riga, 9).Value
        RipSContoD = RipSContoD + MyXl.Application.Cells(Riga, 11).Value
        RipSContoA = RipSContoA + MyXl.Application.Cells(Riga, 12).Value
        RipSConto = RipSContoD - RipSContoA
        ' SuperTotale adds the cumulative sub-account net each time a partial is written. So two
        ' partials within one sub-account add the first partial's amount twice.
        SuperTotale = SuperTotale + RipSConto
        Exit Sub
erroreAnagraficaSConto:
        Resume Next
    End Sub
End Module
