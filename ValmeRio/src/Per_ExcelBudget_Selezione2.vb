' Writes a hierarchical budget report into Excel through the shared MyXl object, one row at a
' time, driven by the current record of rrcd30. The header routines take a prefix of ContoReport
' whose length comes from arrayLivelli. They look up that prefix's account name in the conti
' table, paint a header row, and Intestazione_A and Intestazione_B move the start rows of the
' levels beneath. The totals routines write R1C1 formulas. Totali_D sums the detail rows since its
' start row, while Totali_C, Totali_B and Totali_A add up the total rows recorded by the level
' inside them in arrayRigheD, arrayRigheB and arrayRigheA. Because the row cursor z, the start
' rows and these arrays are shared state, a header must come before its detail rows and each total
' must come after the totals of the level it contains; Azzera zeroes that state.
Imports ADODB
Module Per_ExcelBudget_Selezione2
    ''' <summary>
    ''' i indexes the row arrays while a formula is built; ff holds the row distance written into
    ''' each relative reference.
    ''' </summary>
    Private iii As Short, i As Short, ii As Short, ff As Short
    Private numero As String
    ''' <summary>
    ''' Current worksheet row; every routine advances it before writing, so it always holds the last
    ''' row written.
    ''' </summary>
    Private z As Integer
    Private N As Short
    Private ColBudget As Integer
    Private txtFile As String
    ''' <summary>
    ''' Col ends up as the last column a totals routine wrote, and Intestazione_C uses it to decide
    ''' how many cells to paint; f is the counter for row colouring.
    ''' </summary>
    Private Col As Integer, Rig As Integer, f As Integer
    Private titolobreve As String
    Private Passi, Passo_attuale As Decimal
    Private Stringa1 As String
    ''' <summary>
    ''' Brings the shared row cursor, level counters, remembered prefixes and row-tracking arrays
    ''' back to zero or empty, so the next header written starts at row 1 or 2.
    ''' </summary>
    Private Sub Azzera()
        Colonne1 = 0
        Riga_InizioA = 0
        Riga_InizioB = 0
        Riga_InizioC = 0
        memoria_a = ""
        memoria_b = ""
        memoria_c = ""
        ContaLivelli = 0
        LivelloN = 0
        Residuo = 0
        i = 0
        ii = 0
        iii = 0
        ff = 0
        numero = ""
        ' Only element 3 of arrayLivelli is zeroed here; elements 1 and 2 keep their prefix
        ' lengths.
        arrayLivelli(3) = 0
        '--------------------------------------------------
        arrayColonne(20) = 0
        arrayRigheA(100) = 0
        arrayRigheB(100) = 0
        rrD = 0
        ' Clears indexes 0 to 20 inclusive, so arrayColonne needs at least 21 elements.
        Do While rrD <= 20
            arrayColonne(rrD) = 0
            rrD = rrD + 1
        Loop
        '--------------------------------------------------
        rrD = 0
        ' Clears indexes 0 to 100 inclusive in all five row arrays, matching the cap of 100 that
        ' the totals routines put on their write indexes.
        Do While rrD <= 100
            arrayRighe(rrD) = 0
            arrayRigheA(rrD) = 0
            arrayRigheB(rrD) = 0
            arrayRigheC(rrD) = 0
            arrayRigheD(rrD) = 0
            rrD = rrD + 1
        Loop
        rrD = 0
        ' The write indexes rr, rrB and rrD restart at slot 0.
        rr = 0
        rrB = 0
        '--------------------------------------------------
        z = 0
        N = 0
        ColBudget = 0
        Rig = 0
        Col = 0
        f = 0
        titolobreve = ""
        Passi = 0
        Passo_attuale = 0
    End Sub
    ''' <summary>
    ''' Writes the top-level header row and starts a new level-A group, so every inner level's sum
    ''' range begins below it.
    ''' </summary>
    Private Sub Intestazione_A(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef txtFile As String)
        ' Two increments leave an empty row above the header.
        z = z + 1
        z = z + 1
        ' The group key is the first arrayLivelli(1) characters of ContoReport; for example,
        ' "0102030" with a length of 2 gives "01".
        memoria_a = Mid(rrcd30!ContoReport, 1, arrayLivelli(1))
        TblInput2 = " select category,idchiave, NomeConto from conti"
        TblInput2 = TblInput2 + " where "
        ' Apostrophes are doubled so the prefix stays a valid SQL literal, and LIKE 'prefix%'
        ' matches every category that begins with it.
        TblInput2 = TblInput2 + " Category like '" & Replace(memoria_a, "'", "''") & "%'"
        TblInput2 = TblInput2 + " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 + " order by idchiave "
        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)
        ' Paints one cell per rrcd30 field plus four; with 10 fields that is columns 1 to 14.
        Dim limiteFields As Short = rrcd30.Fields.Count + 4
        '---------------------------------------------------
        N = 1
        Do While N <= limiteFields
            ' The cell is selected because the font and colour below are applied through
            ' Selection.
            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 33
            End With
            N = N + 1
        Loop
        '------------------------------------------------
        ' Write's Catecory
        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_a
            ' and Write's NomeConto
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2!nomeconto
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_a
            ' and Write's NomeConto
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd30!nomeconto
        End If
        '----------------------------------------------------------------
        rrcd2.Close()
        ' All lower-level start rows move just below this header, so no later SUM range can reach
        ' up into the previous group.
        Riga_InizioA = z + 1
        Riga_InizioB = z + 1
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1
        '-----------------------------------------------------------------------------------
        VeroC = False
        memoria_b = ""
        memoria_c = ""

    End Sub
    ''' <summary>
    ''' Same steps as Intestazione_A for the second level, with one row advance and no gap, a
    ''' smaller font and a different fill.
    ''' </summary>
    Private Sub Intestazione_B(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef txtFile As String)
        z = z + 1
        ' For example, with arrayLivelli(2) = 4, the account "0102030" gives the key "0102".
        memoria_b = Mid(rrcd30!ContoReport, 1, arrayLivelli(2))
        TblInput2 = " select idchiave, NomeConto from conti"
        TblInput2 = TblInput2 + " where "
        TblInput2 = TblInput2 + " Category like '" & Replace(memoria_b, "'", "''") & "%'"
        TblInput2 = TblInput2 + " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 + " order by idchiave "
        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)
        Dim limiteFields As Short = rrcd30.Fields.Count + 4
        '-----------------------------------------------------------------------------------
        N = 1
        Do While N <= limiteFields
            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 34
            End With
            N = N + 1
        Loop
        '-----------------------------------------------------------------------------------
        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_b
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2!nomeconto
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_b
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd30!nomeconto
        End If
        '-----------------------------------------------------------------------------------
        rrcd2.Close()
        ' Riga_InizioA is not touched, so a single-level sum in Totali_A still counts from the
        ' level-A header.
        Riga_InizioB = z + 1
        Riga_InizioC = z + 1
        Riga_InizioD = z + 1
    End Sub
    ''' <summary>
    ''' Writes the level-A total row and records its row in arrayRighe.
    ''' </summary>
    Private Sub Totali_A(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef txtFile As String)
        ' In this branch the total is a plain SUM of the rows since the level-A header. For
        ' example, with the header at row 5 (Riga_InizioA = 6) and z becoming 12, ff = 6 gives
        ' SUM(R[-6]C:R[-1]C), which covers rows 6 to 11.
        If IsNt(ContaLivelli) Or ContaLivelli = 1 Then
            '-----------------------------------------------------------------------------------
            z = z + 1
            Col = Colonne1
            ff = z - Riga_InizioA
            Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
            arrayRighe(rr) = z
            ' rr stops at 100, so any further totals overwrite slot 100.
            If rr < 100 Then rr = rr + 1
        Else
            ' A blank row is left, then the formula adds the level-B totals listed in arrayRigheA.
            ' For example, with totals at rows 20 and 30 and z = 32, it becomes
            ' =(R[-12]C)+(R[-2]C).
            z = z + 1
            z = z + 1
            '-----------------------------------------------------------------------------------
            ff = z - arrayRigheA(0)
            ' Each slot is zeroed once it is used, so the next group starts with an empty list.
            arrayRigheA(0) = 0
            Stringa = "=(R[-" & ff & "]C)"
            If rrA > 0 Then
                ' Slot 0 is handled above, so the loop adds slots 1 to rrA-1; when rrA is 0 or 1,
                ' only slot 0 contributes.
                For i = 1 To rrA - 1
                    ' A row for which IsNt(z - row) holds is left out of the sum.
                    If Not IsNt(z - arrayRigheA(i)) Then
                        ff = z - arrayRigheA(i)
                        arrayRigheA(i) = 0
                        Stringa = Stringa & "+(R[-" & ff & "]C)"
                    End If
                Next
            End If
            ' All inner write indexes restart, so the next group's totals fill their arrays from
            ' slot 0.
            rrA = 0
            rrB = 0
            rrc = 0
            rrD = 0
            arrayRighe(rr) = z
            If rr < 100 Then rr = rr + 1
        End If
        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        ' The comparison ignores case. The "sal" layout fills columns 7 to 11 and 13, and any
        ' other value fills 6, 7, 8 and 10. Because the references are relative, the same text
        ' adds the values of whichever column it lands in.
        If LCase(txtFile) = LCase("sal") Then
            Col = 7
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 8
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 9
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 10
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 11
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 13
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        Else
            Col = 6
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 7
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 8
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 10
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        End If

        ' Colours from column 1 to two past the last column written: 15 columns in the "sal"
        ' layout, 12 otherwise.
        Dim y = Col + 2
        f = 1
        Do While f <= y
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 41
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
            f = f + 1
        Loop

    End Sub
    ''' <summary>
    ''' Writes a level-B total. It adds the level-C totals if any were recorded; otherwise it sums
    ''' the detail rows since the level-B header.
    ''' </summary>
    Private Sub Totali_B(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef txtFile As String)
        VeroC = False
        z = z + 1
        '-----------------------------------------------------------------------------------
        If Not IsNt(arrayRigheB(0)) Then
            ff = z - arrayRigheB(0)
            Stringa = "=(R[-" & ff & "]C)"
            arrayRigheB(0) = 0
        Else
            ' For example, with Riga_InizioB = 8 and z = 15, ff = 7 gives sum(R[-7]C:R[-1]C),
            ' which covers rows 8 to 14.
            ff = z - Riga_InizioB
            Stringa = "=sum(R[-" & ff & "]C:R[-1]C)"
        End If
        '-----------------------------------------------------------------------------------
        If rrB > 0 Then
            For i = 1 To rrB - 1
                If Not IsNt(z - arrayRigheB(i)) Then
                    ff = z - arrayRigheB(i)
                    arrayRigheB(i) = 0
                    Stringa = Stringa & "+(R[-" & ff & "]C)"
                End If
            Next
        End If
        '-----------------------------------------------------------------------------------
        arrayRigheA(rrA) = z
        If rrA < 100 Then rrA = rrA + 1
        ' The inner counts restart so the next level-B group collects its own subtotals.
        rrB = 0
        rrc = 0
        rrD = 0
        '-----------------------------------------------------------------------------------
        If LCase(txtFile) = LCase("sal") Then
            Col = 7
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 8
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 9
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 10
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 11
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 13
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        Else
            Col = 6
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 7
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 8
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 10
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        End If

        ' Colours two columns past the last one written, with no change of font colour at this
        ' level.
        Dim y = Col + 2
        f = 1
        Do While f <= y
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 40
            f = f + 1
        Loop

    End Sub
    ''' <summary>
    ''' Writes a level-C total. It adds the level-D totals that Totali_D recorded in arrayRigheD, or
    ''' sums the rows since Riga_InizioC when none were recorded.
    ''' </summary>
    Private Sub Totali_C(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef txtFile As String)
        '-----------------------------------------------------------------------------------
        z = z + 1
        If Not IsNt(arrayRigheD(0)) Then
            ff = z - arrayRigheD(0)
            Stringa = "=(R[-" & ff & "]C)"
            arrayRigheD(0) = 0
        Else
            ff = z - Riga_InizioC
            Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
        End If
        '-----------------------------------------------------------------------------------
        If rrD > 0 Then
            ' Adds slots 1 to rrD-1 after slot 0, zeroing each one as it is used.
            For i = 1 To rrD - 1
                If Not IsNt(z - arrayRigheD(i)) Then
                    ff = z - arrayRigheD(i)
                    arrayRigheD(i) = 0
                    Stringa = Stringa & "+(R[-" & ff & "]C)"
                End If
            Next
        End If
        rrD = 0
        rrc = 0
        ' The row is recorded in arrayRigheB, which is where Totali_B reads its subtotals.
        arrayRigheB(rrB) = z
        If rrB < 100 Then rrB = rrB + 1
        '-----------------------------------------------------------------------------------
        If LCase(txtFile) = LCase("sal") Then
            Col = 7
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 8
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 9
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 10
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 11
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 12
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 13
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        Else
            Col = 6
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 7
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 8
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 10
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        End If

        Dim y = Col + 2
        f = 1
        Do While f <= y
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 44
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
            f = f + 1
        Loop
    End Sub
    ''' <summary>
    ''' Writes the innermost total, which is always a SUM of the rows from Riga_InizioD to the row
    ''' just above. No colouring is applied to this row.
    ''' </summary>
    Private Sub Totali_D(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef txtFile As String)
        z = z + 1
        '-----------------------------------------------------------------------------------
        ff = z - Riga_InizioD
        Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
        '-----------------------------------------------------------------------------------
        arrayRigheD(rrD) = z
        If rrD < 100 Then rrD = rrD + 1
        Col = Colonne1
        '-----------------------------------------------------------------------------------
        If LCase(txtFile) = LCase("sal") Then
            Col = 7
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 8
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 9
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 10
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 11
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 13
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        Else
            Col = 6
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 7
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 8
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = 10
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        End If

    End Sub
    ''' <summary>
    ''' Writes the third-level header row and sets VeroC; Totali_B and Intestazione_A clear it
    ''' again.
    ''' </summary>
    Private Sub Intestazione_C(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef txtFile As String)
        z = z + 1
        '--------------------------------------------------------------------------------------
        memoria_c = Mid(rrcd30!ContoReport, 1, arrayLivelli(3))
        '--------------------------------------------------------------------------------------
        TblInput2 = " select idchiave, NomeConto from conti"
        TblInput2 = TblInput2 + " where "
        TblInput2 = TblInput2 + " Category like '" & Replace(memoria_c, "'", "''") & "%'"
        TblInput2 = TblInput2 + " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 + " order by idchiave "
        rrcd2.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)
        ' The painted width follows Col from the last totals call; for example, Col = 13 paints
        ' columns 1 to 14.
        Dim limiteFields As Short = Col + 1
        '-----------------------------------------------------------------------------------
        N = 1
        Do While N <= limiteFields
            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 33
            End With
            N = N + 1
        Loop
        '--------------------------------------------------
        If Not rrcd2.EOF Then
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_c
            ' and Write's NomeConto
            MyXl.Application.Cells(z, 3).Font.Bold = True
            MyXl.Application.Cells(z, 3).Value = rrcd2!nomeconto
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True
            MyXl.Application.Cells(z, 1).Value = memoria_c
        End If
        '--------------------------------------------------
        rrcd2.Close()
        VeroC = True

    End Sub
End Module
