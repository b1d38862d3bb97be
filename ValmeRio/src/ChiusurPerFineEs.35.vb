' Works on a per-machine work table, ChiusuraField followed by NomePc, which DataGridCheckF shows
' and whose rows carry the Sposta, HQ and Loco flags. Clicking a flag cell writes the new value
' back with UPDATE statements and keeps HQ and Loco as opposites. It then re-runs three updates
' that clear Sposta on rows that need no move, and refreshes through RidimensionaCheckLoco.
' Button4 checks its inputs, runs the same clearing updates, and passes each row still flagged to
' ChiudiField with an office pair worked out from HQ and CheckHQ. Other handlers export the grid
' to Excel through the clipboard, set or clear every flag from the keyboard, or open other forms
' after storing the current row's identifiers in shared variables.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only clicks on the Sposta, HQ or Loco cells of a data row change the table; header clicks
    ''' and other columns return at once.
    ''' </summary>
    Private Sub DataGridCheckF_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridCheckF.CellMouseClick

        On Error Resume Next
        If DataGridCheckF Is Nothing Then Exit Sub
        If IsNt(DataGridCheckF.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        Dim ColName As String = DataGridCheckF.Columns(e.ColumnIndex).Name
        'Cambia record beta
        Select Case LCase(ColName)
            Case "sposta", "hq", "loco"
            Case Else
                Exit Sub
        End Select

        Dim scelta As Integer
        ' The value from ControllaCheckCell is negated before it is written, so a returned -1 is
        ' stored as 1 and a returned 0 stays 0. The checks for 1 below therefore mean the flag has
        ' just been switched on.
        scelta = ControllaCheckCell(DataGridCheckF, e.ColumnIndex)
        '###########################
        PosStartCF1 = DataGridCheckF.FirstDisplayedScrollingRowIndex
        PosDgvCF1 = DataGridCheckF.CurrentRow.Index
        '###########################
        N_rigaCF = CDbl(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("Id").Value)
        scelta = scelta * (-1)
        Select Case LCase(ColName)
            Case "sposta"
                sql = "update ChiusuraField" & NomePc & " set Sposta = " & scelta
                sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                EseguiSqlComm(sql)

                ' When Sposta is switched on, HQ and Loco are chosen from the offices. For
                ' example, IdSedeAmm 1 with Idsedecompetenza 3 gives HQ 0 and Loco 1. When the two
                ' offices are equal, HQ is flipped from the grid value, which still shows the
                ' state before this click.
                If scelta = 1 Then
                    If Not DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IdSedeAmm").Value = DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("Idsedecompetenza").Value Then
                        If DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IdSedeAmm").Value = 1 And DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("Idsedecompetenza").Value > 1 Then
                            sql = "update ChiusuraField" & NomePc & " set HQ = 0, Loco =1"
                            sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                            EseguiSqlComm(sql)
                        End If
                    Else
                        If DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("HQ").Value = 0 Then
                            sql = "update ChiusuraField" & NomePc & " set HQ = 1, Loco =0"
                            sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                            EseguiSqlComm(sql)
                        Else
                            sql = "update ChiusuraField" & NomePc & " set HQ = 0, Loco =1"
                            sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                            EseguiSqlComm(sql)
                        End If
                    End If
                End If

            ' HQ and Loco are always written as a pair of opposites: HQ 1 sets Loco 0, and any
            ' other value sets Loco 1. The Loco case below mirrors this.
            Case "hq"
                sql = "update ChiusuraField" & NomePc & " set hq = " & scelta
                sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                EseguiSqlComm(sql)
                If scelta = 1 Then
                    sql = "update ChiusuraField" & NomePc & " set  Loco =0"
                    sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                    EseguiSqlComm(sql)
                Else
                    sql = "update ChiusuraField" & NomePc & " set  Loco =1"
                    sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                    EseguiSqlComm(sql)
                End If
            Case "loco"
                sql = "update ChiusuraField" & NomePc & " set Loco = " & scelta
                sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                EseguiSqlComm(sql)
                If scelta = 1 Then
                    sql = "update ChiusuraField" & NomePc & " set  HQ =0"
                    sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                    EseguiSqlComm(sql)
                Else
                    sql = "update ChiusuraField" & NomePc & " set  HQ =1"
                    sql = sql & vbCrLf & "  where Id = " & N_rigaCF
                    EseguiSqlComm(sql)
                End If
        End Select

        ' These clearing updates run after every click, so a Sposta just set can be reset to 0 at
        ' once. It is cleared on rows whose euro deposits equal their euro withdrawals, and on
        ' rows whose two offices match, unless HQ is 1 with a competence office above 1 on project
        ' 10000001. It is also cleared on rows of administrative office 1 that are already HQ.
        sql = "Update ChiusuraField" & NomePc & " set Sposta =0 where eurodepositi=europrelievi"
        cn.Execute(sql)
        sql = "UPDATE  ChiusuraField" & NomePc & " set Sposta =0 where idsedeamm = idsedecompetenza and not (HQ =1 and idsedecompetenza > 1 and IdProgettoRendiconto =10000001)"
        cn.Execute(sql)
        sql = "UPDATE  ChiusuraField" & NomePc & " set Sposta=0 where IdSedeAmm=1 and HQ = 1"
        cn.Execute(sql)
        ' Reloads the grid so it shows the flags as rewritten by the updates above.
        RidimensionaCheckLoco()
    End Sub


    ''' <summary>
    ''' Copies the whole grid into the ExpForm workbook through the clipboard, so any clipboard
    ''' content is replaced. SelectAll must come before GetClipboardContent, which copies only
    ''' selected cells.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If DataGridCheckF Is Nothing Then Exit Sub
        Dim X As String
        X = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(X)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        'ClipBoard
        DataGridCheckF.SelectAll()
        Clipboard.SetDataObject(DataGridCheckF.GetClipboardContent())
        'Incolloa
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        ' Column A of the pasted sheet is deleted and the rest shift left before the workbook is
        ' saved as GirocontiCheckField.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        X = "GirocontiCheckField"
        SalvaXls(X)
    End Sub

    ''' <summary>
    ''' Inputs are checked in order: account, then project or office (stopping only when both are
    ''' missing), then description, then the two dates. The first failure focuses its control and
    ''' stops.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        If IsNt(C_ContoF) Then
            DcProgettoL.Focus()
            Exit Sub
        End If
        If IsNt(C_Progetto) And IsNt(C_Sede) Then
            DcProgettoL.Focus()
            MsgBox(S_SelProj)
            Exit Sub
        End If
        If IsNt(DescrizioneCF.Text) Then
            DescrizioneCF.Focus()
            Exit Sub
        End If
        If IsNt(DataTransazione.Text) Then
            DataTransazione.Focus()
            Errore = True
            Exit Sub
        End If
        If Not IsDate(DataTransazione.Text) Then
            DataTransazione.Focus()
            Errore = True
            MsgBox(S_WrongDate)
            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If
        Dim D_Inizio As Date = DataTransazione.Text
        Dim D_Fine As Date = DataFine.Text
        Dim inizio_mese As Double = 0
        Dim Fine_mese As Double = 0
        ' The date range must pass ControllaDate, or nothing is posted.
        If Not ControllaDate(D_Inizio, D_Fine, inizio_mese, Fine_mese) Then
            Errore = True
            DataFine.Focus()
            Exit Sub
        End If

        InizioCf = 0
        ' The same clearing updates as in the cell click run here before confirmation, so they
        ' apply even if the user answers No.
        sql = "Update ChiusuraField" & NomePc & " set Sposta =0 where eurodepositi=europrelievi"
        cn.Execute(sql)
        sql = "UPDATE  ChiusuraField" & NomePc & " set Sposta =0 where idsedeamm = idsedecompetenza and not (HQ =1 and idsedecompetenza > 1 and IdProgettoRendiconto =10000001)"
        cn.Execute(sql)
        sql = "UPDATE  ChiusuraField" & NomePc & " set Sposta=0 where IdSedeAmm=1 and HQ = 1"
        cn.Execute(sql)

        If MsgBox(S_Sicuro, (vbQuestion + vbYesNo)) = vbNo Then Exit Sub

        ProgressBar1.Visible = True

        'Aggiorna field di controllo
        sql = "select * from ChiusuraField" & NomePc & " where not sposta = 0"
        ' A keyset cursor is used so RecordCount is known after MoveLast and rows can be deleted
        ' in place while looping.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True
            P_CCG = 0 : PP_CCG = 0
            rrcd0.MoveLast()
            ' Progress step per record: with a Maximum of 100 and 400 flagged rows, each row adds
            ' 0.25.
            P_CCG = ProgressBar1.Maximum / (rrcd0.RecordCount)
            rrcd0.MoveFirst()
        End If
        nr_recordCF = 0
        InizioCf = 0
        Do While Not rrcd0.EOF ' sposta tutto a sbagliati
            On Error Resume Next
            Err.Clear()
            ' Amounts are withdrawals minus deposits. For example, importoprelievi 150 and
            ' importodepositi 100 give ImportoCF 50, and the same applies to the euro and report
            ' amounts.
            ImportoCF = CDbl(rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value)
            EuroCF = CDbl(rrcd0.Fields("Europrelievi").Value - rrcd0.Fields("Eurodepositi").Value)
            ImpReportCF = CDbl(rrcd0.Fields("AvereRendiconto").Value - rrcd0.Fields("Darerendiconto").Value)
            ' IdSedeCFF is the target competence office and IdSedeCFF2 the target administrative
            ' office, both starting from the row's competence office. HQ rows send the
            ' administrative side to 1. When CheckHQ is ticked, every row does, and rows of
            ' project 10000001 also get competence office 1.
            Dim IdSedeCFF As Double = CDbl(rrcd0.Fields("IdSedeCompetenza").Value), IdSedeCFF2 As Double = CDbl(rrcd0.Fields("IdSedeCompetenza").Value)
            Dim Hq As Boolean = CBool(rrcd0.Fields("HQ").Value)
            If Hq Then IdSedeCFF2 = 1
            If CheckHQ.CheckState = CheckState.Checked Then
                IdSedeCFF2 = 1
                If rrcd0.Fields("IdProgettoRendiconto").Value = 10000001 Then IdSedeCFF = 1
            End If
            Dim IDVaCF As Double = CDbl(rrcd0.Fields("IdValuta").Value)
            ' ChiudiField is called only when the target pair differs from the row's current pair.
            ' For example, amm 3 and comp 3 with HQ set gives a target admin of 1, which differs
            ' from 3, so the row is posted. Amm 3 and comp 3 without HQ, with CheckHQ unticked, is
            ' skipped.
            If Not IdSedeCFF2 = rrcd0.Fields("IdSedeAMM").Value Or Not IdSedeCFF = rrcd0.Fields("IdSedeCompetenza").Value Then
                Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' InizioCf and FineCf are passed in and shown in the message after the loop.
                ' InizioCf is reset to 0 before the loop starts.
                ChiudiField(IdSedeCFF, IdSedeCFF2, IDVaCF, ImportoCF, EuroCF, ImpReportCF, 0, DataFine.Text, DataTransazione.Text, DescrizioneCF.Text, Me.Name, nr_recordCF, CBool(CheckCf.CheckState), InizioCf, FineCf)
                NrRegCheckF.Text = nr_recordCF
            End If
            'UpDate della progress Bar
            If PP_CCG + P_CCG < ProgressBar1.Maximum Then
                PP_CCG += P_CCG
            Else
                PP_CCG = 0
            End If
            ProgressBar1.Value = CInt(PP_CCG)
            ' Each row handled without error is deleted from the work table, so a second run does
            ' not post it again.
            If Err.Number = 0 Then rrcd0.Delete()
            rrcd0.MoveNext()
        Loop
        MsgBox("Numeri di registrazione da " & CStr(InizioCf) & " a " & CStr(FineCf))

        ProgressBar1.Visible = False
        rrcd0.Close()
        ProgressBar1.Visible = False
        ' Reloads the work table into the grid, so rows removed in the loop disappear from view.
        CaricaCheckField()

        RidimensionaCheckLoco()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Ticking CheckHQ marks every project 10000001 row where either office is not 1 as HQ, not
    ''' Loco, and to be moved. Unticking changes nothing in the table.
    ''' </summary>
    Private Sub CheckHQ_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckHQ.CheckedChanged
        On Error Resume Next

        If CheckHQ.CheckState = CheckState.Checked Then
            sql = "update ChiusuraField" & NomePc & " set  HQ =1, Loco =0"
            sql = sql & vbCrLf & "  where (NOT idsedecompetenza =1 or not idsedeamm = 1) and idprogettorendiconto = 10000001"
            EseguiSqlComm(sql)
            sql = "update ChiusuraField" & NomePc & " set  Sposta =1"
            sql = sql & vbCrLf & "  where (NOT idsedecompetenza =1 or not idsedeamm = 1) and idprogettorendiconto = 10000001"
            EseguiSqlComm(sql)
            RidimensionaCheckLoco()
        End If
    End Sub

    Private Sub DataGridCheckF_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridCheckF.KeyUp
        On Error Resume Next
        If DataGridCheckF Is Nothing Then Exit Sub
        If IsNt(DataGridCheckF.Rows.Count) Then Exit Sub
        PosStartCF1 = DataGridCheckF.FirstDisplayedScrollingRowIndex
        PosDgvCF1 = DataGridCheckF.CurrentRow.Index
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If e.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGridCheckF.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridCheckF.Rows
                r.Height = 19
            Next
            Exit Sub
        End If
        On Error Resume Next
        ' And binds tighter than Or, so F3 alone or Ctrl with the open-bracket key shows the help
        ' text.
        If e.Control And e.KeyCode = Keys.OemOpenBrackets Or e.KeyCode = Keys.F3 Then
            MsgBox("<Ctrl> + X - Rimuove le righe del conto e badge" & vbCrLf & "<Ctrl> + Y - Rimuove le righe del conto")
            Exit Sub
        End If
        On Error Resume Next

        ' Ctrl+Z sets Sposta on every row and Ctrl+Y clears it on every row. Neither runs the
        ' clearing updates used after a cell click.
        If e.Control And e.KeyCode = Keys.Z Then
            sql = "update ChiusuraField" & NomePc & " set Sposta = 1  "
            EseguiSqlComm(sql)
            RidimensionaCheckLoco()
        End If
        If e.Control And e.KeyCode = Keys.Y Then
            sql = "update ChiusuraField" & NomePc & " set Sposta = 0  "
            EseguiSqlComm(sql)
            RidimensionaCheckLoco()
        End If
        Exit Sub
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The shared filter ids are cleared first, so a blank cell leaves 0 or an empty badge rather
    ''' than the value from an earlier row.
    ''' </summary>
    Private Sub DataGridCheckF_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridCheckF.DoubleClick
        If DataGridCheckF Is Nothing Then Exit Sub
        If IsNt(DataGridCheckF.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStartCF1 = DataGridCheckF.FirstDisplayedScrollingRowIndex
        PosDgvCF1 = DataGridCheckF.CurrentRow.Index
        Id_conto = 0 : Id_gruppoMastro = 0 : Id_Fornitore = 0 : N_Badge = "" : Id_Progetto = 0
        Id_SedeAmm = 0 : Id_SedeCompetenza = 0 : Id_Valuta = 0
        If Not IsNt(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IdSedeAmm").Value) Then
            Id_SedeAmm = CDbl(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IdSedeAmm").Value)
        End If
        If Not IsNt(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IdSedeCompetenza").Value) Then
            Id_SedeCompetenza = CDbl(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IdSedeCompetenza").Value)
        End If
        If Not IsNt(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IdValuta").Value) Then
            Id_Valuta = CDbl(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IdValuta").Value)
        End If
        If Not IsNt(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IDgruppo").Value) Then
            Id_gruppoMastro = CDbl(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("idgruppo").Value)
        End If
        If Not IsNt(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IDContatto").Value) Then
            Id_Fornitore = CDbl(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("IDContatto").Value)
        End If
        If Not IsNt(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("Badge").Value) Then
            N_Badge = CStr(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("Badge").Value)
        End If
        If Not IsNt(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("idprogettorendiconto").Value) Then
            Id_Progetto = CDbl(DataGridCheckF.Rows(DataGridCheckF.CurrentRow.Index).Cells("idprogettorendiconto").Value)
        End If
        ' The movements filter form gets this form's date range and fixed checkbox states before
        ' it is loaded, and this form is then hidden.
        Cursor = Cursors.Help
        My.Forms.MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        My.Forms.MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        My.Forms.MovimentiFiltri_Pd.Check13.CheckState = CheckState.Checked
        My.Forms.MovimentiFiltri_Pd.Check10.CheckState = CheckState.Checked
        My.Forms.MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        My.Forms.MovimentiFiltri_Pd.Check1.CheckState = CheckState.Unchecked
        LoadForm("MovimentiFiltri_Pd", True)
        Hide()
        ' The shared ids are cleared again once LoadForm returns, so they hold the row's values
        ' only during that call.
        Id_conto = 0 : Id_gruppoMastro = 0 : Id_Fornitore = 0 : N_Badge = "" : Id_Progetto = 0
        Id_SedeAmm = 0 : Id_SedeCompetenza = 0 : Id_Valuta = 0
        Cursor = Cursors.Default
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the DiffCambiInfoEuroImportaCsv form and hides this one, with the wait cursor shown
    ''' meanwhile.
    ''' </summary>
    Private Sub Command73_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command73.Click
        Cursor = Cursors.WaitCursor
        LoadForm("DiffCambiInfoEuroImportaCsv", True)
        Hide()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same pattern as Command73, for the cambiUicImportaCsv form.
    ''' </summary>
    Private Sub Command74_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command74.Click
        Cursor = Cursors.WaitCursor
        LoadForm("cambiUicImportaCsv", True)
        Hide()
        Cursor = Cursors.Default
    End Sub
End Class
