' Writes previsional figures into an Excel sheet through the shared MyXl object, on rows Rig and
' Rig + 1, from ADODB queries on the shared connection cn. Two balance routines compute an opening
' liquidity figure for a sede and an optional project. One uses the DareRendiconto/AvereRendiconto
' columns and the other uses EuroDepositi/EuroPrelievi. Each advances the shared Col by one before
' writing. The income routine fills twelve monthly columns, five apart from column 7, with planned
' values on Rig and actual ones on Rig + 1. All three build SQL in the shared sql variable and
' show errors in a message box before resuming at the next statement.
Imports ADODB

Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' Puts the same balance into two stacked cells of the next column. The value comes from one of
    ''' two paths, chosen by how the closing date F_DataBilancio relates to AnnoPrev.
    ''' </summary>
    Sub ExpSaldoLiquido(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)
        ' With Resume Next, a failing step shows its message and execution goes on with the
        ' following statement, so later writes can still happen after a failed query.
        On Error GoTo errore
        Dim temp As Double
        Dim Ind As Object
        ' Taken only when the closing date's year is AnnoPrev - 2 and the current year is
        ' AnnoPrev; for example, planning year N while the closing date falls in year N - 2.
        If Year(F_DataBilancio) = AnnoPrev - 2 And Year(Today) = AnnoPrev Then ' quindi prendo quello dell'export del cash
            temp = 0
            temp = 0

            sql = "SELECT "
            sql = sql & vbCrLf & "  SUM(DareRendiconto - AvereRendiconto) AS Saldo"
            sql = sql & vbCrLf & "  FROM         "
            sql = sql & vbCrLf & "  partitadoppia "
            sql = sql & vbCrLf & "  Left JOIN conti ON  partitadoppia.IDConto =  conti.IdConto"
            sql = sql & vbCrLf & "  WHERE    "
            ' Only accounts whose group code starts with C.IV are summed; this WHERE condition on
            ' conti also drops rows the LEFT JOIN left without a matching account.
            sql = sql & vbCrLf & "  ((conti.idgruppi LIKE 'C.IV%') ) "
            sql = sql & vbCrLf & "  AND (partitadoppia.IdSedeAmm = " & C_Sede & " ) "
            ' The project filter is added only when IsNt(C_Progetto) is false; otherwise every
            ' project of the sede is summed.
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & "  AND (partitadoppia.Idprogettorendiconto = " & C_Progetto & " ) "
            End If
            ' The range covers the whole year AnnoPrev - 1, both ends included by BETWEEN; CDate
            ' reads these day-first strings with the current culture.
            sql = sql & vbCrLf & "  AND  (partitadoppia.DataTransazione between "
            sql = sql & vbCrLf & StringaData(CDate("01/01/" & AnnoPrev - 1))
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & StringaData(CDate("31/12/" & AnnoPrev - 1))
            sql = sql & vbCrLf & "  )"

            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd3.EOF = False Then
                If IsNt(rrcd3.Fields("saldo").Value) = False Then
                    temp = rrcd3.Fields("saldo").Value
                End If
            End If
            rrcd3.Close()

            ' The written figure is built from four previsional totals for AnnoPrev - 1 with month
            ' argument 12: cash income plus received transfers, minus sends and cash charges.
            temp = F_PrevIntroitiCash(C_Sede, C_Progetto, "=", AnnoPrev - 1, 12)
            temp = temp + F_PrevTotaleTrasfR(C_Sede, C_Progetto, "=", AnnoPrev - 1, 12)
            temp = temp - F_PrevTotaleInvii(C_Sede, C_Progetto, "=", AnnoPrev - 1, 12)
            temp = temp - F_PrevTotaleOneriCash(C_Sede, C_Progetto, "=", AnnoPrev - 1, 12)

            ' Col is advanced before writing, so the caller must leave Col on the column just
            ' before the target one.
            Col += 1
            MyXl.Application.Cells(Rig, Col).Value = temp
            MyXl.Application.Cells(Rig + 1, Col).Value = temp

        Else
            sql = "SELECT "
            sql = sql & vbCrLf & "  SUM(DareRendiconto - AvereRendiconto) AS Saldo"
            sql = sql & vbCrLf & "  FROM         "
            sql = sql & vbCrLf & "  partitadoppia "
            sql = sql & vbCrLf & "  Left JOIN conti ON  partitadoppia.IDConto =  conti.IdConto"
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  ((conti.idgruppi LIKE 'C.IV%') ) "
            sql = sql & vbCrLf & "  AND (partitadoppia.IdSedeAmm = " & C_Sede & " ) "
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & "  AND (partitadoppia.Idprogettorendiconto = " & C_Progetto & " ) "
            End If
            ' When the closing date is the last day of AnnoPrev - 1, only rows dated the first day
            ' of AnnoPrev are summed, and only if their transaction, in the same sede, has a line
            ' on the account from Id_contoApertura. Otherwise every row before AnnoPrev is summed
            ' as a running balance.
            If F_DataBilancio() = CDate("31/12/" & AnnoPrev - 1) Then
                sql = sql & vbCrLf & " AND  (partitadoppia.DataTransazione = " & StringaData(CDate("01/01/" & AnnoPrev)) & ")"
                sql = sql & vbCrLf & " and ( EXISTS"
                ' The subquery is correlated through the table name held in NomeContabilità,
                ' matched on NumeroTransazione and idsede.
                sql = sql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & " )))  "
            Else
                sql = sql & vbCrLf & "  and (partitadoppia.DataTransazione < " & StringaData(CDate("01/01/" & AnnoPrev)) & ")"
            End If
            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Col moves even when no balance is returned, leaving both cells blank, so columns
            ' written later stay aligned.
            Col += 1
            If rrcd3.EOF = False Then
                If IsNt(rrcd3.Fields("saldo").Value) = False Then
                    Stringa = (rrcd3.Fields("saldo").Value)
                    MyXl.Application.Cells(Rig, Col).Value = rrcd3.Fields("saldo").Value
                    MyXl.Application.Cells(Rig + 1, Col).Value = rrcd3.Fields("saldo").Value
                End If

            End If

            rrcd3.Close()
        End If


        ' Exit Sub keeps normal completion from falling into the error handler.
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same flow as ExpSaldoLiquido, except the balance sums EuroDepositi minus EuroPrelievi. The
    ''' branch choice, filters and cell layout are identical.
    ''' </summary>
    Sub ExpSaldoLiquidoE(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)
        On Error GoTo errore
        Dim temp As Double
        Dim Ind As Object
        If Year(F_DataBilancio) = AnnoPrev - 2 And Year(Today) = AnnoPrev Then ' quindi prendo quello dell'export del cash
            temp = 0
            temp = 0

            sql = "SELECT "
            sql = sql & vbCrLf & "  SUM(EuroDepositi - EuroPrelievi) AS Saldo"
            sql = sql & vbCrLf & "  FROM         "
            sql = sql & vbCrLf & "  partitadoppia "
            sql = sql & vbCrLf & "  Left JOIN conti ON  partitadoppia.IDConto =  conti.IdConto"
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  ((conti.idgruppi LIKE 'C.IV%') ) "
            sql = sql & vbCrLf & "  AND (partitadoppia.IdSedeAmm = " & C_Sede & " ) "
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & "  AND (partitadoppia.Idprogettorendiconto = " & C_Progetto & " ) "
            End If
            sql = sql & vbCrLf & "  AND  (partitadoppia.DataTransazione between "
            sql = sql & vbCrLf & StringaData(CDate("01/01/" & AnnoPrev - 1))
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & StringaData(CDate("31/12/" & AnnoPrev - 1))
            sql = sql & vbCrLf & "  )"

            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd3.EOF = False Then
                If IsNt(rrcd3.Fields("saldo").Value) = False Then
                    temp = rrcd3.Fields("saldo").Value
                End If
            End If
            rrcd3.Close()
            ' As in ExpSaldoLiquido, the written figure is built from the four previsional totals
            ' for month 12 of AnnoPrev - 1.
            temp = F_PrevIntroitiCash(C_Sede, C_Progetto, "=", AnnoPrev - 1, 12)
            temp = temp + F_PrevTotaleTrasfR(C_Sede, C_Progetto, "=", AnnoPrev - 1, 12)
            temp = temp - F_PrevTotaleInvii(C_Sede, C_Progetto, "=", AnnoPrev - 1, 12)
            temp = temp - F_PrevTotaleOneriCash(C_Sede, C_Progetto, "=", AnnoPrev - 1, 12)
            Col += 1
            MyXl.Application.Cells(Rig, Col).Value = temp
            MyXl.Application.Cells(Rig + 1, Col).Value = temp
        Else
            sql = "SELECT "
            sql = sql & vbCrLf & "  SUM(EuroDepositi - EuroPrelievi) AS Saldo"
            sql = sql & vbCrLf & "  FROM         "
            sql = sql & vbCrLf & "  partitadoppia "
            sql = sql & vbCrLf & "  Left JOIN conti ON  partitadoppia.IDConto =  conti.IdConto"
            sql = sql & vbCrLf & "  WHERE    "
            sql = sql & vbCrLf & "  ((conti.idgruppi LIKE 'C.IV%') ) "
            sql = sql & vbCrLf & "  AND (partitadoppia.IdSedeAmm = " & C_Sede & " ) "
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & "  AND (partitadoppia.Idprogettorendiconto = " & C_Progetto & " ) "
            End If
            ' Same closing-date test as the other balance routine: opening-entry rows on the first
            ' day of AnnoPrev, or everything dated before AnnoPrev.
            If F_DataBilancio() = CDate("31/12/" & AnnoPrev - 1) Then
                sql = sql & vbCrLf & " AND  (partitadoppia.DataTransazione = " & StringaData(CDate("01/01/" & AnnoPrev)) & ")"
                sql = sql & vbCrLf & " and ( EXISTS"
                sql = sql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & " )))  "
            Else
                sql = sql & vbCrLf & "  and (partitadoppia.DataTransazione < " & StringaData(CDate("01/01/" & AnnoPrev)) & ")"
            End If
            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Col advances by one whether or not a balance is found.
            Col += 1
            If rrcd3.EOF = False Then
                If IsNt(rrcd3.Fields("saldo").Value) = False Then
                    Stringa = (rrcd3.Fields("saldo").Value)
                    MyXl.Application.Cells(Rig, Col).Value = rrcd3.Fields("saldo").Value
                    MyXl.Application.Cells(Rig + 1, Col).Value = rrcd3.Fields("saldo").Value
                End If
            End If
            rrcd3.Close()
        End If

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Writes planned contributions from ProventiPartners on row Rig and actual monthly income from
    ''' F_IntroitiMese on row Rig + 1, in columns 7, 12, and so on up to 62.
    ''' </summary>
    Sub ExpIncassiPrev(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)
        On Error GoTo errore
        Dim Ind As Double

        Col = 7
        sql = "SELECT     "
        sql = sql & vbCrLf & " * "
        sql = sql & vbCrLf & " From"
        sql = sql & vbCrLf & " ProventiPartners"
        If IsNt(C_Progetto) = False Then
            ' InStr finds the lowercase "where" only after the first filter has opened the clause,
            ' so a second filter is joined with "and" instead of a new WHERE.
            Select Case InStr(1, sql, "where")
                Case 0
                    sql = sql & vbCrLf & " where "
                Case Else
                    sql = sql & vbCrLf & " and "
            End Select
            sql = sql & vbCrLf & " (IDprogetto = " & C_Progetto & ")"
        End If

        If IsNt(C_Sede) = False Then
            Select Case InStr(1, sql, "where")
                Case 0
                    sql = sql & vbCrLf & " where "
                Case Else
                    sql = sql & vbCrLf & " and "
            End Select
            sql = sql & vbCrLf & " (IDsede = " & C_Sede & ")"
        End If
        ' Only rows with IdTipoContributo 1 for year AnnoPrev are read.
        sql = sql & vbCrLf & " AND (IdTipoContributo=1)"
        sql = sql & vbCrLf & " and (anno= " & AnnoPrev & ")"

        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        MyXl.Application.Cells(Rig, Col).Select()
        ' Only the first returned record is used. Its mese1 to Mese12 fields go five columns
        ' apart: mese1 to column 7 and Mese12 to 7 + 11 × 5 = 62. With no record, row Rig is left
        ' unchanged.
        If rrcd2.EOF = False Then
            Col = 7
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("mese1").Value
            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("mese2").Value

            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("mese3").Value

            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("mese4").Value
            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese5").Value
            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese6").Value
            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese7").Value
            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese8").Value
            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese9").Value
            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese10").Value
            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese11").Value

            Col += 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese12").Value
        End If

        rrcd2.Close()

        For Mese = 1 To 12
            ' Mese * 5 - 3 + 5 equals 5 × Mese + 2, so month 1 maps to column 7 and month 12 to
            ' column 62, the same columns used for the planned row.
            Col = Mese * 5 - 3 + 5

            ' Select moves the visible Excel selection as cells are filled; it does not change the
            ' values written.
            MyXl.Application.Cells(Rig, Col).Select()

            ' The cell is zeroed first, so a month for which IsNt flags the F_IntroitiMese result
            ' still shows 0. F_IntroitiMese is called twice per month, once for the check and once
            ' for the value.
            MyXl.Application.Cells(Rig + 1, Col).Value = 0
            ' Mese is a shared loop variable, copied into the Double Ind that is passed as the
            ' month.
            Ind = Mese
            If IsNt(F_IntroitiMese(C_Sede, C_Progetto, False, Ind, AnnoPrev)) = False Then
                MyXl.Application.Cells(Rig + 1, Col).Value = F_IntroitiMese(C_Sede, C_Progetto, False, Ind, AnnoPrev)

            End If

        Next

        Exit Sub
errore:
        ' After the message, execution resumes at the next statement, so the remaining months are
        ' still written.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
