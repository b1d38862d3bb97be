' Fills two rows of an Excel sheet with monthly figures for one year, optionally narrowed to a
' site and a project. ExpIncassiPrevE builds a SQL sum over ProventiPartners and writes the twelve
' monthly totals into row Rig. It then writes F_IntroitiMeseE's per-month values into row Rig + 1,
' in the same columns. It uses module-level state (sql, Col, rrcd2, the connection cn and the
' workbook MyXl) and needs Rig to be set before the call. Any error is shown in a message box, and
' execution resumes at the following statement.
Partial Module PerExcel_Previsionali


    Public Sub ExpIncassiPrevE(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)
        On Error GoTo errh
        Col = 7
        ' Each row's monthly amount is divided by that row's own Tasso before the SUM, so rows
        ' with different Tasso values are scaled individually.
        sql = "SELECT     "
        sql = sql + vbCrLf + " SUM(Mese1 /Tasso) AS Mese1, "
        sql = sql + vbCrLf + " SUM(Mese2 /Tasso) AS Mese2, "
        sql = sql + vbCrLf + " SUM(Mese3 /Tasso) AS Mese3, "
        sql = sql + vbCrLf + " SUM(Mese4/Tasso) AS Mese4, "
        sql = sql + vbCrLf + " SUM(Mese5/Tasso) AS Mese5, "
        sql = sql + vbCrLf + " SUM(Mese6/Tasso) AS Mese6, "
        sql = sql + vbCrLf + " SUM(Mese7/Tasso) AS Mese7, "
        sql = sql + vbCrLf + " SUM(Mese8/Tasso) AS Mese8, "
        sql = sql + vbCrLf + " SUM(Mese9/Tasso) AS Mese9, "
        sql = sql + vbCrLf + " SUM(Mese10/Tasso) AS Mese10, "
        sql = sql + vbCrLf + " SUM(Mese11/Tasso) AS Mese11, "
        sql = sql + vbCrLf + " SUM(Mese12/Tasso) AS Mese12"
        sql = sql + vbCrLf + " From"
        sql = sql + vbCrLf + " ProventiPartners"
        ' A filter is added only when IsNt is false for its value. The InStr check chooses "where"
        ' for the first condition and "and" for any later one.
        If Not IsNt(C_Progetto) Then
            Select Case InStr(1, sql, "where")
                Case Is > 0
                    sql = sql + vbCrLf + " and "
                Case Else
                    sql = sql + vbCrLf + " where "
            End Select
            sql = sql + vbCrLf + " (IDprogetto = " & C_Progetto & ")"
        End If
        If Not IsNt(C_Sede) Then
            Select Case InStr(1, sql, "where")
                Case Is > 0
                    sql = sql + vbCrLf + " and "
                Case Else
                    sql = sql + vbCrLf + " where "
            End Select
            sql = sql + vbCrLf + " (IDsede = " & C_Sede & ")"
        End If
        ' The IdTipoContributo condition always ends up in the WHERE clause, so the year filter on
        ' the next line can always begin with "and".
        If InStr(1, sql, "where") > 0 Then sql = sql + vbCrLf + " AND (IdTipoContributo=1)" Else sql = sql + vbCrLf + " where (IdTipoContributo=1)"

        sql = sql + vbCrLf + " and (anno= " & AnnoPrev & ")"
        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        MyXl.Application.Cells(Rig, Col).Select()
        ' An aggregate without GROUP BY returns one row even when no rows match, and in that case
        ' each sum is Null.
        If Not rrcd2.EOF Then
            Col = 7
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("mese1").Value
            ' Columns step by 5, so months 1 to 12 land in columns 7, 12, 17 and so on up to 62.
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("mese2").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("mese3").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("mese4").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese5").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese6").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese7").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese8").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese9").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese10").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese11").Value
            Col = Col + 5
            MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("Mese12").Value
        End If
        rrcd2.Close()

        For Mese = 1 To 12
            ' 5 × Mese + 2 gives the same columns as above (month 1 gives 7, month 12 gives 62),
            ' so row Rig + 1 lines up under the SQL totals.
            Col = (Mese * 5) - 3 + 5
            MyXl.Application.Cells(Rig, Col).Select
            ' The zero stays when IsNt is true for F_IntroitiMeseE's result. Otherwise the
            ' function is called a second time to write its value.
            MyXl.Application.Cells(Rig + 1, Col).Value = 0
            If Not IsNt(F_IntroitiMeseE(C_Sede, C_Progetto, 0, Mese, AnnoPrev)) Then
                MyXl.Application.Cells(Rig + 1, Col).Value = F_IntroitiMeseE(C_Sede, C_Progetto, 0, Mese, AnnoPrev)
            End If
        Next Mese
        Exit Sub
errh:
        MsgBox(Err.Description)
' Resume Next continues after the failing statement, so a failed Open or cell write does not skip
' the remaining months.
Resume Next

    End Sub

End Module
