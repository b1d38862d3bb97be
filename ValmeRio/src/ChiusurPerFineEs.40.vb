' Lets the user flag or unflag project rows in a grid, open movement filters for a chosen project,
' build a per-machine working table and run the closing through a transit account. The grid
' handlers store the first visible row and the current row in PosStart1RR and PosDRR1RR, and the
' click handlers copy the row's idProgetto into Id_Progetto. Button12 drops and recreates the
' table named from NomePc, then calls CaricaChiusureCTransito. Button11 validates dates and the
' description, asks ControllaDate and the user, then calls Aggiorna_CTransito and shows
' NrRecordCTC.
Option Strict Off
Option Explicit On
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form
	
    Private Sub DataGridRisc_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridRisc.KeyUp
        ' On Error Resume Next lets a missing CurrentRow skip the failing read. PosDRR1RR then
        ' keeps its earlier value.
        On Error Resume Next

        If DataGridRisc Is Nothing Then
            Exit Sub
        End If
        PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex
        PosDRR1RR = DataGridRisc.CurrentRow.Index
        ' Key code 123 is F12. It only puts the height of the rows shown, and of rows created later,
        ' back to 19 and skips the flag shortcuts.
        If eventArgs.KeyCode = 123 Then
            DataGridRisc.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridRisc.Rows
                r.Height = 19
            Next

        Else
            On Error Resume Next
            If IsNothing.IsNt((DataGridRisc.Rows.Count)) Then
                Exit Sub
            End If
            PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex
            ' Reset to 0 first, so a failed CurrentRow read below leaves row 0 rather than a stale
            ' index.
            PosDRR1RR = 0
            PosDRR1RR = DataGridRisc.CurrentRow.Index

            ' And binds tighter than Or, so this is (Ctrl and the open bracket key) or F3 (114).
            ' F3 shows the shortcut help whether or not Ctrl is held.
            If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = 114 Then   '= ctrl+] F3 per controllo tastiere internazionali ok

                MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll())

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                If MsgBox(S_Ask_UnFlagtAll(), vbQuestion Or vbYesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
                ' With no WHERE clause every row of NomeTabellaRR is unflagged. RidimensionaRR and
                ' then CalcolaTotaliRR are called only after the update has run.
                sql = "update " & NomeTabellaRR & " set spunta = 0 "
                EseguiSqlComm(sql)
                RidimensionaRR()
                CalcolaTotaliRR()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
                If MsgBox(S_Ask_FlagAll(), vbQuestion Or vbYesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
                ' Same as Ctrl+X but sets spunta to 1 on every row. Answering No leaves the table
                ' untouched.
                sql = "update " & NomeTabellaRR & " set spunta = 1 "
                EseguiSqlComm(sql)
                RidimensionaRR()
                CalcolaTotaliRR()

            End If


        End If


    End Sub


    ''' <summary>
    ''' A double-click picks the current row's project, passes this form's date range and fixed
    ''' check box states to MovimentiFiltri_Pd, loads that form and hides this one.
    ''' </summary>
    Private Sub DataGridRisc_DoubleClick(sender As Object, e As EventArgs) Handles DataGridRisc.DoubleClick
        If DataGridRisc Is Nothing Then
            Exit Sub
        End If
        If IsNothing.IsNt((DataGridRisc.Rows.Count)) Then
            Exit Sub
        End If
        On Error Resume Next
        PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex
        PosDRR1RR = DataGridRisc.CurrentRow.Index
        ' If the idProgetto cell fails the check, the handler exits before touching the cursor or
        ' the filter form, and Id_Progetto keeps its previous value.
        If IsNothing.IsNt(DataGridRisc.Rows(DataGridRisc.CurrentRow.Index).Cells("idProgetto").Value) = False Then
            Id_Progetto = DataGridRisc.Rows(DataGridRisc.CurrentRow.Index).Cells("idProgetto").Value
        Else
            Exit Sub
        End If


        If IsNothing.IsNt(Id_Progetto) = True Then
            Exit Sub
        End If
        Cursor = Cursors.AppStarting

        ' The filter form's fields are filled before LoadForm runs. Four boxes are checked and
        ' Check1 is cleared.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.CheckE.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check10.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check13.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.CheckBox2.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Unchecked
        LoadForm("MovimentiFiltri_Pd", True)
        ' Hide rather than Close, so this form and its grid state stay available.
        Hide()
        Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' A single click only records the scroll position, the current row and Id_Progetto. It opens
    ''' nothing.
    ''' </summary>
    Private Sub DataGridRisc_Click(sender As Object, e As EventArgs) Handles DataGridRisc.Click


        If DataGridRisc Is Nothing Then
            Exit Sub
        End If
        If IsNothing.IsNt((DataGridRisc.Rows.Count)) Then
            Exit Sub
        End If


        On Error Resume Next
        PosStart1RR = DataGridRisc.FirstDisplayedScrollingRowIndex
        PosDRR1RR = DataGridRisc.CurrentRow.Index

        If IsNothing.IsNt(DataGridRisc.Rows(DataGridRisc.CurrentRow.Index).Cells("idProgetto").Value) = False Then
            Id_Progetto = DataGridRisc.Rows(DataGridRisc.CurrentRow.Index).Cells("idProgetto").Value
        Else

            Exit Sub
        End If


    End Sub


    ''' <summary>
    ''' Checks run in order: project or site, the two transit accounts, end date, start date. Only
    ''' then is the working table rebuilt.
    ''' </summary>
    Private Sub Button12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button12.Click


        ' With V_vellalor set, a project or site must be chosen before the table is built.
        If V_vellalor = True Then
            If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then
                DcProgettoL.Focus()
                Exit Sub
            End If
        End If


        ' A missing transit account closes the whole form instead of just returning, because the
        ' closing cannot run without it.
        If IsNothing.IsNt(F_IdContoTransitorioE) Then
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
            Exit Sub
        End If
        If IsNothing.IsNt(F_IdContoTransitorio) Then
            MsgBox(S_WarnTransitorioPatr)
            Me.Close()
            Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataInizio.Focus()
            Exit Sub
        End If

        ' Errors are ignored from here, so dropping a table that does not exist yet does not stop
        ' the rebuild.
        On Error Resume Next

        ' The table name includes NomePc, so each computer gets its own table. Any ] in the name
        ' is doubled to keep it inside the brackets.
        NomeTabellaCPO = "ChiusuraOng" & NomePc
        cn.Execute("drop table [" & Replace(NomeTabellaCPO, "]", "]]") & "]")

        sql = "CREATE TABLE [" & Replace(NomeTabellaCPO, "]", "]]") & "] ("
        ' IDENTITY (1, 1) numbers the rows 1, 2, 3 and so on as they are inserted.
        sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"

        sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [DValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [AValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [SaldoOngValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [SaldoOng] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        ' Spunta is NOT NULL with default 0, so an insert that omits it stores an unflagged row.
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"


        sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
        sql = sql & vbCrLf & "  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "

        EseguiSqlComm(sql)

        ' Called only after CREATE TABLE, so the load writes into a freshly emptied table.
        CaricaChiusureCTransito()
    End Sub

    Private Sub DescrizioneChiusuraCT_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneChiusuraCT.Enter
        With DescrizioneChiusuraCT
            ' Selecting all text on entry lets typing replace the old description.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DescrizioneChiusuraCT_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneChiusuraCT.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) is swallowed and focus jumps to Button12.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            Button12.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Each check exits on failure. Only after every check and the user's confirmation does
    ''' Aggiorna_CTransito run.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        If IsNothing.IsNt(F_IdContoTransitorioE) Then
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
            Exit Sub
        End If
        If IsNothing.IsNt(F_IdContoTransitorio) Then
            MsgBox(S_WarnTransitorioPatr)
            Me.Close()
            Exit Sub
        End If


        If IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        ' An empty Then branch is used, so only the Else (not a date) shows the message.
        If IsDate(DataInizio.Text) Then
        Else
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsNothing.IsNt(DataTransazione.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsDate(DataTransazione.Text) Then
        Else
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsDate(DataFine.Text) = True Then
        Else
            MsgBox(S_WrongData)
            Exit Sub
        End If

        ' An empty description gets no message, only focus, and nothing else runs.
        If IsNothing.IsNt(DescrizioneChiusuraCT.Text) Then
            DescrizioneChiusuraCT.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If
        Dim data0 As Date
        Dim dataMin As Date
        Dim i1 As Double
        Dim i2 As Double
        ' data0 and dataMin both come from the transaction date. ControllaDate returning False
        ' stops the closing with focus on DataFine.
        data0 = CDate(DataTransazione.Text)
        dataMin = CDate(DataTransazione.Text)

        If ControllaDate(data0, dataMin, i1, i2) = False Then
            Errore = True
            DataFine.Focus()
            Exit Sub
        End If

        If MsgBox(S_Sicuro, vbQuestion Or vbYesNo) = MsgBoxResult.No Then

            Exit Sub
        End If
        ' Cleared before the update so the count starts from zero for this run.
        nr_recordCPO = 0

        ' The form's own Name is passed along with NrRecordCTC. After the call, NrRecordCTC is
        ' shown in Nr_RecordCtc.
        Aggiorna_CTransito(C_Progetto, CDate(DataFine.Text), CDate(DataTransazione.Text), DescrizioneChiusuraCT.Text, _
                      Name, NrRecordCTC)
        Nr_RecordCtc.Text = NrRecordCTC

        Cursor = Cursors.Default

    End Sub
End Class
