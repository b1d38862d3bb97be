' Writes grouped account data into an Excel sheet through the interop objects, reading records
' from ADO recordsets. ControllaLiv walks rrcd30 once to count the dot-separated levels in
' ContoReport, up to three, and then rewinds it. IntestazioneConto reads rrcd1 and moves the
' shared row cursor Riga forward. When the group changes, it closes the previous group with a
' subtotal row and writes a highlighted header for the new one. Sottolinea and SottolineaMarked
' put top and bottom borders on one cell.
Imports Microsoft.Office.Interop.Excel

Partial Module Per_excel

    Dim C_Valuta As Double

    Dim i As Short
    ''' <summary>
    ''' Riga is the current sheet row; IntestazioneConto only ever moves it forward.
    ''' </summary>
    Dim Riga As Short
    Dim N As Short

    Dim rsconti As ADODB.Recordset
    Dim C_progetto_sede As Short
    Dim Passi As Double
    Dim Passo_attuale As Decimal
    Dim iii As Integer

    ''' <summary>
    ''' Name of the group whose header was last written, compared with the current record to decide
    ''' when a total row is due.
    ''' </summary>
    Dim MemoryConto As String
    Dim memoryQuadro As String
    Dim memoryGruppo As String
    Dim memoryMastro As String

    Dim RigaProventi As Double
    Dim RigaAttivo As Double
    Dim RigaPassivo As Double
    Dim RigaOneri As Double

    Dim RigaInizioMastro As Integer
    Dim RigaInizioQuadro As Integer

    ''' <summary>
    ''' Row of the current group's header, where the subtotal ranges start.
    ''' </summary>
    Dim RigaInizioConto As Integer

    Public Sub ControllaLiv()
        On Error GoTo errore

        ' An exhausted recordset leaves the level counters as they were.
        If rrcd30.EOF Then Exit Sub

        LivelloN = 0
        ContaLivelli = 0
        ' Slot 0 stays zero; slots 1 to 3 each hold the position just before a level's dot.
        For iii = 0 To 3
            arrayLivelli(iii) = 0
        Next
        For iii = 1 To Len(rrcd30!ContoReport)
            If Mid(rrcd30!ContoReport, iii, 1) = "." Then
                ContaLivelli = ContaLivelli + 1
                ' The check runs before LivelloN grows, so the arrayLivelli index never passes 3.
                If ContaLivelli > 3 Then GoTo UscitaControlliv
                LivelloN = LivelloN + 1
                arrayLivelli(LivelloN) = iii - 1
            End If
        Next
        While Not rrcd30.EOF
            rrcd30.MoveNext()
            ' Scanning starts just past the deepest dot found so far, so only deeper dots count.
            ' After "1.2" stores arrayLivelli(1) = 1, the record "1.2.3" is scanned from position
            ' 3, meets the dot at 4 and stores arrayLivelli(2) = 3.
            For iii = arrayLivelli(LivelloN) + 2 To Len(rrcd30!ContoReport)
                If Mid(rrcd30!ContoReport, iii, 1) = "." Then
                    ContaLivelli = ContaLivelli + 1
                    If ContaLivelli > 3 Then GoTo uscita
                    LivelloN = LivelloN + 1
                    arrayLivelli(LivelloN) = iii - 1
                End If
            Next
            If rrcd30.EOF Then
                Exit While
            End If
        End While

UscitaControlliv:

uscita:
        If ContaLivelli > 3 Then ContaLivelli = 3
        ' Rewinding leaves rrcd30 on its first record for the next reader.
        rrcd30.MoveFirst()
        Exit Sub

