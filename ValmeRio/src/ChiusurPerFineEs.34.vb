' Recomputes the HQ, Loco and Mix classification flags of closing rows from the BilancioHQ,
' BilancioMIX and BilancioLoco lists, then prunes and marks rows in the per-machine ChiusuraField
' table, and reloads that table into an editable grid. Both methods build SQL in the shared sql
' field and run it through shared connection objects (cn, or cs opened by Apri_Cs). Each method
' routes errors to a label that logs the current sql text with SalvaInTxtComando and resumes at
' the next statement, so a failing statement is recorded and skipped rather than stopping the
' sequence. Checkbox state and a Yes/No prompt decide which optional deletions run.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Public Sub P_AggiornaTabLoco(ByVal NomeTabellaUp As String)
        On Error Resume Next
        ' Resolves errors silently only for this guard; any IsNt failure falls through and the
        ' method continues with the name as given.
        If IsNt(NomeTabellaUp) Then Exit Sub
        ' From here a failing statement jumps to errHand, which logs that statement's text and
        ' resumes with the next one, so later steps still run after an error.
        On Error GoTo errHand


        ' The updates below run in a fixed order and each overwrites the flags of the rows it
        ' matches, so the last matching statement decides a row's final HQ/Loco/Mix triple. An
        ' account matches a list when its conti row's (idgruppi, IdMastro) pair appears in that
        ' Bilancio table.
        sql = "UPDATE " & NomeTabellaUp & " set HQ =1, Loco=0,Mix =0 "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & "  EXISTS "
        sql = sql & vbCrLf & "        (SELECT IdConto"
        sql = sql & vbCrLf & "        FROM  conti AS COT1  "
        sql = sql & vbCrLf & "        INNER JOIN BilancioHQ AS BM ON   (BM.IdGruppi = COT1.idgruppi) AND (BM.Id = COT1.IdMastro)"
        sql = sql & vbCrLf & "        WHERE (COT1.IdConto = " & NomeTabellaUp & ".IdConto) "
        sql = sql & vbCrLf & "        )"
        cn.Execute(sql)

        ' Example of the overwriting: for idsedeamm = 1 and an account only in BilancioHQ, this
        ' first pass gives (1,0,0), and the NOT EXISTS step further down later turns it into
        ' (1,0,1) because the account is absent from BilancioLoco.
        sql = "UPDATE " & NomeTabellaUp & " set HQ =1, Loco=0,Mix =1  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idsedeamm = 1) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & "    EXISTS "
        sql = sql & vbCrLf & "       (SELECT COT.Idconto"
        sql = sql & vbCrLf & "          FROM  "
        sql = sql & vbCrLf & "          conti AS COT "
        sql = sql & vbCrLf & "          INNER JOIN BilancioMIX  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbCrLf & "          WHERE (COT.IdConto = " & NomeTabellaUp & ".IDConto)  "
        sql = sql & vbCrLf & "          )"
        sql = sql & vbCrLf & "      )"
        cn.Execute(sql)

        ' Loco and Mix passes apply to every sede, so they undo the HQ pass for accounts that are
        ' also in those lists; the sede-specific passes that follow then refine the result.
        sql = "UPDATE  " & NomeTabellaUp & "  set HQ =0, Loco=1,Mix =0  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    EXISTS "
        sql = sql & vbCrLf & "       (SELECT COT.Idconto"
        sql = sql & vbCrLf & "          FROM  "
        sql = sql & vbCrLf & "          conti AS COT "
        sql = sql & vbCrLf & "          INNER JOIN BilancioLoco  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbCrLf & "          WHERE (COT.IdConto = " & NomeTabellaUp & ".IDConto)  "
        sql = sql & vbCrLf & "          )"
        sql = sql & vbCrLf & "      )"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaUp & "  set HQ =0, Loco=0,Mix =1  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "    EXISTS "
        sql = sql & vbCrLf & "       (SELECT COT.Idconto"
        sql = sql & vbCrLf & "          FROM  "
        sql = sql & vbCrLf & "          conti AS COT "
        sql = sql & vbCrLf & "          INNER JOIN BilancioMix  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbCrLf & "          WHERE (COT.IdConto = " & NomeTabellaUp & ".IDConto)  "
        sql = sql & vbCrLf & "          )"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaUp & "  set HQ =1, Loco=0,Mix =1  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idsedeamm = 1) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & "    EXISTS "
        sql = sql & vbCrLf & "       (SELECT COT.Idconto"
        sql = sql & vbCrLf & "          FROM  "
        sql = sql & vbCrLf & "          conti AS COT "
        sql = sql & vbCrLf & "          INNER JOIN BilancioMix  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbCrLf & "          WHERE (COT.IdConto = " & NomeTabellaUp & ".IDConto)  "
        sql = sql & vbCrLf & "          )"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' Example for idsedeamm = 2 with an account only in BilancioMIX: the sede-wide Mix pass
        ' sets (0,0,1), then this pass sets (0,1,1).
        sql = "UPDATE  " & NomeTabellaUp & "  set HQ =0, Loco=1,Mix =1  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idsedeamm > 1) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & "    EXISTS "
        sql = sql & vbCrLf & "       (SELECT COT.Idconto"
        sql = sql & vbCrLf & "          FROM  "
        sql = sql & vbCrLf & "          conti AS COT "
        sql = sql & vbCrLf & "          INNER JOIN BilancioMIX  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbCrLf & "          WHERE (COT.IdConto = " & NomeTabellaUp & ".IDConto)  "
        sql = sql & vbCrLf & "          )"
        sql = sql & vbCrLf & "      )"
        cn.Execute(sql)

        sql = "UPDATE   " & NomeTabellaUp & "    set HQ =0, Loco=1,Mix =0  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idsedeamm > 1) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & "    EXISTS "
        sql = sql & vbCrLf & "       (SELECT COT.Idconto"
        sql = sql & vbCrLf & "          FROM  "
        sql = sql & vbCrLf & "          conti AS COT "
        sql = sql & vbCrLf & "          INNER JOIN BilancioLoco  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbCrLf & "          WHERE (COT.IdConto = " & NomeTabellaUp & ".IDConto)  "
        sql = sql & vbCrLf & "          )"
        sql = sql & vbCrLf & "      )"
        cn.Execute(sql)

        ' Covers every idsedeamm = 1 row whose account is absent from BilancioLoco, including
        ' accounts in no list at all, so those rows end with (1,0,1).
        sql = "UPDATE  " & NomeTabellaUp & "  set HQ =1, Loco=0,Mix =1  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idsedeamm = 1) "
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "   NOT EXISTS "
        sql = sql & vbCrLf & "       (SELECT COT.Idconto"
        sql = sql & vbCrLf & "          FROM  "
        sql = sql & vbCrLf & "          conti AS COT "
        sql = sql & vbCrLf & "          INNER JOIN BilancioLoco  BM ON  (BM.IdGruppi = COT.idgruppi) AND (BM.Id = COT.IdMastro)"
        sql = sql & vbCrLf & "          WHERE (COT.IdConto = " & NomeTabellaUp & ".IDConto)  "
        sql = sql & vbCrLf & "          )"
        sql = sql & vbCrLf & "      )"
        cn.Execute(sql)

        ' Fallbacks for rows still at (0,0,0): sede 1 becomes HQ, sedes above 1 become Loco. Rows
        ' with idsedeamm below 1 or NULL are untouched by every sede-specific pass and keep
        ' whatever the sede-wide passes left.
        sql = "UPDATE   " & NomeTabellaUp & "    set HQ =1, Loco=0,Mix =0  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idsedeamm = 1) "
        sql = sql & vbCrLf & " AND ( HQ =0 AND Loco=0 AND Mix =0)"
        cn.Execute(sql)

        sql = "UPDATE   " & NomeTabellaUp & "    set HQ =0, Loco=1,Mix =0  "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idsedeamm > 1) "
        sql = sql & vbCrLf & " AND ( HQ =0 AND Loco=0 AND Mix =0)"
        cn.Execute(sql)


        ' Optional deletions that compare the LocoPn column with the flags just assigned; they act
        ' on the table passed in, whereas everything after this block works on ChiusuraField plus
        ' NomePc regardless of the argument.
        If CheckFLErr.CheckState = CheckState.Checked Then
            sql = "Delete FROM   " & NomeTabellaUp & " WHERE LocoPn = 0 and HQ = 1  "
            cn.Execute(sql)
            sql = "Delete FROM   " & NomeTabellaUp & " WHERE LocoPn = 1 and Loco = 1  "
            cn.Execute(sql)

            sql = "Delete FROM   " & NomeTabellaUp & " WHERE LocoPn = 1 and MIX = 1  "
            sql = sql & vbCrLf & " AND (idsedeamm > 1) "
            cn.Execute(sql)

            sql = "Delete FROM   " & NomeTabellaUp & " WHERE LocoPn = 0 and MIX = 1  "
            sql = sql & vbCrLf & " AND (idsedeamm = 1) "
            cn.Execute(sql)
        End If


        If CheckBox1.CheckState = CheckState.Checked Then
            ' Removes rows whose administrative sede equals the competence sede, and every row
            ' administered by sede 1.
            sql = "DELETE FROM ChiusuraField" & NomePc
            sql = sql & vbCrLf & " WHERE idSedeAmm=IdSedeCompetenza Or IdSedeAmm = 1 "

            cn.Execute(sql)

        End If
        ' Clears Sposta where euro deposits equal euro withdrawals, i.e. the net euro amount is
        ' zero.
        sql = "Update ChiusuraField" & NomePc & " set Sposta =0 where eurodepositi=europrelievi"
        cn.Execute(sql)

        ' With equal sedes, Sposta is cleared when the project id is above 10000001; the next
        ' statement also clears it for 10000001 itself unless the row is HQ with a competence sede
        ' above 1. Example: sede 3 = 3, project 10000001, HQ = 1 keeps Sposta; the same row with
        ' HQ = 0 gets 0.
        sql = "UPDATE  ChiusuraField" & NomePc & " set Sposta =0 where idsedeamm = idsedecompetenza and   IdProgettoRendiconto >10000001"
        cn.Execute(sql)

        sql = "UPDATE  ChiusuraField" & NomePc & " set Sposta =0 "
        sql = sql & vbCrLf & "where idsedeamm = idsedecompetenza "
        sql = sql & vbCrLf & "and not (HQ =1 and idsedecompetenza > 1 and IdProgettoRendiconto =10000001)"

        cn.Execute(sql)


        ' Runs after the Sposta resets, so for every row administered by a sede above 1 it forces
        ' Sposta = 1 and HQ classification, overriding those resets; Mix is left as it was.
        If CheckHQ.CheckState = CheckState.Checked Then
            sql = "UPDATE  ChiusuraField" & NomePc & " set Sposta =1, HQ =1, Loco=0 where idsedeamm > 1 "
            cn.Execute(sql)
        End If

        ' Blocks on a modal Yes/No prompt, so this method must run on the UI thread; answering No
        ' skips all six deletions.
        If MsgBox("Vuoi cancellare le righe non necessarie?", vbQuestion + vbYesNo) = vbYes Then

            sql = "DELETE FROM ChiusuraField" & NomePc & " WHERE  "
            sql = sql & vbCrLf & "IdSedeCompetenza = IdSedeAmm"
            sql = sql & vbCrLf & "AND IdSedeCompetenza > 1"
            sql = sql & vbCrLf & "AND Loco = 1"
            sql = sql & vbCrLf & "AND LocoPN=1"

            cn.Execute(sql)
            sql = "DELETE FROM ChiusuraField" & NomePc & " WHERE  "
            sql = sql & vbCrLf & "IdSedeAmm = 1"
            sql = sql & vbCrLf & "AND IdSedeCompetenza > 1"
            sql = sql & vbCrLf & "AND HQ = 1"
            sql = sql & vbCrLf & "AND Loco = 0"
            sql = sql & vbCrLf & "AND LocoPN=0"

            cn.Execute(sql)
            sql = "DELETE FROM ChiusuraField" & NomePc & " WHERE  "
            sql = sql & vbCrLf & "IdSedeAmm = 1"
            sql = sql & vbCrLf & "AND IdSedeCompetenza= 1"
            sql = sql & vbCrLf & "AND HQ = 1"

            cn.Execute(sql)

            ' These two deletions remove the same rows whose Sposta was cleared by the earlier
            ' updates with identical conditions.
            sql = "DELETE FROM ChiusuraField" & NomePc & " WHERE eurodepositi=europrelievi"
            cn.Execute(sql)
            sql = "DELETE FROM ChiusuraField" & NomePc & " WHERE idsedeamm = idsedecompetenza and not (HQ =1 and idsedecompetenza > 1 and IdProgettoRendiconto =10000001)"
            cn.Execute(sql)
            sql = "DELETE FROM ChiusuraField" & NomePc & " WHERE IdSedeAmm=1 and HQ = 1"
            cn.Execute(sql)

        End If

        ' Keeps the normal path from falling into the error handler.
        Exit Sub
