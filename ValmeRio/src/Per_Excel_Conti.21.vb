' Handles a page break in an Excel ledger export. It copies the carried sub-account amounts into
' the partials, calls ParzialeSConto and TotaleSConto, and lowers the account carry-forwards by
' those amounts. It then opens a new sheet with the three heading levels and writes a highlighted
' carried-forward row. Finally it stores the current record's group keys in the memoria_ fields.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel

Partial Module Per_Excel_Conti

    Private Sub Exp_saltoPagina()
        ' The partials must be filled before ParzialeSConto and TotaleSConto are called.
        ParSContoDv = RipSContoDv
        ParSContoAv = RipSContoAv
        ParSContoD = RipSContoD
        ParSContoA = RipSContoA
        ParzialeSConto()
        TotaleSConto()
        RipContoDv = RipContoDv - ParSContoDv
        RipContoAv = RipContoAv - ParSContoAv
        RipContoD = RipContoD - ParSContoD
        RipContoA = RipContoA - ParSContoA
        InserisciFoglio()
        Ffflag = 1
        Riga = 1
        Intestazione_Mastro()
        Riga = Riga + 1
        Intestazione_Conto()
        Riga = Riga + 1
        Intestazione_SConto()
        ' From here on, any runtime error resumes at the next statement, so a failed record move
        ' or cell write is skipped instead of ending the page break.
        On Error GoTo L1
        Riga = Riga + 1
        ' Steps back one record to take its BudgetItem, then returns to the current record.
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
        rrcd1.MoveNext()
        RigaInizioSConto = Riga
        RigaInizioConto = Riga
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 5).Value = "Riporto  " & memoria_SConto
            Case Else
                MyXl.Application.Cells(Riga, 5).Value = "Previous Balances  " & memoria_SConto
        End Select
        MyXl.Application.Cells(Riga, 8).Value = ParSContoDv
        MyXl.Application.Cells(Riga, 9).Value = ParSContoAv
        MyXl.Application.Cells(Riga, 11).Value = ParSContoD
        MyXl.Application.Cells(Riga, 12).Value = ParSContoA
        ' Column M gets a live difference formula; on row 5 it reads "=K5-L5".
        MyXl.Application.Cells(Riga, 13).Value = "=K" & CStr(Riga) & "-L" & CStr(Riga)
        ' Formats columns 1–26 of the carry-forward row: bold, 9-point Times New Roman, ColorIndex
        ' 27.
        For i = 1 To 26
            MyXl.Application.Cells(Riga, i).Select
            MyXl.Application.Cells(Riga, i).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 9
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 27
            End With
        Next
        ' The group, subgroup and detail of the current record become the new remembered keys.
        memoria_Mastro = rrcd1.Fields("gruppi").Value
        memoria_Conto = rrcd1.Fields("sottogruppi").Value
        memoria_SConto = rrcd1.Fields("dettagli").Value
        RigaInizioSConto = Riga
        Colonna = 1
        Exit Sub
L1:
        Resume Next
    End Sub
End Module
