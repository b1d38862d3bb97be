' Saves a new project record from the form and manages the first report date in Data0.
' SalvataggioNew validates the inputs and inserts the project row with the next free id. It then
' writes the project's budget area link and moves related area rows. It reports failure through
' the shared Errore flag and restores Id_Progetto when the insert fails. Data0_Enter offers to run
' that save when no project exists yet, then calls GestisciDataInizio to propose the end of the
' first report period from the start date, the Report month count and the extension date.
' Data0_KeyPress checks a typed date against the same bounds before reloading the interim dates,
' and a double click deletes the project's report dates.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Project
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Compared only in Data0_KeyPress: while it is zero or less, a typed date past the extension
	''' date is replaced by the extension date.
	''' </summary>
	Dim C_IdData As Integer

    ''' <summary>
    ''' Each failed check shows a message, usually focuses the offending control, sets Errore and
    ''' returns. Callers must therefore test Errore after the call. The checks run in a fixed order,
    ''' so only the first failure is reported.
    ''' </summary>
    Private Sub SalvataggioNew()
        NomeFuturo = Description.Text
        NomeOld = ""
        NomePrev = ""
        CambiaNome = False


        Errore = False
        Dim CTmp As Double
        ' Indeterminate states are turned into Unchecked, so the CheckState values stored later in
        ' InfoEuro and CoFin are only checked or unchecked.
        If Check1.CheckState = System.Windows.Forms.CheckState.Indeterminate Then Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        If Check2.CheckState = System.Windows.Forms.CheckState.Indeterminate Then Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        If Check3.CheckState = System.Windows.Forms.CheckState.Indeterminate Then Check3.CheckState = System.Windows.Forms.CheckState.Unchecked

        If Not IsNumeric(Report.Text) Then
            MsgBox(S_WrongData)
            Errore = True
            Exit Sub
        End If

        If Not IsNumeric(C_Area) Then
            MsgBox(S_NonCompleto)
            Errore = True
            Exit Sub
        End If

        If IsNothing.IsNt(tipo.Text) Then
            MsgBox(S_NonCompleto)
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(C_finanziatore) Then
            MsgBox(S_NonCompleto)
            DcFinanziatore.Focus()
            Errore = True
            Exit Sub
        End If


        If IsNothing.IsNt(Number.Text) Then
            MsgBox(S_NonCompleto)
            Number.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(Titolobreve.Text) Then
            MsgBox(S_NonCompleto)
            Titolobreve.Focus()
            Errore = True
            Exit Sub
        End If

        If IsDate(Iddatestart.Text) = False Then
            MsgBox(S_WrongDate)
            Iddatestart.Focus()
            Errore = True
            Exit Sub
        End If


        If IsDate(Iddateend.Text) = False Then
            MsgBox(S_WrongDate)
            Iddateend.Focus()
            Errore = True
            Exit Sub
        End If

        If IsDate(IdDateProroga.Text) = False Then
            MsgBox(S_WrongDate)
            IdDateProroga.Focus()
            Errore = True
            Exit Sub
        End If

        CTmp = C_Sede
        If IsNothing.IsNt((CTmp)) Then
            MsgBox(S_MancaSede)
            DataCombo1.Focus()
            Errore = True
            Exit Sub
        End If

        CTmp = C_Stato
        If IsNothing.IsNt((CTmp)) Then
            MsgBox(S_NonCompleto)
            DataComboStato.Focus()
            Errore = True
            Exit Sub
        End If


        CTmp = C_Valuta
        If IsNothing.IsNt((CTmp)) Then
            MsgBox(S_SelCurr)
            DataCombo3.Focus()
            Errore = True
            Exit Sub
        End If
        CTmp = C_Area

        If IsNothing.IsNt((CTmp)) Then
            MsgBox(S_NonCompleto)
            DcAreaBil.Focus()
            Errore = True
            Exit Sub
        End If


        If IsNothing.IsNt(Report.Text) Then
            MsgBox(S_NonCompleto)
            Report.Focus()
            Errore = True
            Exit Sub
        End If


        ' An empty total passes; a value above 100, such as 110, is rejected and focus goes to
        ' QuotaOng.
        If Not IsNothing.IsNt(QuoteTotali.Text) Then
            If CDbl(QuoteTotali.Text) > 100 Then
                QuotaOng.Focus()
                MsgBox(S_WarnWrongPercent)
                Errore = True
                Exit Sub
            End If

        End If
        Me.Cursor = System.Windows.Forms.Cursors.UpArrow

        Me.Cursor = System.Windows.Forms.Cursors.Default

        Data0.Enabled = True
        Data0.Enabled = True
        If Errore Then Me.Cursor = System.Windows.Forms.Cursors.Default : Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.Default


        ' The id = 0 filter opens an updatable keyset recordset on progetti that is used only to
        ' append one row with AddNew.
        TblInput = "select * from progetti where id =0"
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        rrcd1.AddNew()
        rrcd1.Fields("chiuso").Value = 0

        ' The new id is one above the maximum returned by F_MaxIdProgetto, so 41 becomes 42. The
        ' previous Id_Progetto is kept so that a failed Update can restore it.
        rrcd1.Fields("id").Value = F_MaxIdProgetto() + 1

        Dim IdPrec As Object = Id_Progetto
        Id_Progetto = rrcd1.Fields("id").Value

        Dim dataV As Date, TitoloTmp As String
        TitoloTmp = VB.Trim(Titolobreve.Text)
        ' The short title is trimmed and capped at 30 characters, so a 45-character title keeps
        ' only its first 30.
        If VB.Len(TitoloTmp) > 30 Then TitoloTmp = VB.Mid(TitoloTmp, 1, 30)

        rrcd1.Fields("IdFinanziatore").Value = C_finanziatore

        rrcd1.Fields("Type").Value = VB.Trim(tipo.Text)

        rrcd1.Fields("Description").Value = VB.Trim(Description.Text)
        rrcd1.Fields("NomeOld").Value = ""
        rrcd1.Fields("TypeOld").Value = ""
        rrcd1.Fields("NumberOld").Value = ""
        rrcd1.Fields("InfoEuro").Value = Check1.CheckState
        rrcd1.Fields("titolobreve").Value = VB.Trim(TitoloTmp)
        If VB.IsDate(Iddatestart.Text) Then
            dataV = CDate(Iddatestart.Text)
            rrcd1.Fields("iddatestart").Value = (dataV)
        End If
        ' iddate is filled only when the new row has none, using the date part of DataDef rebuilt
        ' with DateSerial so that any time part is dropped.
        If IsNothing.IsNt(rrcd1.Fields("iddate").Value) Then
            dataV = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef))
            rrcd1.Fields("iddate").Value = dataV
        End If
        If VB.IsDate(Iddateend.Text) Then
            dataV = CDate(Iddateend.Text)
            rrcd1.Fields("iddateend").Value = dataV
        End If

        If VB.IsDate(IdDateProroga.Text) Then
            dataV = CDate(IdDateProroga.Text)
            rrcd1.Fields("IdDateProroga").Value = dataV
        End If

        ' From here on, errors in field assignments are ignored, so a value a column rejects is
        ' skipped silently. Err.Clear just before Update makes the later test see only an Update
        ' failure.
        On Error Resume Next
        rrcd1.Fields("ProjectLocation").Value = ProjectLocation.Text

        rrcd1.Fields("QuotaOng").Value = QuotaOng.Text
        rrcd1.Fields("QuotaTerzi").Value = QuotaTerzi.Text
        rrcd1.Fields("QuotaVal").Value = QuotaVal.Text
        rrcd1.Fields("mesiExtra").Value = MesiExtra.Text
        rrcd1.Fields("idconto").Value = C_settore
        ' The four mese fields are fixed at months 3, 6, 9 and 12 for every new project.
        rrcd1.Fields("mese1").Value = 3

        rrcd1.Fields("mese2").Value = 6
        rrcd1.Fields("mese3").Value = 9
        rrcd1.Fields("mese4").Value = 12

        If Not IsNothing.IsNt((C_Sede)) Then rrcd1.Fields("idsede").Value = C_Sede
        rrcd1.Fields("Report").Value = Report.Text
        rrcd1.Fields("idsede").Value = C_Sede

        ' An empty currency falls back to 1001 before it is stored.
        If IsNothing.IsNt((C_Valuta)) Then C_Valuta = 1001
        rrcd1.Fields("IdValutaReport").Value = C_Valuta

        rrcd1.Fields("ProjectLocation").Value = VB.Trim(ProjectLocation.Text)
        rrcd1.Fields("kindofproject").Value = VB.Trim(kindofproject.Text)

        rrcd1.Fields("primoreport").Value = CStr(Report.Text)
        rrcd1.Fields("number").Value = VB.Trim(Number.Text)
        rrcd1.Fields("Infoeuro").Value = Check1.CheckState
        rrcd1.Fields("IncLoco").Value = CheckBox1.CheckState
        rrcd1.Fields("IdWhat").Value = C_Quale


        Err.Clear()
        rrcd1.Update()
        ' On a failed Update, the pending row is cancelled, the recordset is closed and
        ' Id_Progetto is set back, so the form still points at the previous project.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            rrcd1.CancelUpdate()
            rrcd1.Close()
            Id_Progetto = IdPrec
            Errore = True
            Exit Sub
        End If

        rrcd1.Close()
        If Not IsNothing.IsNt((Id_Progetto)) Then
            ' Errors from here jump to L1, which shows the message and resumes at the next
            ' statement, so one failing step does not stop the later ones.
            On Error GoTo L1
            With rrcd1
                .Open("select * from AreaBilProgetti where idprogetto = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' The first existing AreaBilProgetti row for the project is overwritten; if there
                ' is none, a new row is appended. Either way, the row ends up holding the current
                ' area and the CoFin state.
                If .EOF Then .AddNew()

                .Fields("idprogetto").Value = Id_Progetto
                .Fields("idareabil").Value = C_Area
                .Fields("CoFin").Value = Check3.CheckState
                .Update()
                .Close()

            End With
            ' Unless the id equals the literal 10000001, every areabilong row whose account
            ' belongs to this project through conti is moved to the selected area C_Area.
            If Id_Progetto <> 1.0000001E+07 And Not IsNothing.IsNt(C_Area) Then
                sql = "Update  areabilong  "
                sql = sql & vbCrLf & " set IdAreaBil =" & C_Area
                sql = sql & vbCrLf & " where exists"
                sql = sql & vbCrLf & " ( select idconto from conti where areabilong.idconto = conti.idconto and  conti.idprogetto = " & Id_Progetto
                sql = sql & vbCrLf & " )"
                EseguiSqlComm(sql)
            End If
        End If

        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    Private Sub Titolobreve_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Titolobreve.Enter
		' Selects the whole title on entry so that typing replaces it.
		With Titolobreve
			.Select(0, VB.Len(.Text))
		End With
	End Sub
    Private Sub Titolobreve_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Titolobreve.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) and Tab (9) are consumed, and focus jumps to the start date field.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            Iddatestart.Focus()
        End If
	End Sub
    Private Sub Titolobreve_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Titolobreve.Leave
        ' An empty title is left as it is; any other text is rewritten by Controlla_stringa_S.
        If IsNothing.IsNt(Titolobreve.Text) Then Exit Sub
        Titolobreve.Text = Controlla_stringa_S(Titolobreve.Text)
	End Sub

    Private Sub GestisciDataInizio()
        Dim VeryData As Date, VeryDataMax As Date
        ' Proceeds only if both the start date and the extension date parse; focus goes to the
        ' first one that does not.
        If IsDate(Iddatestart.Text) = False Then Iddatestart.Focus() : Exit Sub

        If IsDate(IdDateProroga.Text) = False Then IdDateProroga.Focus() : Exit Sub

        ' A date is proposed only when Data0 is empty; Data0 first receives the start date.
        If IsNothing.IsNt(Data0.Text) Then
            Data0.Text = Iddatestart.Text
            VeryData = CDate(Iddatestart.Text)
            VeryData = DateSerial(Year((VeryData)), Month((VeryData)) + Report.Text - 1, Day((VeryData)) - 1)
            VeryData = CDate(Iddatestart.Text)
            ' Only this DateAdd result is used further on: the start date moved forward by Report
            ' minus one months. With a start of 30/01 and Report 3 this gives 30/03, and Report 1
            ' keeps the start date.
            VeryData = DateAdd(DateInterval.Month, Report.Text - 1, VeryData)
            ' A day of 30 in a 31-day month is moved to the 31st, so 30/03 becomes 31/03. February
            ' dates are not changed here.
            If Day(VeryData) = 30 Then If Month(VeryData) = 1 Or Month(VeryData) = 3 Or Month(VeryData) = 5 Or Month(VeryData) = 7 Or Month(VeryData) = 8 Or Month(VeryData) = 10 Or Month(VeryData) = 12 Then VeryData = DateSerial(Year(VeryData), Month(VeryData), 31)
            ' With CheckBox4 checked, the date moves to the last day of its month, because day 0
            ' of the next month is the last day of this one; 15/04 becomes 30/04.
            If CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked Then VeryData = DateSerial(Year(VeryData), Month(VeryData) + 1, 0)
            ' The proposed date never goes past the extension date, and a start date already at or
            ' after it is replaced by the extension date.
            If CDate(VeryData) > CDate(IdDateProroga.Text) Then VeryData = CDate(IdDateProroga.Text)
            If CDate(Data0.Text) >= CDate(IdDateProroga.Text) Then Data0.Text = IdDateProroga.Text
            If IsNothing.IsNt(Data0.Text) Then
                Data0.Focus()
                Exit Sub
            End If
            ' The result is shown fully selected so that the user can overwrite it.
            Data0.Text = VeryData
            Data0.SelectionStart = 0
            Data0.SelectionLength = Len(Data0.Text)

        Else
        End If
    End Sub
    Private Sub Data0_DoubleClick(sender As Object, e As EventArgs) Handles Data0.DoubleClick
        ' Errors are ignored throughout, and nothing happens without a current project.
        On Error Resume Next
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub

        ' When Data0 is empty, a date is proposed first. After that, all 'Report' rows of this
        ' project in datereport are deleted, the interim list is reloaded and Data0 is cleared.
        If IsNothing.IsNt(Data0.Text) Then
            GestisciDataInizio()

        Else
        End If
        sql = "DELETE "
        sql = sql & vbCrLf & " FROM datereport"
        sql = sql & vbCrLf & " WHERE KindOfReport= 'Report' and ID =  " & Id_Progetto
        cn.Execute(sql)
        CaricaDateInterim()
        Data0.Text = ""
    End Sub
    Private Sub Data0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data0.Enter
        ' Entering Data0 requires valid extension, start and end dates and a numeric Report. Each
        ' failure shows a message and sends focus back to the offending field.
        If IsDate(IdDateProroga.Text) = False Then MsgBox(S_WrongData) : IdDateProroga.Focus() : Exit Sub
        If IsDate(Iddatestart.Text) = False Then MsgBox(S_WrongData) : Iddatestart.Focus() : Exit Sub


        If IsDate(Iddateend.Text) = False Then MsgBox(S_WrongData) : Iddateend.Focus() : Exit Sub

        If IsNothing.IsNt(Report.Text) Or Not IsNumeric(Report.Text) Then MsgBox(S_WrongData) : Report.Focus() : Exit Sub
        ' With CheckBox2 checked, an existing date beyond the extension date stops here, before
        ' the save prompt and the interim date check.
        If CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked And IsDate(Data0.Text) Then
            If CDate(Data0.Text) > CDate(IdDateProroga.Text) Then
                MsgBox(S_WrongData)
                Exit Sub
            Else
            End If
        End If

        ' Without a project id, the user is asked to save first. On yes, the project is inserted
        ' and, if that succeeded, a first date is proposed; on no, the handler stops.
        If IsNothing.IsNt((Id_Progetto)) Then
            If MsgBox(S_Salvo, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                SalvataggioNew()
                If Errore Then Exit Sub
                GestisciDataInizio()
                Me.Cursor = System.Windows.Forms.Cursors.Default
            Else
                Exit Sub
            End If
        End If
        VerificaDateInterim()
        ' A date earlier than the project start is cleared, and the remaining text is then
        ' selected.
        If IsDate(Data0.Text) Then If CDate(Iddatestart.Text) > CDate(Data0.Text) Then Data0.Text = ""
        With Data0
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim vardata0 As Date, isdata As Boolean
        ' Only Enter and Tab act here: the key is consumed, and an empty field is left alone.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True


            If IsNothing.IsNt(Data0.Text) Then Exit Sub
            Dim TestoData As String = Data0.Text
            ' Formatta_data receives the text and the isdata flag, and both are read back
            ' afterwards. Text that is not recognised as a date stays selected for retyping. A
            ' recognised date replaces the field and is checked again with IsDate.
            Formatta_data(TestoData, isdata)
            If isdata = False And Not IsNothing.IsNt((TestoData)) Then
                Data0.SelectionStart = 0
                Data0.SelectionLength = Len(Data0.Text)
                Exit Sub
            ElseIf isdata Then
                Data0.Text = TestoData
                If IsDate(Data0.Text) = False Then
                    Data0.SelectionStart = 0
                    Data0.SelectionLength = Len(Data0.Text)
                    Exit Sub
                End If
            End If

            ' A date before the project start is erased.
            If CDate(Data0.Text) < CDate(Iddatestart.Text) Then
                Data0.Text = ""
                Data0.SelectionStart = 0
                Data0.SelectionLength = Len(Data0.Text)
                Exit Sub
            Else
            End If

            ' While C_IdData is zero or less, a date past the extension date is replaced by it and
            ' nothing is reloaded. Otherwise, the interim dates are reloaded and resized.
            If CDate(Data0.Text) > CDate(IdDateProroga.Text) And C_IdData <= 0 Then
                Data0.Text = IdDateProroga.Text
                Exit Sub
            Else
            End If

            CaricaDateInterim()
            RidimensionaDateInterim()
        End If
    End Sub
End Class
