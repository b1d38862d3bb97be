' Handles keyboard navigation, combo boxes and buttons on a filter form for accounting movements.
' Selections are kept in shared fields such as C_Area, C_SedeComp, C_SedeAmm, C_SedeFiltra and
' C_Progetto, and the Enter handlers rebuild each combo's text from the stored id, so the id is
' what the form relies on, not the typed text. Enter moves focus along fixed chains (N_Inizio →
' N_Fine → DataInizio, DcAreaBil → DataCombo1, DCSedeComp or ComboBox1 → DCSedeAmm → Command2),
' and Delete clears a combo together with its field. Button1 builds the financial balance view,
' and Button2 exports it from DataGrid3 to Excel. A click on a DataGrid3 cell copies that row's
' ids back into the filter fields.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports ADODB

Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    Private Sub N_Inizio_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles N_Inizio.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (ASCII 13) is consumed so the box does not beep. Focus moves on only when a start
        ' number has been typed.
        If KeyAscii = 13 Then
            e.Handled = True
            If IsNothing.IsNt(N_Inizio.Text) Then Exit Sub
            Me.N_Fine.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry makes the next keystroke replace the old value rather than
    ''' append to it.
    ''' </summary>
    Private Sub N_fine_Enter(sender As Object, e As EventArgs) Handles N_Fine.Enter
        With Me.N_Fine
            Me.N_Fine.Select(0, Len(Me.N_Fine.Text))
        End With
    End Sub

    Private Sub N_fine_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles N_Fine.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            If IsNothing.IsNt(N_Fine.Text) Then Exit Sub
            Me.DataInizio.Focus()
        End If
    End Sub

    Private Sub DcAreaBil_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DcAreaBil.KeyUp
        ' KeyCode 46 is Delete. Without Shift, it clears both the stored area id and the shown
        ' text, so no stale id survives an empty box.
        If e.KeyCode = 46 And Not e.Shift Then
            C_Area = 0
            DcAreaBil.Text = ""
        End If
    End Sub

    Private Sub DcAreaBil_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcAreaBil.SelectionChangeCommitted
        ' SelectedValue is Nothing when nothing from the list has been committed. In that case the
        ' stored C_Area is left as it was.
        If DcAreaBil.SelectedValue Is Nothing Then Exit Sub
        C_Area = DcAreaBil.SelectedValue
        DcAreaBil.Text = DcAreaBil.GetItemText(DcAreaBil.SelectedItem)
        Me.DataCombo1.Focus()
    End Sub

    Private Sub DcAreaBil_Enter(sender As Object, eventArgs As EventArgs) Handles DcAreaBil.Enter
        Me.DcAreaBil.Select(0, Len(Me.DcAreaBil.Text))
    End Sub

    Private Sub DcAreaBil_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcAreaBil.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Unlike the other combos, both Enter and Tab (ASCII 9) move focus to DataCombo1.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            DataCombo1.Focus()
        End If
    End Sub

    Private Sub DCSedeComp_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSedeComp.SelectionChangeCommitted
        If DCSedeComp.SelectedValue Is Nothing Then Exit Sub
        C_SedeComp = DCSedeComp.SelectedValue
        DCSedeComp.Text = DCSedeComp.GetItemText(DCSedeComp.SelectedItem)
        ' A committed empty id leaves focus in place, so the user must pick a real office before
        ' moving on to DCSedeAmm.
        If IsNothing.IsNt(C_SedeComp) Then Exit Sub
        Me.DCSedeAmm.Focus()
    End Sub

    Private Sub DCSedeComp_Enter(sender As Object, eventArgs As EventArgs) Handles DCSedeComp.Enter
        With Me.DCSedeComp
            ' An unset office id becomes 0 so the lookup below has a number to search for.
            If IsNothing.IsNt(C_SedeComp) Then C_SedeComp = 0
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idsede, "
            sql = sql & vbCrLf & " città "
            sql = sql & vbCrLf & " From elencosedi "

            If Not IsNothing.IsNt(C_Progetto) Then
                ' The list narrows to the single office returned by Sede_progetto only for project
                ' ids above 10000000. For example, C_Progetto 10000005 yields one office, while
                ' C_Progetto 500 keeps every office in the list.
                If C_Progetto > 10000000 Then
                    sql = sql & vbCrLf & " where idsede = " & Sede_progetto(C_Progetto)
                End If
            End If
            sql = sql & vbCrLf & " ORDER BY città"
            ' From here, any error in loading the list or looking up the text is skipped, so
            ' entering the box still ends with its text selected.
            On Error Resume Next
            CaricaCB1(Me.DCSedeComp, sql, "città", "Idsede")
            ' The shown text is rebuilt from C_SedeComp rather than kept from typing, so it always
            ' matches the stored id.
            Me.DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)

            Me.DCSedeComp.Select(0, Len(Me.DCSedeComp.Text))
        End With
    End Sub

    Private Sub DCSedeComp_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeComp.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            ' Enter only moves on when an office id is already stored. Typing a name and pressing
            ' Enter without choosing from the list keeps focus here.
            If Not IsNothing.IsNt(C_SedeComp) Then
                Me.DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
                Me.DCSedeAmm.Focus()
            End If
        End If
    End Sub

    Private Sub DCSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSedeAmm.SelectionChangeCommitted
        If DCSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = DCSedeAmm.SelectedValue
        DCSedeAmm.Text = DCSedeAmm.GetItemText(DCSedeAmm.SelectedItem)
        If IsNothing.IsNt(C_SedeAmm) Then Exit Sub
        Me.Command2.Focus()
    End Sub

    Private Sub DCSedeAmm_Enter(sender As Object, eventArgs As EventArgs) Handles DCSedeAmm.Enter
        With Me.DCSedeAmm
            If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = 0
            ' This box does not reload its list on entry. It only refreshes the shown text from
            ' C_SedeAmm.
            Me.DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)

            Me.DCSedeAmm.Select(0, Len(Me.DCSedeAmm.Text)) 'Home Shift+End
        End With
    End Sub

    Private Sub DCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            ' Unlike DCSedeComp, Enter moves to Command2 even when no office is stored.
            Me.DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
            Me.Command2.Focus()
        End If
    End Sub

    Private Sub AvereRendiconto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AvereRendiconto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            ' A numeric entry is passed through ControllaVirgola and shown with two decimals. Any
            ' other entry, such as "abc", is replaced by 0 with two decimals.
            If IsNumeric(Me.AvereRendiconto.Text) Then
                Dim Valore As String = Me.AvereRendiconto.Text
                ControllaVirgola(Valore)
                Me.AvereRendiconto.Text = FormatNumber(Valore, 2)
            Else
                Me.AvereRendiconto.Text = FormatNumber(0, 2)
            End If
        End If
    End Sub

    Private Sub DCSedeAmm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCSedeAmm.KeyUp
        If e.KeyCode = 46 And Not e.Shift Then
            C_SedeAmm = 0
            Me.DCSedeAmm.Text = ""
        End If
    End Sub

    Private Sub DCSedeComp_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCSedeComp.KeyUp
        ' This Delete test does not check Shift, so Shift+Delete also clears the office here.
        If e.KeyCode = 46 Then
            C_SedeComp = 0
            Me.DCSedeComp.Text = ""
        End If
    End Sub

    Private Sub TabControl1_Click(sender As Object, e As EventArgs) Handles TabControl1.Click
        VisualizzaFiltri()

        ' Only offices that have partitadoppia rows dated after Id_DataBilancio are listed. GROUP
        ' BY collapses the many movement rows into one row per office.
        sql = "SELECT  "
        sql = sql & vbCrLf & " E.Idsede, "
        sql = sql & vbCrLf & " E.città "
        sql = sql & vbCrLf & " From elencosedi E"
        sql = sql & vbCrLf & " INNER JOIN partitadoppia P ON P.idsede = E.idsede"
        sql = sql & vbCrLf & " where    (DataTransazione > " & StringaData(Id_DataBilancio) & ")"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " E.Idsede, "
        sql = sql & vbCrLf & " E.città "
        sql = sql & vbCrLf & " ORDER BY E.città"

        CaricaCB1(DcSedeErr, sql, "Città", "IdSede")
        ' A database-null office id becomes 0 before it is used in the text lookup.
        If IsDBNull(C_SedeErr) Then C_SedeErr = 0

        Me.DcSedeErr.Text = CaricaValore("elencosedi", "Città", "idsede", C_SedeErr)

        ' Each tab click clears all eleven error check boxes (CheckErrT and CheckErr1 to
        ' CheckErr10).
        Me.CheckErrT.CheckState = CheckState.Unchecked
        Me.CheckErr1.CheckState = CheckState.Unchecked
        Me.CheckErr2.CheckState = CheckState.Unchecked
        Me.CheckErr3.CheckState = CheckState.Unchecked
        Me.CheckErr4.CheckState = CheckState.Unchecked
        Me.CheckErr5.CheckState = CheckState.Unchecked
        Me.CheckErr6.CheckState = CheckState.Unchecked
        Me.CheckErr7.CheckState = CheckState.Unchecked
        Me.CheckErr8.CheckState = CheckState.Unchecked
        Me.CheckErr9.CheckState = CheckState.Unchecked
        Me.CheckErr10.CheckState = CheckState.Unchecked
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Both an office and an end date are required. Each missing one stops the view with a
        ' message.
        If IsNothing.IsNt(C_SedeFiltra) Then
            MsgBox("Scegli la sede")
            Exit Sub
        End If
        If IsNothing.IsNt(Me.DataFine.Text) Then
            MsgBox("Scegli le date")
            Exit Sub
        End If
        Dim DCd As Boolean = False
        If Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked Then DCd = True
        ' NCol is reset before View_StdFin builds the view.
        NCol = 0
        ' The period always starts on 1 January of the year of F_DataEsercizio and ends at
        ' DataFine.
        Dim KK As Date = DateSerial(Microsoft.VisualBasic.Year(F_DataEsercizio), 1, 1)
        View_StdFin(C_SedeFiltra, KK, Me.DataFine.Text, DCd)
        ' RidimensionaSaldiBanche runs after View_StdFin.
        RidimensionaSaldiBanche()
    End Sub

    Private Sub ComboBox1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox1.SelectionChangeCommitted
        If ComboBox1.SelectedValue Is Nothing Then Exit Sub
        ' The chosen office goes into C_SedeFiltra, which Button1 requires.
        C_SedeFiltra = ComboBox1.SelectedValue
        ComboBox1.Text = ComboBox1.GetItemText(ComboBox1.SelectedItem)
        If IsNothing.IsNt(C_SedeFiltra) Then Exit Sub
        Me.DCSedeAmm.Focus()
    End Sub

    Private Sub ComboBox1_Enter(sender As Object, eventArgs As EventArgs) Handles ComboBox1.Enter
        ' This list is unfiltered: every office in elencosedi is offered, in city order.
        If IsNothing.IsNt(C_SedeFiltra) Then C_SedeFiltra = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        On Error Resume Next
        CaricaCB1(ComboBox1, sql, "città", "Idsede")
        ComboBox1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeFiltra)
        ComboBox1.Select(0, Len(ComboBox1.Text))
    End Sub

    Private Sub ComboBox1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_SedeFiltra) Then
                ComboBox1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeFiltra)
                DCSedeAmm.Focus()
            End If
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Any error shows its description, then Resume Next continues with the statement after the
        ' one that failed, so the export steps still run.
        On Error GoTo L0
        ' The test uses Or, not OrElse, so both sides are evaluated.
        If DataGrid3 Is Nothing Or IsNothing.IsNt(DataGrid3.Rows.Count) Then MsgBox("Error - Datagrid is Nothing") : Exit Sub
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        ' The grid is copied through the system clipboard, which replaces whatever the clipboard
        ' held before.
        DataGrid3.SelectAll()
        Clipboard.SetDataObject(DataGrid3.GetClipboardContent())
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        ' Rows get a fixed height first and are then auto-fitted to the pasted content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns.Item("A:A").Select()
        ' The first pasted column is deleted and the rest shift left into column A.
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        ' The saved workbook name is "Saldi Fin" followed directly by the office name shown in
        ' ComboBox1.
        Dim FileName As String = "Saldi Fin" & ComboBox1.Text

        SalvaXls(FileName)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub DataGrid3_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid3.CellClick

        Dim Colonna As Integer
        Dim Riga As Integer
        Colonna = e.ColumnIndex
        ' The first two grid columns have no account behind them. Grid column n maps to field
        ' col(n−2) of the per-PC table Journal<NomePc>CP, so clicking column 5 reads col3.
        Colonna = Colonna - 2
        If Colonna < 0 Then Exit Sub
        rrcd0.Open("Select col" & Colonna & " from Journal" & NomePc & "CP", Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Only the first record's value is taken as the account. With no records, C_Conto keeps
        ' its previous value.
        If Not rrcd0.EOF Then
            C_Conto = rrcd0.Fields(0).Value
        End If
        rrcd0.Close()

        ' The three ids are zeroed before being refilled from the current row's idProgetto, idsede
        ' and idValuta cells.
        C_Progetto = 0
        C_SedeAmm = 0
        C_Valuta = 0
        C_Progetto = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idProgetto").Value
        C_SedeAmm = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idsede").Value
        C_Valuta = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idValuta").Value

        ' Check7 is ticked before VisualizzaFiltri runs.
        Me.Check7.CheckState = CheckState.Checked
        VisualizzaFiltri()

    End Sub


    Private Sub TabPage5_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TabPage5.MouseDoubleClick
        ' Of the five grids, only DataGrid3 is left visible.
        DataGrid1.Visible = False
        DataGrid2.Visible = False
        DataGrid3.Visible = True
        DataGridAICS.Visible = False
        DataGridAC.Visible = False
    End Sub

    Private Sub RadioButton0_Click(sender As Object, e As EventArgs) Handles RadioButton0.Click
        ' Radio buttons 0 to 2 load items with CaricaBItem, while buttons 3 and 4 load the chart
        ' of accounts with CaricaPConti. Each then refreshes the filters.
        CaricaBItem()

        VisualizzaFiltri()
    End Sub

    Private Sub RadioButton1_Click(sender As Object, e As EventArgs) Handles RadioButton1.Click
        CaricaBItem()

        VisualizzaFiltri()
    End Sub

    Private Sub RadioButton2_Click(sender As Object, e As EventArgs) Handles RadioButton2.Click
        CaricaBItem()
        VisualizzaFiltri()
    End Sub

    Private Sub RadioButton3_Click(sender As Object, e As EventArgs) Handles RadioButton3.Click
        CaricaPConti()
        VisualizzaFiltri()
    End Sub

    Private Sub RadioButton4_Click(sender As Object, e As EventArgs) Handles RadioButton4.Click
        CaricaPConti()
        VisualizzaFiltri()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        CreaQueryBilanci()
    End Sub

    Private Sub CheckBox8_Click(sender As Object, e As EventArgs) Handles CheckBox8.Click
        ' Ticking CheckBox8 clears CheckBox10, and CheckBox10 does the reverse. Unticking either
        ' changes nothing else.
        If Me.CheckBox8.CheckState = CheckState.Checked Then
            Me.CheckBox10.CheckState = CheckState.Unchecked
        End If
    End Sub

    Private Sub CheckBox10_Click(sender As Object, e As EventArgs) Handles CheckBox10.Click
        If Me.CheckBox10.CheckState = CheckState.Checked Then
            Me.CheckBox8.CheckState = CheckState.Unchecked
        End If
    End Sub

    Private Sub CheckBox5_Click(sender As Object, e As EventArgs) Handles CheckBox5.Click

        ' Escluso is true only while CheckBox5 is ticked. Every click on CheckBox5 or CheckBox6
        ' first resets it to false.
        VariabiliComuni.Escluso = False
        If Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Then
            VariabiliComuni.Escluso = True

            Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.CheckBox7.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    Private Sub CheckBox6_Click(sender As Object, e As EventArgs) Handles CheckBox6.Click

        VariabiliComuni.Escluso = False
        If Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Then
            Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.CheckBox7.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    Private Sub CheckBox7_Click(sender As Object, e As EventArgs) Handles CheckBox7.Click
        'Chiudendo questo form mi ricordo in variabili comuni cosa ho selezionato
        If Me.CheckBox7.CheckState = System.Windows.Forms.CheckState.Checked Then
            Me.CheckBox5.CheckState = System.Windows.Forms.CheckState.Unchecked
            Me.CheckBox6.CheckState = System.Windows.Forms.CheckState.Unchecked
            ' NomeContabilità is set to "Partitadoppia" whether CheckBox7 ends up ticked or not.
            ' Escluso is left untouched.
            VariabiliComuni.NomeContabilità = "Partitadoppia"
        Else
            VariabiliComuni.NomeContabilità = "Partitadoppia"
        End If
    End Sub

    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        If Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked Then
            Me.CheckBox9.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' This handler runs on any change, including the uncheck made by CheckBox1_Click. At that
    ''' point CheckBox9 is unchecked, so nothing further happens.
    ''' </summary>
    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged
        If Me.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked Then
            Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    Private Sub TabPage4_Click(sender As Object, e As EventArgs) Handles TabPage4.Click
        DataGrid3.Visible = True
        DataGrid2.Visible = False
        DataGrid1.Visible = False
        DataGridAC.Visible = False
        DataGridAICS.Visible = False
    End Sub

    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles Conto.Enter
        Me.Conto.Text = Me.DataConti.Text
    End Sub

    Private Sub TabPage6_Enter(sender As Object, e As EventArgs) Handles TabPage6.Enter
        On Error Resume Next


        Me.Conto.Text = Me.DataConti.Text
        Me.DataInizio1.Text = Me.DataInizio.Text
        Me.DataFine1.Text = Me.DataFine.Text
        Me.ValutaEc.Text = Me.DCValute.Text
        ' SedeEc joins, with spaces, the names of each office that has an id set, in the order
        ' competence, administration, general. For example, with C_SedeComp and C_Sede set it
        ' reads "" & " " & DCSede's text appended after DCSedeComp's text.
        Me.SedeEc.Text = ""
        If Not IsNothing.IsNt(C_SedeComp) Then Me.SedeEc.Text = Me.DCSedeComp.Text
        If Not IsNothing.IsNt(C_SedeAmm) Then Me.SedeEc.Text = Me.SedeEc.Text & " " & Me.DCSedeAmm.Text
        If Not IsNothing.IsNt(C_Sede) Then Me.SedeEc.Text = Me.SedeEc.Text & " " & Me.DCSede.Text
    End Sub

    ''' <summary>
    ''' Opens the exchange-rate screen for the chosen project or office and period (as the closing
    ''' form's Button13 does).
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) _
        Handles Button13.Click
        ' A project or office chosen here is copied into the shared Id_Progetto and Id_sede before
        ' one of the exchange-rate forms is opened.
        If Not IsNt(C_Progetto) Then Id_Progetto = C_Progetto
        If Not IsNt(C_Sede) Then Id_sede = C_Sede
        ' A project takes precedence over any office. Every branch zeroes Id_Progetto and Id_sede
        ' after LoadForm and Hide, so they hold the chosen ids only while the target form is
        ' loading.
        If Not IsNt(Id_Progetto) Then

            TreatForms.LoadForm("CambiReportApplica", True)
            CambiReportApplica.DataInizio.Text = DataInizio.Text
            CambiReportApplica.DataFine.Text = DataFine.Text


            Me.Hide()


            Id_Progetto = 0
            Id_sede = 0
            Exit Sub
        End If
        ' With an office set, F_UsaUic decides which office form opens. Without an office, it
        ' decides which free form opens.
        If F_UsaUic() And Not IsNt(C_Sede) Then
            TreatForms.LoadForm("CambiApplicaUicSedi", True)
            CambiApplicaUicSedi.Datainizio.Text = DataInizio.Text
            CambiApplicaUicSedi.Datafine.Text = DataFine.Text
            Me.Hide()


            Id_Progetto = 0
            Id_sede = 0
            Exit Sub
        End If
        If Not IsNt(C_Sede) Then
            TreatForms.LoadForm("CambiApplicaInforEuroSedi", True)
            CambiApplicaInforEuroSedi.Datainizio.Text = DataInizio.Text
            CambiApplicaInforEuroSedi.Datafine.Text = DataFine.Text
            Me.Hide()


            Id_Progetto = 0
            Id_sede = 0
            Exit Sub
        End If

        If F_UsaUic() Then
            TreatForms.LoadForm("Cambi_ApplicaUICFree", True)
            Me.Hide()

            Id_Progetto = 0
            Id_sede = 0
        Else
            TreatForms.LoadForm("Cambi_ApplicaInforEuroFree", True)
            Me.Hide()

            Id_Progetto = 0
            Id_sede = 0
        End If

    End Sub

    Private Sub DataComboCee_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataComboCee.KeyUp

        ' Delete without Shift clears the code together with its mastro and group ids.
        If e.KeyCode = Keys.Delete And e.Shift = 0 Then
            C_idCodice = ""
            C_Mastro = 0
            C_GruppoCee = 0
            DataComboCee.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' A click on one of the view boxes (balances, analysis by badge) or on CheckTp shows the
    ''' view the boxes now ask for, as Command2 does; a change of Check13 or CheckAICS shows its
    ''' grid and column boxes as CheckAICS_Click does.
    ''' </summary>
    Private Sub Check13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check13.Click, CheckBoxAP.Click
        ' Clicking Check13 also raises its CheckStateChanged event, so a single click runs both
        ' Command2_Click and CheckAICS_Click.
        Command2_Click(eventSender, eventArgs)
    End Sub

    Private Sub CheckTp_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckTp.CheckedChanged
        ' The Visible test keeps changes made while the form is still hidden, such as during
        ' loading, from rebuilding the view.
        If Me.Visible Then Command2_Click(eventSender, eventArgs)
    End Sub

    Private Sub Check13_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check13.CheckStateChanged, CheckAICS.CheckStateChanged
        CheckAICS_Click(eventSender, eventArgs)
    End Sub
End Class
