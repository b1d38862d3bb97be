' Fills two adjacent Excel rows with a year of monthly figures for one project and one sending
' site. ExpInviiPrev sums the monthly amounts in ProgettiTransfers per currency. Currencies other
' than the project's report currency are converted with each month's rate, and the twelve totals
' go on row Rig. It then writes the value of F_InviiMeseField for each month on row Rig + 1, in
' the same columns. The month totals, rrcd2, cn, MyXl, Rig, Col, DataI and DataF are held outside
' this method, so Rig must point at the target row before the call, and Col is left on the
' December column afterwards.
Partial Module PerExcel_Previsionali

    Public Sub ExpInviiPrev(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)

        ' The twelve totals outlive each call, so they are zeroed first; without this, a second
        ' call would add onto the figures of the previous project or site.
        mese1 = 0
        mese2 = 0
        mese3 = 0
        mese4 = 0
        Mese5 = 0
        Mese6 = 0
        Mese7 = 0
        Mese8 = 0
        Mese9 = 0
        Mese10 = 0
        Mese11 = 0
        Mese12 = 0


        ' The query returns one row per IdValuta, each with the twelve month sums filtered by
        ' project, sending site and year; if no row matches, the loop is skipped and every total
        ' stays 0.
        sql = "SELECT     "
        sql = sql & vbCrLf & " IdValuta,"
        sql = sql & vbCrLf & " SUM(Mese1) AS mese1,"
        sql = sql & vbCrLf & " SUM(Mese2) AS mese2,"
        sql = sql & vbCrLf & " SUM(Mese3) AS mese3,"
        sql = sql & vbCrLf & " SUM(Mese4) AS mese4,"
        sql = sql & vbCrLf & " SUM(Mese5) AS mese5,"
        sql = sql & vbCrLf & " SUM(Mese6) AS mese6,"
        sql = sql & vbCrLf & " SUM(Mese7) AS mese7,"
        sql = sql & vbCrLf & " SUM(Mese8) AS mese8,"
        sql = sql & vbCrLf & " SUM(Mese9) AS mese9,"
        sql = sql & vbCrLf & " SUM(Mese10) AS mese10,"
        sql = sql & vbCrLf & " SUM(Mese11) AS mese11,"
        sql = sql & vbCrLf & " SUM(Mese12) AS mese12"
        sql = sql & vbCrLf & " From ProgettiTransfers"
        sql = sql & vbCrLf & " where "
        'Prj
        sql = sql & vbCrLf & " (IdProgetto = " & C_Progetto & ")"
        'SEDE
        sql = sql & vbCrLf & " AND (IdSedeInvio = " & C_Sede & ")"

        'controllo anno di riferimento
        sql = sql & vbCrLf & " AND (Anno =" & AnnoPrev & ")"

        sql = sql & vbCrLf & " GROUP BY IdValuta"

        ' The error handler is armed only after this Open, so a failure while opening the
        ' recordset goes to the caller rather than to the message box.
        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                   ADODB.LockTypeEnum.adLockPessimistic)
        On Error GoTo errExpInviiPrev

        ' These resets use whatever Rig and Col hold on entry, before Col is reassigned further
        ' down.
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value = 0 'Reset
        MyXl.Application.Cells(Rig + 1, Col).Value = 0 'Reset

        While rrcd2.EOF = False
            'Moltiplicare per Tasso (Nov 2013)
            Dim ValCalcolo As Double = CDbl(rrcd2.Fields.Item("IdValuta").Value)
            ' Amounts already in the project's report currency are added unchanged; F_ValutaReport
            ' is evaluated again for every currency row.
            If ValCalcolo = ValutaIdeale.F_ValutaReport(C_Progetto) Then
                ' IsNt guards each month, so a null sum for a month is skipped instead of being
                ' added.
                If Not IsNt(rrcd2.Fields.Item("mese1").Value) Then
                    mese1 = mese1 + rrcd2.Fields.Item("mese1").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("mese2").Value) Then
                    mese2 = mese2 + rrcd2.Fields.Item("mese2").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("mese3").Value) Then
                    mese3 = mese3 + rrcd2.Fields.Item("mese3").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("mese4").Value) Then
                    mese4 = mese4 + rrcd2.Fields.Item("mese4").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("Mese5").Value) Then
                    Mese5 = Mese5 + rrcd2.Fields.Item("Mese5").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("Mese6").Value) Then
                    Mese6 = Mese6 + rrcd2.Fields.Item("Mese6").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("Mese7").Value) Then
                    Mese7 = Mese7 + rrcd2.Fields.Item("Mese7").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("Mese8").Value) Then
                    Mese8 = Mese8 + rrcd2.Fields.Item("Mese8").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("Mese9").Value) Then
                    Mese9 = Mese9 + rrcd2.Fields.Item("Mese9").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("Mese10").Value) Then
                    Mese10 = Mese10 + rrcd2.Fields.Item("Mese10").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("Mese11").Value) Then
                    Mese11 = Mese11 + rrcd2.Fields.Item("Mese11").Value
                End If
                If Not IsNt(rrcd2.Fields.Item("Mese12").Value) Then
                    Mese12 = Mese12 + rrcd2.Fields.Item("Mese12").Value
                End If
            Else
                'di+ un singolo tasso
                DataI = DateSerial(AnnoPrev, 1, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("mese1").Value) Then
                    mese1 = mese1 + rrcd2.Fields.Item("mese1").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 2, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("mese2").Value) Then
                    mese2 = mese2 + rrcd2.Fields.Item("mese2").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 3, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("mese3").Value) Then
                    mese3 = mese3 + rrcd2.Fields.Item("mese3").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 4, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("mese4").Value) Then
                    mese4 = mese4 + rrcd2.Fields.Item("mese4").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 5, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("Mese5").Value) Then
                    Mese5 = Mese5 + rrcd2.Fields.Item("Mese5").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 6, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("Mese6").Value) Then
                    Mese6 = Mese6 + rrcd2.Fields.Item("Mese6").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 7, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("Mese7").Value) Then
                    Mese7 = Mese7 + rrcd2.Fields.Item("Mese7").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 8, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("Mese8").Value) Then
                    Mese8 = Mese8 + rrcd2.Fields.Item("Mese8").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 9, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("Mese9").Value) Then
                    Mese9 = Mese9 + rrcd2.Fields.Item("Mese9").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 10, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("Mese10").Value) Then
                    Mese10 = Mese10 + rrcd2.Fields.Item("Mese10").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 11, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("Mese11").Value) Then
                    Mese11 = Mese11 + rrcd2.Fields.Item("Mese11").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If
                DataI = DateSerial(AnnoPrev, 12, 1) 'la variabile data I rappresenta la data iniziale del mese
                If Not IsNt(rrcd2.Fields.Item("Mese12").Value) Then
                    Mese12 = Mese12 + rrcd2.Fields.Item("Mese12").Value * F_TassoRendiconto(F_ValutaIso(ValCalcolo), DataI, C_Progetto)
                End If


            End If

            ' Every currency row is visited once, whichever branch it took.
            rrcd2.MoveNext()
        End While
        ' Closing here lets rrcd2 be opened again by the next call.
        rrcd2.Close()

        ' Monthly totals start at column 9 and step 5 columns per month, so month 2 lands in
        ' column 14 and December in column 64.
        Col = 9 : MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value = mese1
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = mese2
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = mese3
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = mese4
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = Mese5
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = Mese6
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = Mese7
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = Mese8
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = Mese9
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = Mese10
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = Mese11
        Col = Col + 5
        MyXl.Application.Cells(Rig, Col).Value = Mese12

        ' This second pass fills row Rig + 1 in the same columns as the totals, one month at a
        ' time.
        For Mese = 1 To 12
            DataI = DateSerial(AnnoPrev, Mese, 1) 'la variabile data I rappresenta la data iniziale del mese
            ' Day 0 of the next month is the last day of this month; for Mese = 12,
            ' DateSerial(AnnoPrev, 13, 0) rolls over to 31 December of AnnoPrev.
            DataF = DateSerial(AnnoPrev, Mese + 1, 0) 'la variabile dataF rappresenta la data finale del mese 
            ' Col = Mese * 5 + 4 matches the first pass: Mese = 1 gives 9, Mese = 3 gives 19, and
            ' Mese = 12 gives 64, which is also the value Col holds on exit.
            Col = Mese * 5 - 3 + 7
            MyXl.Application.Cells(Rig, Col).Select()
            ' The cell is zeroed first so that a month whose value is null still shows 0.
            MyXl.Application.Cells(Rig + 1, Col).Value = 0 'Reset
            ' F_InviiMeseField is evaluated twice with the same arguments, once to test for null
            ' and once to write the value.
            If IsNt(F_InviiMeseField(C_Progetto, DataI, DataF, C_Sede)) = False Then
                MyXl.Application.Cells(Rig + 1, Col).Value = F_InviiMeseField(C_Progetto, DataI, DataF, C_Sede)
            End If
        Next

        ' Leaving here keeps normal execution from falling into the handler.
        Exit Sub

errExpInviiPrev:
        MsgBox(Err.Description)
        ' After showing the error text, execution continues with the statement after the one that
        ' failed. A single bad cell write or rate lookup then leaves that one value unchanged, and
        ' the rest of both rows is still written.
        Resume Next
    End Sub
End Module