errore:
        ' Every error resumes at the following statement, so the routine carries on rather than
        ' stopping.
        Resume Next

    End Sub

    ''' <summary>
    ''' Works through the selection, so the active cell moves to row z, column C; neither argument
    ''' is changed.
    ''' </summary>
    Public Sub Sottolinea(ByRef z As Integer, ByRef C As Integer)

        With GestisciExcel.MyXl.Application
            .Cells(z, C).Select()
            .Selection.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = Constants.xlNone
            .Selection.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = Constants.xlNone
            .Selection.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = Constants.xlNone
            With .Selection.Borders(XlBordersIndex.xlEdgeTop)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = Constants.xlAutomatic
            End With
            With .Selection.Borders(XlBordersIndex.xlEdgeBottom)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = Constants.xlAutomatic
            End With
            .Selection.Borders(XlBordersIndex.xlEdgeRight).LineStyle = Constants.xlNone
            .Selection.Borders(XlBordersIndex.xlEdgeRight).LineStyle = Constants.xlNone
        End With

    End Sub

    ''' <summary>
    ''' Same borders as Sottolinea, except that the bottom edge is medium weight.
    ''' </summary>
    Public Sub SottolineaMarked(ByRef z As Integer, ByRef C As Integer)

        With GestisciExcel.MyXl.Application
            .Cells(z, C).Select()
            .Selection.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = Constants.xlNone
            .Selection.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = Constants.xlNone
            .Selection.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = Constants.xlNone
            With .Selection.Borders(XlBordersIndex.xlEdgeTop)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlThin
                .ColorIndex = Constants.xlAutomatic
            End With
            With .Selection.Borders(XlBordersIndex.xlEdgeBottom)
                .LineStyle = XlLineStyle.xlContinuous
                .Weight = XlBorderWeight.xlMedium
                .ColorIndex = Constants.xlAutomatic
            End With
            .Selection.Borders(XlBordersIndex.xlEdgeRight).LineStyle = Constants.xlNone
        End With

    End Sub

    Private Sub IntestazioneConto()

        Riga = Riga + 1
        MyXl.Application.Cells(Riga, 3).Select()

        ' A total row is written only when IsNothing.IsNt(MemoryConto) is false and the current
        ' rrcd1 record has a different sottogruppi. A call for the same group writes none.
        If Not IsNothing.IsNt(MemoryConto) And Not MemoryConto = rrcd1("sottogruppi").Value Then
            Riga = Riga + 1
            ' The sum covers the group's start row down to the row above the total. For example,
            ' RigaInizioConto = 5 and Riga = 12 give "=subtotal(9,C5:C11)", which the ledger and
            ' section subtotals of PiedeAllegatoBilancio leave out.
            Stringa = "=subtotal(9,C" & RigaInizioConto & ":C" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 3).Value = Stringa
            Stringa = "=subtotal(9,D" & RigaInizioConto & ":D" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            Stringa = "=subtotal(9,E" & RigaInizioConto & ":E" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 5).Value = Stringa
            Stringa = "=subtotal(9,F" & RigaInizioConto & ":F" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 6).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & MemoryConto
            ' Bolds Fields.Count - 1 columns, so the total row's width follows the recordset, not
            ' the six header columns.
            For N = 1 To rrcd1.Fields.Count - 1
                MyXl.Application.Cells(Riga, N).Font.Bold = True
            Next
        Else
            RigaInizioConto = Riga
        End If

        MemoryConto = rrcd1("sottogruppi").Value

        ' The two steps leave an empty row above the new header.
        Riga = Riga + 1
        Riga = Riga + 1
        ' The header row opens the next subtotal range; it fills only columns A and B, so it adds
        ' nothing to C through F.
        RigaInizioConto = Riga

        For N = 1 To 6
            ' Font and fill are set through the selection, so each cell is selected first.
            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 13.5
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 36
            End With
        Next

        MyXl.Application.Cells(Riga, 1).Value = rrcd1("IdGruppi").Value
        MyXl.Application.Cells(Riga, 2).Value = rrcd1("sottogruppi").Value
        MyXl.Application.Cells(Riga, 1).Font.Bold = True
        MyXl.Application.Cells(Riga, 2).Font.Bold = True
        ' Leaves Riga on the first row below the header.
        Riga = Riga + 1

    End Sub

End Module