errHand:
        ' sql still holds the statement that failed, so the log records exactly that text; Resume
        ' Next continues at the following statement.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    Private Sub RidimensionaCheckLoco()
        On Error Resume Next

        ' Read under Resume Next so a failure in these two assignments does not reach the handler
        ' before the query is built.
        Dim c As Integer = PosDgvCF1
        Dim PosStart As Integer = ChiusurPerFineEsRidimensiona.PosStartC_trasf
        On Error GoTo errHand
        sql = "SELECT        "
        sql = sql & vbCrLf & "NT.ID"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.NomeConto"
        sql = sql & vbCrLf & ", Contatti.nomesocietà"
        sql = sql & vbCrLf & ", NT.Badge"
        sql = sql & vbCrLf & ", progetti.TitoloBreve AS PrCompetenza"
        sql = sql & vbCrLf & ", EC.Città AS Comp"
        sql = sql & vbCrLf & ", EA.Città AS SedeAdmin"
        ' Conta counts rows in the same table with equal conto, contatto and rendiconto project,
        ' treating a NULL Badge as matching any badge; a row normally counts itself, but under
        ' standard NULL comparison a NULL IdContatto matches nothing and yields 0.
        sql = sql & vbCrLf & ", (Select Count (ID) FROM ChiusuraField" & NomePc & "  P"
        sql = sql & vbCrLf & "          where "
        sql = sql & vbCrLf & "              Idconto=  NT.idconto"
        sql = sql & vbCrLf & "              AND Idcontatto=  NT.idcontatto"
        sql = sql & vbCrLf & "              AND (Badge=  NT.Badge OR Badge IS NULL)"
        sql = sql & vbCrLf & "              AND idprogettorendiconto=  NT.idprogettorendiconto"
        sql = sql & vbCrLf & ") As Conta"
        sql = sql & vbCrLf & ", NT.Sposta"
        sql = sql & vbCrLf & ", NT.LocoPN"
        sql = sql & vbCrLf & ", NT.HQ"
        sql = sql & vbCrLf & ", NT.Loco"
        sql = sql & vbCrLf & ", NT.Mix"
        sql = sql & vbCrLf & ", valute.Descrizione AS Curr"
        sql = sql & vbCrLf & ", NT.ImportoDepositi- NT.ImportoPrelievi As V_Curr"
        sql = sql & vbCrLf & ", NT.EuroDepositi- NT.EuroPrelievi As V_Euro"
        sql = sql & vbCrLf & ", NT.SaldoEuro "
        sql = sql & vbCrLf & ", NT.IsoValuta"
        sql = sql & vbCrLf & ", NT.DareRendiconto- NT.AvereRendiconto AS V_Report"
        sql = sql & vbCrLf & ", NT.IdProgetto"
        sql = sql & vbCrLf & ", NT.idgruppo"
        sql = sql & vbCrLf & ", NT.IDConto"
        sql = sql & vbCrLf & ", NT.IDContatto"
        sql = sql & vbCrLf & ", NT.IdValuta"
        sql = sql & vbCrLf & ", NT.idprogettorendiconto"
        sql = sql & vbCrLf & ", NT.IdSedeAmm"

        sql = sql & vbCrLf & ", NT.IdSedeCompetenza"

        ' The inner joins drop any row lacking a matching conto, currency, project or sede; only
        ' contatti is a left join, so rows without a contact still appear with an empty company
        ' name.
        sql = sql & vbCrLf & " FROM  ChiusuraField" & NomePc & " AS NT "
        sql = sql & vbCrLf & " INNER JOIN conti ON NT.IDConto = conti.IdConto"
        sql = sql & vbCrLf & " INNER JOIN valute ON NT.IdValuta = valute.Id "

        sql = sql & vbCrLf & " INNER JOIN  progetti ON NT.idprogettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " INNER JOIN elencosedi AS EA ON NT.IdSedeAmm = EA.IdSede "
        sql = sql & vbCrLf & " INNER JOIN elencosedi AS EC ON NT.IdSedeCompetenza = EC.IdSede "
        sql = sql & vbCrLf & " LEFT OUTER JOIN  contatti ON NT.IDContatto = contatti.IdContatto"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " conti.ContoReport "
        sql = sql & vbCrLf & ", conti.NomeConto"
        sql = sql & vbCrLf & ", Contatti.nomesocietà"
        sql = sql & vbCrLf & ", NT.BADGE"
        sql = sql & vbCrLf & ", progetti.TitoloBreve "
        sql = sql & vbCrLf & ", valute.Descrizione"
        sql = sql & vbCrLf & ", EC.Città"
        sql = sql & vbCrLf & ", EA.Città "
        sql = sql & vbCrLf & ", NT.LocoPN"

        Call Apri_Cs()
        Dim Dt2 As New DataTable
        Dim cmd2 As New SqlClient.SqlCommand

        ' Grid column indices below follow the SELECT list order: 9 Sposta, 10 LocoPN, 11 HQ, 12
        ' Loco, 13 Mix, 14 Curr, 15–17 amounts, 18 IsoValuta, 19 V_Report, 20 onward the ids.
        ' Reordering the select list shifts every index used here.
        CaricaDGridView(DataGridCheckF, sql, cmd2)
        Call Cs_close(cs, cmd2)
        With DataGridCheckF
            ' Column 9 is locked here and reopened below; columns 11 and 12 are skipped by these
            ' loops, so Sposta, HQ and Loco end up as the only editable, cyan-highlighted columns.
            For i = 0 To 9
                .Columns(i).ReadOnly = True
            Next i
            For i = 10 To 10
                .Columns(i).ReadOnly = True
            Next i
            For i = 13 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next i

            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
            .Columns(9).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(11).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(12).DefaultCellStyle.BackColor = Color.LightCyan

            .Columns(9).ReadOnly = False
            .Columns(11).ReadOnly = False
            .Columns(12).ReadOnly = False

            .Refresh()
        End With
        ' From here any layout error, such as an index past the last column, is ignored and the
        ' next line runs.
        On Error Resume Next

        DataGridCheckF.Columns(0).Visible = False
        DataGridCheckF.Columns(1).Width = 90
        DataGridCheckF.Columns(2).Width = 180
        DataGridCheckF.Columns(3).Width = 150

        DataGridCheckF.Columns(4).Width = 70
        DataGridCheckF.Columns(5).Width = 180

        DataGridCheckF.Columns(6).Width = 120
        DataGridCheckF.Columns(7).Width = 120
        ' Conta, Sposta, LocoPN, HQ, Loco and Mix are narrow centred columns.
        For i = 8 To 13
            DataGridCheckF.Columns(i).Width = 75
            DataGridCheckF.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Next i
        DataGridCheckF.Columns(14).Width = 70

        For i = 15 To 17
            ' Amounts show two decimals with group separators, e.g. 1234.5 shows as 1,234.50 under
            ' a culture that groups with commas.
            DataGridCheckF.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCheckF.Columns(i).Width = 95
            DataGridCheckF.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i
        ' Column 14 (Curr) ends at width 50 because this assignment comes after the earlier 70.
        DataGridCheckF.Columns(14).Width = 50
        DataGridCheckF.Columns(18).Width = 50


        For i = 19 To 19
            DataGridCheckF.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCheckF.Columns(i).Width = 100
            DataGridCheckF.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i

        ' Hides all id columns, which stay in the grid's data for code that reads them by index.
        For i = 20 To DataGridCheckF.Columns.Count - 1
            DataGridCheckF.Columns(i).Visible = False
        Next i
        ' Restores the previous scroll position and selection: it scrolls to PosStartCF1, clears
        ' the selection on that row and on row 0, then selects row PosDgvCF1; an out-of-range
        ' index is skipped under Resume Next.
        If Not IsNt(PosDgvCF1) Then
            DataGridCheckF.FirstDisplayedScrollingRowIndex = PosStartCF1
            DataGridCheckF.Rows(PosStartCF1).Selected = False
            DataGridCheckF.Rows(0).Selected = False
            DataGridCheckF.Rows(PosDgvCF1).Selected = True
        End If

        Exit Sub
errHand:
        ' Logs the failing query text and resumes, so the grid may be left empty or partly styled.
        SalvaInTxtComando(sql)

        Resume Next
    End Sub


End Class
