' Keeps a project's schedule of report dates in the datereport table, one row per period, holding
' the project Id, the period number, the date and the kind, either Report or Revision.
' CaricaDateInterim and ContaDateInterim fill the Report series up to period 12, stepping by the
' number of months in Report.Text and capping the series once at the IdDateProroga date, and a
' single Revision row can also be appended. A double-click on DataGrid3 loads a row into Data0,
' C_IdData and C_Periodo for editing, and CaricaDateInterim then saves it through Salvadata
' instead of inserting. The methods share the rrcd1 recordset, each opening and closing it within
' one call, and most paths end by calling RidimensionaDateInterim.
Imports ADODB
Partial Friend Class Project
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Index of the first visible grid row, captured by the DataGrid3 handlers before they act.
    ''' </summary>
    Private PosStart3 As Double
    ''' <summary>
    ''' Index of the grid row that was current when a DataGrid3 handler ran.
    ''' </summary>
    Private PosDgv3 As Double
    ''' <summary>
    ''' Inserts new rows when no existing row is selected (C_IdData is empty), and otherwise saves
    ''' the selected row and tops up the Report series. It exits silently unless a project, a valid
    ''' date in Data0 and an interval in Report.Text are all present.
    ''' </summary>
    Private Sub CaricaDateInterim()
        If IsNt(Id_Progetto) Then Exit Sub
        If IsNt(Data0.Text) Then Exit Sub
        If Not IsDate(Data0.Text) Then Exit Sub
        If IsNt(Report.Text) Then Exit Sub
        If IsNt(C_IdData) Then
            sql = "SELECT "
            sql = sql & vbCrLf & " *"
            sql = sql & vbCrLf & " FROM datereport"
            sql = sql & vbCrLf & " WHERE "
            ' CheckBox2 chooses the mode: unchecked builds the Report series, checked adds one
            ' Revision row, and the query only counts rows of that kind.
            If Not CheckBox2.Checked Then
                sql = sql & vbCrLf & " KindOfReport ='Report' "
            Else
                sql = sql & vbCrLf & " KindOfReport ='Revision' "
            End If
            sql = sql & vbCrLf & " And  ID =  " & Id_Progetto
            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not CheckBox2.Checked Then
                    ' No Report rows yet, so the full series of periods 1 to 12 is built starting
                    ' at Data0.
                    If .EOF Then
                        If Not IsDate(IdDateProroga.Text) Then
                            .Close()
                            Exit Sub
                        End If
                        Dim D As Date
                        Dim Flag As Boolean = False
                        ' Data0 and IdDateProroga are checked as dates above, as errore1 is not set
                        ' yet here.
                        D = Data0.Text
                        If D > IdDateProroga.Text Then
                            D = IdDateProroga.Text
                            Flag = True
                        End If
                        ' Example with Data0 = 15 Jan, Report.Text = 3 and IdDateProroga = 1 Aug:
                        ' periods 1 to 3 get 15 Jan, 15 Apr and 15 Jul, period 4 gets 1 Aug
                        ' instead of 15 Oct, and period 5 gets 1 Nov.
                        For c As Integer = 1 To 12
                            On Error GoTo errore1
                            .AddNew()
                            .Fields("Id").Value = Id_Progetto
                            .Fields("periodo").Value = c
                            .Fields("IdData").Value = D
                            .Fields("KindOfReport").Value = "Report"
                            .Update()
                            D = DateAdd(DateInterval.Month, CDbl(Report.Text), D)
                            ' Flag makes the cap apply only once, so dates after the capped one
                            ' keep stepping forward from IdDateProroga.
                            If D >= IdDateProroga.Text And Flag = False Then
                                D = IdDateProroga.Text
                                Flag = True
                            End If
                        Next c
                    Else
                        ' Moves to the last row so that its IdData seeds the continuation and
                        ' RecordCount covers the whole set.
                        .MoveLast()
                        ' With more than 12 rows the loop below runs zero times, so nothing is
                        ' added.
                        If Not .RecordCount = 12 Then
                            If Not IsDate(IdDateProroga.Text) Then
                                .Close()
                                Exit Sub
                            End If
                            Dim B As Integer
                            Dim D As Date
                            Dim Flag As Boolean = False
                            ' The series continues one interval after the last row's date, and
                            ' uses >= as the first branch does.
                            D = .Fields("IdData").Value
                            D = DateAdd(DateInterval.Month, CDbl(Report.Text), D)
                            If D >= IdDateProroga.Text And Flag = False Then
                                D = IdDateProroga.Text
                                Flag = True
                            End If
                            For B = (.RecordCount + 1) To 12
                                On Error GoTo errore1
                                .AddNew()
                                .Fields("Id").Value = Id_Progetto
                                .Fields("periodo").Value = B
                                .Fields("IdData").Value = D
                                .Fields("KindOfReport").Value = "Report"
                                .Update()
                                D = DateAdd(DateInterval.Month, CDbl(Report.Text), D)
                                If D >= IdDateProroga.Text And Flag = False Then
                                    D = IdDateProroga.Text
                                    Flag = True
                                End If
                            Next B
                        End If
                    End If
                Else
                    ' A Revision takes the next free period number among Revision rows, 1 when
                    ' none exist, and is dated at Data0.
                    Dim B As Integer
                    If .EOF Then
                        B = 1
                    Else
                        .MoveLast()
                        B = .RecordCount + 1
                    End If
                    Dim Dd As Date
                    Dd = Data0.Text
                    On Error GoTo errore1
                    .AddNew()
                    .Fields("Id").Value = Id_Progetto
                    .Fields("periodo").Value = B
                    .Fields("IdData").Value = Dd
                    .Fields("KindOfReport").Value = "Revision"
                    .Update()
                End If
                .Close()
                ' The recordset is closed before the refresh call.
                RidimensionaDateInterim()
            End With
        Else
            ' Editing path: the selected row is written back, and the Report series is then
            ' completed by ContaDateInterim.
            Salvadata()
            ContaDateInterim()
            CheckBox2.Enabled = True
        End If
        Exit Sub
' Shows the error and resumes at the next statement, so a failed Update does not stop the loop
' from inserting the remaining periods.
errore1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        RidimensionaDateInterim()
    End Sub
    ''' <summary>
    ''' Completes the Report rows up to period 12 without checking CheckBox2, stepping by
    ''' Report.Text months rather than by one month.
    ''' </summary>
    Private Sub ContaDateInterim()
        'carica preliminarmente tutte intervalli di date, mese per mese per 12 mesi
        If IsNt(Id_Progetto) Then Exit Sub
        If IsNt(Report.Text) Then Exit Sub
        sql = "SELECT "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM datereport"
        sql = sql & vbCrLf & " WHERE KindOfReport= 'Report' and ID =  " & Id_Progetto
        With rrcd1

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Dim B As Integer
            Dim Dd As Date
            Dim Flag As Boolean = False
            If Not .EOF Then
                .MoveLast()
                If .RecordCount < 12 Then
                    Dd = .Fields("IdData").Value
                    Dd = DateAdd(DateInterval.Month, CDbl(Report.Text), Dd)
                    ' With CheckBox4 checked, the first new date moves to the last day of its
                    ' month, because day 0 of the next month is the month's end. For example, 10
                    ' Apr becomes 30 Apr. Later dates step on from it, so 30 Apr plus 3 months
                    ' gives 30 Jul, not 31 Jul.
                    If CheckBox4.CheckState = CheckState.Checked Then Dd = DateSerial(Year(Dd), Month(Dd) + 1, 0)
                    ' The cap here uses a strict >, so a date equal to IdDateProroga is kept as it
                    ' is and does not set Flag.
                    If Dd > IdDateProroga.Text And Flag = False Then
                        Dd = IdDateProroga.Text
                        Flag = True
                    End If
                    Dim Nr As Integer
                    Nr = .RecordCount + 1
                    For B = Nr To 12
                        On Error GoTo errore1
                        .AddNew()
                        .Fields("Id").Value = Id_Progetto
                        .Fields("periodo").Value = B
                        .Fields("IdData").Value = Dd
                        .Fields("KindOfReport").Value = "Report"
                        .Update()
                        Dd = DateAdd(DateInterval.Month, CDbl(Report.Text), Dd)
                        If Dd > IdDateProroga.Text And Flag = False Then
                            Dd = IdDateProroga.Text
                            Flag = True
                        End If
                    Next B
                End If
            Else
                ' With no Report rows, period 1 is one interval after Iddatestart, not Iddatestart
                ' itself.
                Dd = Iddatestart.Text
                Dd = DateAdd(DateInterval.Month, CDbl(Report.Text), Dd)
                If CheckBox4.CheckState = CheckState.Checked Then Dd = DateSerial(Year(Dd), Month(Dd) + 1, 0)
                If Dd > IdDateProroga.Text And Flag = False Then
                    Dd = IdDateProroga.Text
                    Flag = True
                End If
                For B = 1 To 12
                    On Error GoTo errore1
                    .AddNew()
                    .Fields("Id").Value = Id_Progetto
                    .Fields("periodo").Value = B
                    .Fields("IdData").Value = Dd
                    .Fields("KindOfReport").Value = "Report"
                    .Update()
                    Dd = DateAdd(DateInterval.Month, CDbl(Report.Text), Dd)
                    If Dd > IdDateProroga.Text And Flag = False Then
                        Dd = IdDateProroga.Text
                        Flag = True
                    End If
                Next B
            End If
            .Close()
        End With
        RidimensionaDateInterim()
        Exit Sub
errore1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Only emptiness matters here: GestisciDataInizio runs when the project has no datereport rows
    ''' of any kind, so the column list and ordering do not change the outcome.
    ''' </summary>
    Private Sub VerificaDateInterim()
        If IsNt(Id_Progetto) Then Exit Sub
        sql = "SELECT "
        sql = sql & vbCrLf & "ID"
        sql = sql & vbCrLf & ", Periodo"
        sql = sql & vbCrLf & ", IdData"
        sql = sql & vbCrLf & ", KindOfReport"
        sql = sql & vbCrLf & "FROM datereport"
        sql = sql & vbCrLf & "WHERE ID =  " & Id_Progetto
        sql = sql & vbCrLf & "ORDER BY "
        sql = sql & vbCrLf & " Periodo"
        sql = sql & vbCrLf & ", IdData"
        sql = sql & vbCrLf & ", KindOfReport"
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then GestisciDataInizio()
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Rewrites the row whose IDautonumber is C_IdData with the values now shown in the form. It
    ''' uses rrcd0 and closes it before returning.
    ''' </summary>
    Private Sub Salvadata()
        If IsNt(C_IdData) Then Exit Sub
        If IsNt(C_Periodo) Then Exit Sub
        If IsNt(Id_Progetto) Then Exit Sub
        TblOutput = "select *  from DateReport where IDautonumber = " & C_IdData
        On Error GoTo errore1
        With rrcd0
            .Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .Fields("id").Value = Id_Progetto
                .Fields("iddata").Value = Data0.Text
                .Fields("periodo").Value = C_Periodo
                .Fields("KindOfReport").Value = "Report"
                ' The kind comes from CheckBox2, which stays disabled while a row is selected, so
                ' it keeps the kind the row was loaded with.
                If CheckBox2.CheckState = CheckState.Checked Then .Fields("KindOfReport").Value = "Revision"
                .Update()
            End If
            .Close()
        End With
        ' Clears the selection and the editor so that the next CaricaDateInterim call takes the
        ' insertion path.
        C_IdData = 0
        Data0.Text = ""
        CheckBox2.CheckState = CheckState.Unchecked
        CheckBox2.Enabled = True
        Exit Sub
errore1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub DataGrid3_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid3.DoubleClick
        ' Any failure, such as having no current row or a missing column, is skipped and the
        ' handler continues.
        On Error Resume Next
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index
        If IsNt(DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("IdAutonumber").Value) Then Exit Sub
        C_IdData = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("IdAutonumber").Value
        C_Periodo = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("Periodo").Value
        Data0.Text = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("IdData").Value
        CheckBox2.CheckState = CheckState.Unchecked
        If DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("KindOfReport").Value Like "Revision" Then CheckBox2.CheckState = CheckState.Checked
        ' Locks the kind while editing; Salvadata or CaricaDateInterim enables it again.
        CheckBox2.Enabled = False
        Data0.Focus()
    End Sub
    Private Sub DataGrid3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid3.KeyUp
        On Error Resume Next
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index
        ' The D key deletes the current row, but only for users with AB_Cancella and only for
        ' Revision rows. Report rows cannot be removed this way.
        If e.KeyCode = System.Windows.Forms.Keys.D Then
            If Not AB_Cancella Then
                MsgBox(S_NonAutorizzato())
                Exit Sub
            End If
            If Not DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("KindOfReport").Value Like "Revision" Then Exit Sub
            If IsNt(DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("IdAutonumber").Value) Then Exit Sub
            C_IdData = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("IdAutonumber").Value
            sql = "Delete from datereport where idautonumber = " & C_IdData
            ' The delete runs directly on the connection; under Resume Next a failure here is
            ' ignored and the refresh still happens.
            cn.Execute(sql)
            ' Reusing C_IdData for the delete leaves it at 0, which also drops any row that a
            ' double-click had loaded for editing.
            C_IdData = 0
            RidimensionaDateInterim()
            Data0.Focus()
        End If
    End Sub
End Class
