' Fills a project's forecast-versus-actual Excel rows for one site and year with monthly transfer
' totals. ExpInviiPrevE handles amounts sent from the site and ExpRicevutiPrevE amounts received
' by it. Each sums the twelve month columns of ProgettiTransfers divided by Tasso, writes those
' forecast totals into row Rig, then asks StampaRicevuta for each calendar month's actual figure
' and writes it into row Rig + 1. Both share the module's Col, Rig, Mese, DataI and DataF fields
' and the mese1 to Mese12 accumulators, so Rig and MyXl must be ready before either runs.
Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' Current worksheet column. Both methods recompute it before their monthly writes, but the
    ''' first Select and zeroing in ExpInviiPrevE use whatever value an earlier call left here.
    ''' </summary>
    Dim Col As Double
    ''' <summary>
    ''' Row that receives forecast totals, with actual figures always one row below. Neither method
    ''' assigns it, so the caller must set it first.
    ''' </summary>
    Dim Rig As Double
    ''' <summary>
    ''' Month counter kept at module level. After a completed For Mese = 1 To 12 it holds 13, and
    ''' ExpRicevutiPrevE reads it on entry.
    ''' </summary>
    Dim Mese As Integer
    ''' <summary>
    ''' DataI and DataF bound the single calendar month passed to each StampaRicevuta lookup.
    ''' </summary>
    Dim DataI As Date
    Dim DataF As Date
    ''' <summary>
    ''' Writes forecast and actual amounts sent by site C_Sede for project C_Progetto in year
    ''' AnnoPrev, using odd columns 9, 14, ..., 64.
    ''' </summary>
    Public Sub ExpInviiPrevE(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)
        ' The accumulators are shared fields, so they must be cleared or totals from a previous
        ' call would carry over.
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

        ' Each row's month amount is divided by its own Tasso before summing, so rows with 200 at
        ' Tasso 2 and 100 at Tasso 1 give 200 for that month.
        sql = "SELECT     "
        sql = sql & vbCrLf & " SUM(Mese1 /Tasso) AS Mese1, "
        sql = sql & vbCrLf & " SUM(Mese2 /Tasso) AS Mese2, "
        sql = sql & vbCrLf & " SUM(Mese3 /Tasso) AS Mese3, "
        sql = sql & vbCrLf & " SUM(Mese4/Tasso) AS Mese4, "
        sql = sql & vbCrLf & " SUM(Mese5/Tasso) AS Mese5, "
        sql = sql & vbCrLf & " SUM(Mese6/Tasso) AS Mese6, "
        sql = sql & vbCrLf & " SUM(Mese7/Tasso) AS Mese7, "
        sql = sql & vbCrLf & " SUM(Mese8/Tasso) AS Mese8, "
        sql = sql & vbCrLf & " SUM(Mese9/Tasso) AS Mese9, "
        sql = sql & vbCrLf & " SUM(Mese10/Tasso) AS Mese10, "
        sql = sql & vbCrLf & " SUM(Mese11/Tasso) AS Mese11, "
        sql = sql & vbCrLf & " SUM(Mese12/Tasso) AS Mese12"
        sql = sql & vbCrLf & " From ProgettiTransfers"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (IdProgetto = " & C_Progetto & ")"
        sql = sql & vbCrLf & " AND (IdSedeInvio = " & C_Sede & ")"
        sql = sql & vbCrLf & " AND (Anno =" & AnnoPrev & ")"
        ' Grouping by IdValuta returns one row per currency, which is why the loop below adds the
        ' rows together instead of reading just one.
        sql = sql & vbCrLf & " GROUP BY IdValuta"
        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value = 0
        MyXl.Application.Cells(Rig + 1, Col).Value = 0
        ' Month values for which IsNt returns False are added. Other values are skipped, so a
        ' month with no usable value stays 0.
        Do While rrcd2.EOF = False
            If IsNt(rrcd2.Fields("mese1").Value) = False Then
                mese1 = mese1 + rrcd2.Fields("mese1").Value
            End If
            If IsNt(rrcd2.Fields("mese2").Value) = False Then
                mese2 = mese2 + rrcd2.Fields("mese2").Value
            End If
            If IsNt(rrcd2.Fields("mese3").Value) = False Then
                mese3 = mese3 + rrcd2.Fields("mese3").Value
            End If
            If IsNt(rrcd2.Fields("mese4").Value) = False Then
                mese4 = mese4 + rrcd2.Fields("mese4").Value
            End If
            If IsNt(rrcd2.Fields("Mese5").Value) = False Then
                Mese5 = Mese5 + rrcd2.Fields("Mese5").Value
            End If
            If IsNt(rrcd2.Fields("Mese6").Value) = False Then
                Mese6 = Mese6 + rrcd2.Fields("Mese6").Value
            End If
            If IsNt(rrcd2.Fields("Mese7").Value) = False Then
                Mese7 = Mese7 + rrcd2.Fields("Mese7").Value
            End If
            If IsNt(rrcd2.Fields("Mese8").Value) = False Then
                Mese8 = Mese8 + rrcd2.Fields("Mese8").Value
            End If
            If IsNt(rrcd2.Fields("Mese9").Value) = False Then
                Mese9 = Mese9 + rrcd2.Fields("Mese9").Value
            End If
            If IsNt(rrcd2.Fields("Mese10").Value) = False Then
                Mese10 = Mese10 + rrcd2.Fields("Mese10").Value
            End If
            If IsNt(rrcd2.Fields("Mese11").Value) = False Then
                Mese11 = Mese11 + rrcd2.Fields("Mese11").Value
            End If
            If IsNt(rrcd2.Fields("Mese12").Value) = False Then
                Mese12 = Mese12 + rrcd2.Fields("Mese12").Value
            End If
            rrcd2.MoveNext()
        Loop
        rrcd2.Close()
        ' Month k's forecast goes to column 9 + 5 * (k - 1): January in 9, December in 64.
        Col = 9
        MyXl.Application.Cells(Rig, Col).Select()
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
        ' The second pass writes actual figures under each forecast cell, in the same column that
        ' the step above used for that month.
        For Mese = 1 To 12
            DataI = DateSerial(AnnoPrev, Mese, 1)
            ' Day 0 of the next month is the last day of this month. For Mese = 12, month 13 rolls
            ' into the next January, so DataF becomes 31 December of AnnoPrev.
            DataF = DateSerial(AnnoPrev, Mese + 1, 0)
            ' 5 * Mese + 4 gives 9 for January and 64 for December, matching the forecast columns.
            Col = (Mese * 5) - 3 + 7
            MyXl.Application.Cells(Rig, Col).Select()
            ' Zero is written first, so the cell still shows 0 when the lookup result is rejected
            ' by IsNt.
            MyXl.Application.Cells(Rig + 1, Col).Value = 0
            If IsNt(StampaRicevuta.F_InviiMeseFieldE(C_Progetto, DataI, DataF, C_Sede)) = False Then
                MyXl.Application.Cells(Rig + 1, Col).Value = StampaRicevuta.F_InviiMeseFieldE(C_Progetto, DataI, DataF, C_Sede)
            End If
        Next Mese
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes forecast and actual amounts received by site C_Sede, using the columns one to the
    ''' left of the sent figures: 8, 13, ..., 63.
    ''' </summary>
    Public Sub ExpRicevutiPrevE(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)
        ' This uses the module-level Mese as it stands. After a completed run of ExpInviiPrevE it
        ' is 13, giving 13 * 5 - 3 + 6 = 68, and the result is only used for the Select below.
        Col = Mese * 5 - 3 + 6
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
        sql = "SELECT     "
        sql = sql & vbCrLf & " SUM(Mese1 /Tasso) AS Mese1, "
        sql = sql & vbCrLf & " SUM(Mese2 /Tasso) AS Mese2, "
        sql = sql & vbCrLf & " SUM(Mese3 /Tasso) AS Mese3, "
        sql = sql & vbCrLf & " SUM(Mese4/Tasso) AS Mese4, "
        sql = sql & vbCrLf & " SUM(Mese5/Tasso) AS Mese5, "
        sql = sql & vbCrLf & " SUM(Mese6/Tasso) AS Mese6, "
        sql = sql & vbCrLf & " SUM(Mese7/Tasso) AS Mese7, "
        sql = sql & vbCrLf & " SUM(Mese8/Tasso) AS Mese8, "
        sql = sql & vbCrLf & " SUM(Mese9/Tasso) AS Mese9, "
        sql = sql & vbCrLf & " SUM(Mese10/Tasso) AS Mese10, "
        sql = sql & vbCrLf & " SUM(Mese11/Tasso) AS Mese11, "
        sql = sql & vbCrLf & " SUM(Mese12/Tasso) AS Mese12"
        sql = sql & vbCrLf & " From ProgettiTransfers"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (IdProgetto = " & C_Progetto & ")"
        ' There is no GROUP BY, so the sums cover every currency in one aggregate row. SQL returns
        ' that row even when no transfer matches, with null sums.
        sql = sql & vbCrLf & " AND (IdSededestino = " & C_Sede & ")"
        sql = sql & vbCrLf & " AND (Anno =" & AnnoPrev & ")"
        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        MyXl.Application.Cells(Rig, Col).Select()
        ' A single If is enough because the ungrouped aggregate yields at most one row.
        If rrcd2.EOF = False Then
            If IsNt(rrcd2.Fields("mese1").Value) = False Then
                mese1 = mese1 + rrcd2.Fields("mese1").Value
            End If
            If IsNt(rrcd2.Fields("mese2").Value) = False Then
                mese2 = mese2 + rrcd2.Fields("mese2").Value
            End If
            If IsNt(rrcd2.Fields("mese3").Value) = False Then
                mese3 = mese3 + rrcd2.Fields("mese3").Value
            End If
            If IsNt(rrcd2.Fields("mese4").Value) = False Then
                mese4 = mese4 + rrcd2.Fields("mese4").Value
            End If
            If IsNt(rrcd2.Fields("Mese5").Value) = False Then
                Mese5 = Mese5 + rrcd2.Fields("Mese5").Value
            End If
            If IsNt(rrcd2.Fields("Mese6").Value) = False Then
                Mese6 = Mese6 + rrcd2.Fields("Mese6").Value
            End If
            If IsNt(rrcd2.Fields("Mese7").Value) = False Then
                Mese7 = Mese7 + rrcd2.Fields("Mese7").Value
            End If
            If IsNt(rrcd2.Fields("Mese8").Value) = False Then
                Mese8 = Mese8 + rrcd2.Fields("Mese8").Value
            End If
            If IsNt(rrcd2.Fields("Mese9").Value) = False Then
                Mese9 = Mese9 + rrcd2.Fields("Mese9").Value
            End If
            If IsNt(rrcd2.Fields("Mese10").Value) = False Then
                Mese10 = Mese10 + rrcd2.Fields("Mese10").Value
            End If
            If IsNt(rrcd2.Fields("Mese11").Value) = False Then
                Mese11 = Mese11 + rrcd2.Fields("Mese11").Value
            End If
            If IsNt(rrcd2.Fields("Mese12").Value) = False Then
                Mese12 = Mese12 + rrcd2.Fields("Mese12").Value
            End If
        End If
        rrcd2.Close()
        ' Month k's received forecast goes to column 8 + 5 * (k - 1).
        Col = 8
        MyXl.Application.Cells(Rig, Col).Select()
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
        For Mese = 1 To 12
            DataI = DateSerial(AnnoPrev, Mese, 1)
            DataF = DateSerial(AnnoPrev, Mese + 1, 0)
            ' 5 * Mese + 3 gives 8 for January and 63 for December, matching the received forecast
            ' columns above.
            Col = (Mese * 5) - 3 + 6
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig + 1, Col).Value = 0
            ' Actual received amounts come from F_TransfMeseFieldE for the same month range. As in
            ' the sent branch, a result rejected by IsNt leaves the 0 written just before.
            If IsNt(StampaRicevuta.F_TransfMeseFieldE(C_Progetto, DataI, DataF, C_Sede)) = False Then
                MyXl.Application.Cells(Rig + 1, Col).Value = StampaRicevuta.F_TransfMeseFieldE(C_Progetto, DataI, DataF, C_Sede)
            End If
        Next Mese
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
