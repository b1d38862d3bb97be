' Rebuilds a working table, named by NomeTabella, from the partitadoppia rows of the year in
' DataFine, keeping account groups whose currency or euro total is zero or within one unit, and
' lets the user flag its rows through the Sel column. DGACaricaChiusure fills the table and
' DGACalcolaTotali sums the euro amount of flagged rows; the buttons, the check box and the
' account combo call them, together with DGARidimensiona, after each change. DGACheck4 selects the
' mode and must hold the same value in both methods, because the SQL built for the table and for
' the total depends on it. Two handlers copy a grid to Excel through the clipboard and save the
' workbook under a name built from the project and site text.
Imports ADODB
Imports DataGridViewAutoFilter.DataGridViewAutoFilterColumnHeaderCell
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Partial Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keyboard commands for the grid. F12 resets row heights, Ctrl+[ or F3 shows help, Ctrl+A and
    ''' Ctrl+B clear or set Sel, and Ctrl+X and Ctrl+Z clear or set every row after a confirmation.
    ''' Each change to the table is followed by a new total and a DGARidimensiona call.
    ''' </summary>
    Private Sub DGADataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DGADataGrid1.KeyUp
        ' With errors resumed, a grid that has no current row does not abort the handler. PosDgv1
        ' keeps its previous value at this point.
        On Error Resume Next
        If DGADataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex()
        PosDgv1 = DGADataGrid1.CurrentRow.Index

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' Setting both the template and each existing row keeps rows added later at the same
            ' 19-pixel height.
            DGADataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DGADataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If
        On Error Resume Next
        ' The handler stops when IsNt holds for the row count, so the commands below never run
        ' against an empty grid.
        If IsNt(DGADataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex()
        ' PosDgv1 is reset to 0 first. If CurrentRow is Nothing, the next line fails silently and
        ' the position stays at 0 instead of a stale index.
        PosDgv1 = 0
        PosDgv1 = DGADataGrid1.CurrentRow.Index

        ' In Visual Basic, = binds tighter than And. This tests Control together with the bracket
        ' key, or F3 alone.
        If (eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets) Or eventArgs.KeyCode = Keys.F3 Then
            MsgBox("<Ctrl> + A - Togli il conto" & vbCrLf & "<Ctrl> + B - Aggiungi il conto" & vbCrLf & S_InfoCtrlX_UnSelectAll() & vbCrLf & S_InfoCtrlZ_SelectAll() & vbCrLf)
            Exit Sub
        End If

        If eventArgs.Control And eventArgs.KeyCode = Keys.A Then
            N_riga = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idtransazione").Value
            ' The update is keyed on idConto, not on the row. Every row of the current row's
            ' account is unflagged, so two grouping rows sharing one account change together.
            sql = "update " & NomeTabella & " set Sel = 0 where idConto = " & DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idconto").Value
            EseguiSqlComm(sql)
            DGACalcolaTotali()
            DGARidimensiona()
        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.B Then
            N_riga = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idtransazione").Value
            sql = "update " & NomeTabella & " set Sel = 1 where idConto = " & DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idconto").Value
            EseguiSqlComm(sql)
            DGACalcolaTotali()
            DGARidimensiona()
        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            ' Answering No leaves every Sel value unchanged and skips the recalculation.
            If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            sql = "update " & NomeTabella & " set Sel = 0 "
            EseguiSqlComm(sql)
            DGACalcolaTotali()
            DGARidimensiona()
        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            sql = "update " & NomeTabella & " set Sel = 1 "
            EseguiSqlComm(sql)
            DGACalcolaTotali()
            DGARidimensiona()
        End If
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub DGADescrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DGADescrizione.KeyPress
        ' Enter (13) and Tab (9) are marked handled so that no character is inserted, and focus
        ' moves to DGACommand3.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            DGACommand3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Sums Euro over rows with Sel = 1, restricted to Curr = 0 when DGACheck4 is checked and to
    ''' Curr &lt;&gt; 0 otherwise. Example: flagged rows with Euro 0.40 and -0.10 plus an unflagged
    ''' row with 0.70 give 0.30.
    ''' </summary>
    Private Sub DGACalcolaTotali()
        On Error Resume Next
        Dim CNRs As Recordset = New Recordset
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(Euro ) As Saldo"
        sql = sql & vbCrLf & " from " & NomeTabella
        If DGACheck4.Checked = True Then
            sql = sql & " Where  " & NomeTabella & ".Curr  =0 "
        Else
            sql = sql & " Where  NOT " & NomeTabella & ".Curr  =0 "
        End If
        sql = sql & " AND " & NomeTabella & ".Sel = 1 "
        ' The label is set to zero before the query, so a failed query or a table with no matching
        ' rows still shows 0.00.
        DGAsaldoProgetti.Text = FormatNumber(0, 2)
        With CNRs
            On Error GoTo errore
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End With
        If CNRs.EOF = False Then
            Dim OCampo As Double
            ' SUM over no rows returns NULL. In that case OCampo keeps its default of 0.
            If Not IsDBNull(CNRs.Fields("saldo").Value) Then OCampo = CNRs.Fields("saldo").Value
            DGAsaldoProgetti.Text = FormatNumber(OCampo)
        End If
        CNRs.Close()
        CNRs = Nothing
        Cursor = Cursors.Default
        Exit Sub
' Shows the error, stores the failing SQL through SalvaInTxtComando, and closes the recordset only
' if it was actually opened.
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        If Not CNRs Is Nothing AndAlso CNRs.State = ObjectStateEnum.adStateOpen Then CNRs.Close()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds the working table. It needs a valid date in DataFine and a value in C_Sede, and it
    ''' asks for confirmation before discarding the current flags.
    ''' </summary>
    Private Sub DGACaricaChiusure()

        If IsNt(DataFine.Text) OrElse Not IsDate(DataFine.Text) Then Exit Sub

        If IsNt(C_Sede) Then Exit Sub
        Cursor = Cursors.Default

        If MsgBox(S_Ricalcolo(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
        Cursor = Cursors.AppStarting

        On Error Resume Next
        ' The drop runs under Resume Next, so a missing table on the first run does not stop the
        ' rebuild.
        sql = "drop TABLE [" & NomeTabella & "] "
        EseguiSqlComm(sql)

        sql = "Create TABLE [" & NomeTabella & "]"
        sql = sql & Chr(13) & " ("
        sql = sql & Chr(13) & " Id int NOT NULL IDENTITY (1, 1)"
        sql = sql & Chr(13) & " , idgruppo Int NULL"
        sql = sql & Chr(13) & " , IDConto Int NULL"
        sql = sql & Chr(13) & " , IDContatto Int NULL"
        sql = sql & Chr(13) & " , Badge Nvarchar(25) NULL"
        sql = sql & Chr(13) & " , idprogettorendiconto Int NULL"
        sql = sql & Chr(13) & " , IdSedeCompetenza INT Null"
        sql = sql & Chr(13) & " , IdSedeAmm Int NULL"
        sql = sql & Chr(13) & " , IdValuta Int NULL"
        sql = sql & Chr(13) & " , Curr Decimal (18,2) NULL "
        sql = sql & Chr(13) & " , Euro Decimal (18,2) NULL "
        sql = sql & Chr(13) & " , Saldo Decimal (18,2) NULL "
        sql = sql & Chr(13) & " , SaldoBadge Decimal (18,2) NULL "
        ' The column defaults to 0, but the insert below writes 1. Every rebuilt row therefore
        ' starts flagged.
        sql = sql & Chr(13) & " , Sel Bit Not NULL default '0'"
        sql = sql & Chr(13) & " ) "
        EseguiSqlComm(sql)

        sql = " INSERT INTO " & NomeTabella & "("
        sql = sql & Chr(13) & "    idgruppo"
        sql = sql & Chr(13) & " , IDConto"
        sql = sql & Chr(13) & " , IDContatto"
        sql = sql & Chr(13) & " , Badge"
        sql = sql & Chr(13) & " , idprogettorendiconto"
        sql = sql & Chr(13) & " , IdSedeCompetenza"
        sql = sql & Chr(13) & " , IdSedeAmm"
        sql = sql & Chr(13) & " , IdValuta"
        sql = sql & Chr(13) & " , Curr"
        sql = sql & Chr(13) & " , Euro"
        sql = sql & Chr(13) & " , Saldo"
        sql = sql & Chr(13) & " , SaldoBadge"
        sql = sql & Chr(13) & " , Sel"
        sql = sql & Chr(13) & ")"
        sql = sql & Chr(13) & " SELECT"
        sql = sql & Chr(13) & "  idgruppo"
        sql = sql & Chr(13) & " , IDConto"
        sql = sql & Chr(13) & " , IDContatto"
        sql = sql & Chr(13) & " , Badge"
        sql = sql & Chr(13) & " , idprogettorendiconto"
        sql = sql & Chr(13) & " , IdSedeCompetenza"
        sql = sql & Chr(13) & " , IdSedeAmm"
        sql = sql & Chr(13) & " , IdValuta"
        sql = sql & Chr(13) & " , Sum(ImportoDepositi - ImportoPrelievi) AS Curr"
        sql = sql & Chr(13) & " , Sum(EuroDepositi - EuroPrelievi) AS Euro"
        sql = sql & Chr(13) & " , 0 as saldo "
        sql = sql & Chr(13) & " , 0 as saldoBadge "
        sql = sql & Chr(13) & " ,1"
        sql = sql & Chr(13) & " FROM  partitadoppia"
        ' Only accounts whose conti.idMastro is 2 or 3 are read, and only transactions in the
        ' calendar year of DataFine.
        sql = sql & Chr(13) & " Where exists(select IdMastro from conti where conti.idconto = partitadoppia.idconto and conti.idMastro between 2 and 3)"
        sql = sql & vbCrLf & " AND (  Year(DataTransazione) = " & Year(DataFine.Text) & ") "
        If IsNt(C_Sede) = False Then sql = sql & vbCrLf & " and  idsedecompetenza = " & C_Sede
        If IsNt(C_Progetto) = False Then sql = sql & vbCrLf & " and  idprogettorendiconto = " & C_Progetto
        If IsNt(C_Valuta) = False Then sql = sql & vbCrLf & " and  idValuta = " & C_Valuta
        ' One row is produced per combination of these eight columns. The later updates match on
        ' the same columns to find each row's balance.
        sql = sql & Chr(13) & " GROUP BY idgruppo, IDConto, IDContatto, Badge, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta"
        ' Checked mode keeps groups whose currency total is exactly 0 but whose euro total is not.
        If DGACheck4.Checked = True Then
            sql = sql & Chr(13) & " HAVING (SUM(ImportoDepositi - ImportoPrelievi) =0) And (Not (SUM(EuroDepositi - EuroPrelievi) = 0)) "
        Else
            ' AND binds tighter than OR, so a group passes if either total is nonzero and within
            ' -1 to 1. Example: Curr 0.50 with Euro 3.20 passes on the first test, and Curr 5 with
            ' Euro 0.80 passes on the second.
            sql = sql & Chr(13) & " HAVING (SUM(ImportoDepositi - ImportoPrelievi) BETWEEN - 1 And 1) And (Not (SUM(ImportoDepositi - ImportoPrelievi) = 0)) "
            sql = sql & Chr(13) & " Or              (SUM(EuroDepositi - EuroPrelievi) BETWEEN - 1 And 1) And (Not (SUM(EuroDepositi - EuroPrelievi) = 0)) "
        End If
        ' From here on, errors jump to errore. It reports the error, logs the SQL and resumes with
        ' the next statement, so later updates still run.
        On Error GoTo errore
        cn.Execute(sql)

        ' Fills Saldo for rows without a badge with the year's euro total for the matching key,
        ' read from partitadoppia.
        sql = " UPDATE " & NomeTabella & " SET Saldo ="
        sql = sql & Chr(13) & " (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & Chr(13) & "      FROM           partitadoppia AS P"
        sql = sql & Chr(13) & "       WHERE     (  Year(DataTransazione) = " & Year(DataFine.Text) & ") "
        sql = sql & Chr(13) & "      AND (idgruppo = " & NomeTabella & ".idgruppo) "
        sql = sql & Chr(13) & "      AND (IDConto = " & NomeTabella & ".IDConto) "
        sql = sql & Chr(13) & "      AND (IDContatto = " & NomeTabella & ".IDContatto)"
        sql = sql & Chr(13) & "      AND (IDSedeCompetenza = " & NomeTabella & ".IDSedeCompetenza) "
        sql = sql & Chr(13) & "      AND (IdSedeAmm = " & NomeTabella & ".IdSedeAmm) "
        sql = sql & Chr(13) & "      AND (IdValuta = " & NomeTabella & ".IdValuta) "
        sql = sql & Chr(13) & "      AND (Badge Is Null)"
        ' These optional filters refer to the outer table's columns. They decide whether a row
        ' receives a value, not which transactions are summed.
        If IsNt(C_Sede) = False Then sql = sql & Chr(13) & " and  " & NomeTabella & ".idsedecompetenza = " & C_Sede
        If IsNt(C_Progetto) = False Then sql = sql & Chr(13) & " and " & NomeTabella & ".idprogettorendiconto = " & C_Progetto
        If IsNt(C_Valuta) = False Then sql = sql & Chr(13) & " and " & NomeTabella & ".idValuta = " & C_Valuta

        sql = sql & Chr(13) & "      )  "
        sql = sql & Chr(13) & "     WHERE  (Badge Is Null)"
        cn.Execute(sql)


        ' Same calculation for rows that have a badge, matched on the Badge value as well. The
        ' result goes to SaldoBadge.
        sql = " UPDATE " & NomeTabella & " SET SaldoBadge ="
        sql = sql & Chr(13) & "  (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & Chr(13) & "      FROM           partitadoppia AS P"
        sql = sql & Chr(13) & "       WHERE      ( Year(DataTransazione) = " & Year(DataFine.Text) & ") "
        sql = sql & Chr(13) & "      AND (idgruppo = " & NomeTabella & ".idgruppo) "
        sql = sql & Chr(13) & "      AND (IDConto = " & NomeTabella & ".IDConto) "
        sql = sql & Chr(13) & "      AND (IDContatto = " & NomeTabella & ".IDContatto)"
        sql = sql & Chr(13) & "      AND (IDSedeCompetenza = " & NomeTabella & ".IDSedeCompetenza) "
        sql = sql & Chr(13) & "      AND (IdSedeAmm = " & NomeTabella & ".IdSedeAmm) "
        sql = sql & Chr(13) & "      AND (IdValuta = " & NomeTabella & ".IdValuta) "
        sql = sql & Chr(13) & "      AND (Badge = " & NomeTabella & ".Badge)"
        If IsNt(C_Sede) = False Then sql = sql & Chr(13) & " and " & NomeTabella & ".idsedecompetenza = " & C_Sede
        If IsNt(C_Progetto) = False Then sql = sql & Chr(13) & " and " & NomeTabella & ".idprogettorendiconto = " & C_Progetto
        If IsNt(C_Valuta) = False Then sql = sql & Chr(13) & " and " & NomeTabella & ".idValuta = " & C_Valuta

        sql = sql & Chr(13) & "      )  "
        sql = sql & Chr(13) & "     WHERE NOT  (Badge Is Null)"
        cn.Execute(sql)

        ' A subquery with no matching transactions yields NULL. These two updates turn those NULLs
        ' into 0 before the comparison below.
        sql = " UPDATE " & NomeTabella & " SET Saldo = 0 where  saldo IS NULL"
        cn.Execute(sql)

        sql = " UPDATE " & NomeTabella & " SET SaldoBadge = 0 where  SaldoBadge IS NULL"
        cn.Execute(sql)

        ' Badge rows end the badge update with Saldo at 0. This copies their SaldoBadge into
        ' Saldo, so Saldo carries a balance for both kinds of row.
        sql = " UPDATE " & NomeTabella & " SET Saldo = saldoBadge where (saldo =0 ) and not (SaldoBadge =0 )"
        cn.Execute(sql)

        Cursor = Cursors.Default
        ' Removes rows where both the currency and the euro totals are zero.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (Curr =0)"
        sql = sql & vbCrLf & " and  (Euro =0)"
        EseguiSqlComm(sql)
        DGARidimensiona()
        Cursor = Cursors.Default
        Exit Sub
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Cursor = Cursors.Default
        Resume Next
    End Sub

    ''' <summary>
    ''' Changing the mode asks to rebuild the table. The total is recalculated with the new Curr
    ''' filter even when the rebuild is declined.
    ''' </summary>
    Private Sub DGACheck4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACheck4.CheckedChanged
        DGACaricaChiusure()
        DGARidimensiona()
        DGACalcolaTotali()
    End Sub
    Private Sub DGADCBItem_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGADCBItem.SelectionChangeCommitted

        If DGADCBItem.SelectedValue Is Nothing Then Exit Sub
        ' The chosen account is kept in CP_Conto, and focus moves to the description box.
        CP_Conto = DGADCBItem.SelectedValue

        DGADCBItem.Text = DGADCBItem.GetItemText(DGADCBItem.SelectedItem)
        DGADescrizione.Focus()

    End Sub
    Private Sub DGADCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGADCBItem.Enter
        If Not IsNt(CP_Conto) Then
            ' On entry the box shows the stored account's name, looked up in conti by
            ' CaricaValore. The text is then fully selected so that typing replaces it.
            DGADCBItem.Text = CaricaValore("conti", "NomeConto", "idconto", CP_Conto)
        Else
            DGADCBItem.Text = ""
        End If

        DGADCBItem.Select(0, Len(DGADCBItem.Text))

    End Sub

    Private Sub DGADCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DGADCBItem.KeyPress
        ' Enter or Tab moves to the description only once an account has been chosen.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(CP_Conto) Then DGADescrizione.Focus()
        End If
    End Sub
    Private Sub DGADCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGADCBItem.KeyUp
        ' Delete without Shift clears the account by setting CP_Conto to 0, then offers to rebuild
        ' and recalculates.
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            CP_Conto = 0
            DGACaricaChiusure()
            DGACalcolaTotali()
            DGARidimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Copies the whole grid through the clipboard into the ExpForm sheet at A1, fits rows and
    ''' columns, and deletes the first column. It then saves under "Arrotondamenti", extended with
    ''' the project and site text and passed through fmtSinNuInter.
    ''' </summary>
    Private Sub DGACommand8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand8.Click
        If DGADataGrid1 Is Nothing Then Exit Sub
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DGADataGrid1.SelectAll()
        Clipboard.SetDataObject(DGADataGrid1.GetClipboardContent)
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()

        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        Dim nf As String
        nf = "Arrotondamenti"
        If Not IsNt(DcProgettoL.Text) Then nf = fmtSinNuInter(nf & "_" & DcProgettoL.Text)
        If Not IsNt(DCSede.Text) Then nf = fmtSinNuInter(nf & "_" & DCSede.Text)
        SalvaXls(nf)
    End Sub

    Private Sub DGAButton1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGAButton1.Click
        DGACaricaChiusure()
        DGARidimensiona()
        DGACalcolaTotali()
    End Sub

    ''' <summary>
    ''' Same export sequence as DGACommand8, but it copies DataGrid1 and bases the file name on
    ''' "Diff_Cambi".
    ''' </summary>
    Private Sub DCButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCButton2.Click
        If DGADataGrid1 Is Nothing Then Exit Sub
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        Dim nf As String
        nf = "Diff_Cambi"
        If Not IsNt(DcProgettoL.Text) Then nf = fmtSinNuInter(nf & "_" & DcProgettoL.Text)
        If Not IsNt(DCSede.Text) Then nf = fmtSinNuInter(nf & "_" & DCSede.Text)
        SalvaXls(nf)
    End Sub
End Class
