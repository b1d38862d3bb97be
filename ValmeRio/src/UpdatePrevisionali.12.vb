' Fills the monthly spending columns Spese1 to Spese12 of PrevisionaleAnno from the accounting
' table named by NomeContabilità, using one SQL UPDATE per month. Rows whose competence site
' matches the project's own site above 1 get local movements (Loco = 1), and rows with site 1 get
' all other movements. December is handled separately so that transactions posted to the closing
' account from Id_contoChiusuraE are left out. The shared variables i, sql and cn carry the month
' counter, the statement text and the connection across every step. A final pass sets missing
' budgets to zero.
Imports System.Data.SqlClient
Imports System.Security.AccessControl
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' C_Progetto limits every update to one idProposta, except the last budget update, when IsNt
    ''' reports false for it; otherwise all projects are recomputed.
    ''' </summary>
    Public Sub UpdateCash(C_Progetto As Double)
        ' Any failing statement jumps to L0, which saves its SQL and resumes at the next
        ' statement, so one bad month does not stop the remaining updates.
        On Error GoTo L0
        i = 1
        Do
            On Error GoTo L0
            ' Progress text is shown only while IsLd reports the Avvio_Previsionali form; the
            ' Refresh repaints it during the long-running loop.
            If IsLd("Avvio_Previsionali") Then
                Avvio_Previsionali.Label6.Text = "Update values CASH Loco " & i
                Avvio_Previsionali.Refresh()
            End If
            sql = "UPDATE PrevisionaleAnno"
            ' The column name is built from i, so i = 3 targets Spese3. A row with Dare 500 and
            ' Avere 200 in March adds 300. SUM over no matching rows gives NULL, so a month
            ' without movements is set to NULL rather than 0.
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            sql = sql & vbCrLf & "      AND (PP.Loco = 1)"
            sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            ' Accounts listed in ContiForfait are excluded from the spending totals.
            sql = sql & vbCrLf & "      AND NOT  Exists"
            sql = sql & vbCrLf & "          (SELECT     IDconto"
            sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
            sql = sql & vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
            sql = sql & vbCrLf & "  AND PP.Loco = 1"
            sql = sql & vbCrLf & " )"
            ' Only resource-1 rows whose competence site equals the project's site and is above 1
            ' are touched here; site 1 is handled by the second loop.
            sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
            sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) "
            sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

            End If
            cn.Execute(sql)

            i = i + 1
        Loop Until i > 11
        If IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Update Dec "
            Avvio_Previsionali.Refresh()
        End If
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "      AND PP.Loco = 1"
        sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql = sql & vbCrLf & "      AND NOT  Exists"
        sql = sql & vbCrLf & "          (SELECT     IDconto"
        sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
        sql = sql & vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        ' A movement is dropped when any line with the same NumeroTransazione and idsede posts to
        ' the closing account. For example, a closing entry touching that account and a cost
        ' account removes both lines from the December total.
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = (Select idsede from progetti where id = Previsionaleanno.idProposta) "
        sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza > 1 "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

        End If

        cn.Execute(sql)
        If IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Load Cash HQ "
            Avvio_Previsionali.Refresh()
        End If


        i = 1
        Do
            On Error GoTo L0
            If IsLd("Avvio_Previsionali") Then
                Avvio_Previsionali.Label6.Text = "Update values CASH HQ " & i
                Avvio_Previsionali.Refresh()
            End If
            sql = "UPDATE PrevisionaleAnno"
            sql = sql & vbCrLf & "    SET Spese" & i & " = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
            sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
            ' Under SQL null rules a NULL Loco fails both Loco = 1 and NOT (Loco = 1), so such
            ' movements are counted by neither pass.
            sql = sql & vbCrLf & "      AND NOT (PP.Loco = 1)"
            sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
            sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =" & i & ")"
            sql = sql & vbCrLf & "      AND NOT  Exists"
            sql = sql & vbCrLf & "          (SELECT     IDconto"
            sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
            sql = sql & vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
            ' Site 1 rows take every non-local movement, with no match against the project's site.
            sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = 1 "
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

            End If
            cn.Execute(sql)


            i = i + 1
        Loop Until i > 11
        If IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Label6.Text = "Update Dec "
            Avvio_Previsionali.Refresh()
        End If
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "      FROM  " & NomeContabilità & " PP "
        sql = sql & vbCrLf & "      WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "      AND NOT PP.Loco = 1"
        sql = sql & vbCrLf & "      AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "      AND (MONTH(DataTransazione) =12)"
        sql = sql & vbCrLf & "      AND NOT  Exists"
        sql = sql & vbCrLf & "          (SELECT     IDconto"
        sql = sql & vbCrLf & "              FROM        ContiForfait AS CF"
        sql = sql & vbCrLf & "               WHERE      (IDconto = PP.IdConto))"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Where Previsionaleanno.idrisorsa = 1 "
        sql = sql & vbCrLf & " AND Previsionaleanno.idsedecompetenza = 1 "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto

        End If

        cn.Execute(sql)

        ' Resource-7 rows get the whole year's net total in Spese12, with no month, Loco or
        ' ContiForfait filter, but still without closing transactions.
        sql = "UPDATE PrevisionaleAnno"
        sql = sql & vbCrLf & "SET Spese12 = (SELECT SUM(DareRendiconto - AvereRendiconto) AS Speso"
        sql = sql & vbCrLf & "  FROM  " & NomeContabilità & " PP"
        sql = sql & vbCrLf & "  WHERE (IDConto = PrevisionaleAnno.idconto) "
        sql = sql & vbCrLf & "  AND (Year(DataTransazione) =PrevisionaleAnno.anno)"
        sql = sql & vbCrLf & "  AND  (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "      (B.NumeroTransazione = PP.NumeroTransazione and B.idsede = PP.idsede)"
        sql = sql & vbCrLf & "          and ("
        sql = sql & vbCrLf & "          b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))))  "
        sql = sql & vbCrLf & "  WHERE Previsionaleanno.idrisorsa = 7"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' budget
        sql = "Update previsionaleanno Set Budget =0    WHERE Budget IS NULL "
        ' This runs on every row, whatever C_Progetto is, so later sums over Budget do not meet
        ' NULL.
        cn.Execute(sql)
        Exit Sub
' SalvaInTxtComando records the statement that failed; Resume Next then continues after the
' failing line.
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
