' Event handlers for a movement-filter form. Site combos are refilled from elencosedi each time
' they get focus, and the Enter key walks focus through the fields. Module-level codes
' (C_SedeCompetenza, C_SedeAmm, C_SedeFiltra, C_Progetto, C_Conto, C_Valuta, C_gruppoMastro) carry
' the selections between handlers and into VisualizzaFiltri, View_StdFin and the Excel exports.
' Clicking a balance-grid cell writes account, project, site and currency into those codes and
' then refreshes the filters. Closing the form zeroes the codes so the next opening starts
' unfiltered.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its text is copied into ValutaEc on the statement tab and by the reconciliation export.
    ''' </summary>
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Its text is added to SedeEc only when C_Sede holds a value.
    ''' </summary>
    Public WithEvents DCSede As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' The filter codes are zeroed before Back_Form runs. On Error Resume Next lets the close
    ''' finish even if one assignment fails.
    ''' </summary>
    Private Sub MovimentiFiltri_Pd_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Id_conto = 0
        Id_SedeCompetenza = 0
        Id_Progetto = 0
        Id_Fornitore = 0
        N_Badge = Nothing
        C_SedeCompetenza = 0
        Id_SedeAmm = 0
        Id_Valuta = 0

        C_Conto = 0
        C_SedeCompetenza = 0
        C_SedeAmm = 0
        C_Valuta = 0
        C_gruppoMastro = 0

        Back_Form()
    End Sub

    Private Sub N_Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles N_Inizio.Enter
        'si iniziano a evidenziare i dati 
        With N_Inizio
            ' Selecting all of the text on entry means the first keystroke replaces the old number
            ' instead of appending to it.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub N_Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles N_Inizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (ASCII 13) moves focus to N_Fine only when IsNt is False for the current text;
        ' otherwise focus stays here.
        If KeyAscii = 13 Then
            If IsNt(N_Inizio.Text) = False Then N_Fine.Focus()
        End If
        ' KeyAscii is never changed, so the key reaches the box unchanged and is marked handled
        ' only if it was character 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub N_fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles N_Fine.Enter
        'si iniziano a evidenziare i dati 
        With N_Fine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub N_fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles N_Fine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            ' Same Enter rule as N_Inizio, but focus moves on to DataInizio.
            If IsNt(N_Fine.Text) = False Then DataInizio.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''''''''''''''''''''''''''''''' inizio COMBOBOX SEDE COMPETENZA '''''''''''''''''''''''''''''''''''
    Private Sub DCSedeComp_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSedeComp.SelectionChangeCommitted
        ' The chosen Idsede is stored in C_SedeCompetenza, which the statement tab and
        ' reconciliation export read. The text is set from the item so the box shows the city even
        ' after the list is reloaded.
        If DCSedeComp.SelectedValue Is Nothing Then Exit Sub
        C_SedeCompetenza = DCSedeComp.SelectedValue
        DCSedeComp.Text = DCSedeComp.GetItemText(DCSedeComp.SelectedItem)
        If IsNt(C_SedeCompetenza) Then Exit Sub

        DCSedeAmm.Focus()

    End Sub

    Private Sub DCSedeComp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSedeComp.Enter
        ' The list is rebuilt on every focus, so site changes in the database show up without
        ' reopening the form. C_SedeCompetenza is normalised first so CaricaValore below gets a
        ' number.
        If IsNt(C_SedeCompetenza) Then C_SedeCompetenza = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "


        If IsNt(C_Progetto) = False Then
            ' Project codes above 10000000 restrict the list to the site from Sede_progetto. For
            ' example, C_Progetto = 10000005 adds "where idsede = Sede_progetto(10000005)", while
            ' 500 leaves every site listed.
            If C_Progetto > 10000000 Then
                sql = sql & vbCrLf & " where idsede = " & Sede_progetto(C_Progetto)
            Else
                'In questo caso non faccio niente
            End If
        End If

        sql = sql & vbCrLf & " ORDER BY città"
        ' From here on, errors in loading or lookup are ignored silently, so a failed query leaves
        ' the combo as CaricaCB left it.
        On Error Resume Next
        Call CaricaCB(DCSedeComp, sql, "città", "Idsede")
        ' Reloading the list would lose the shown selection, so the city for the stored code is
        ' written back.
        DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        With DCSedeComp
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DCSedeComp_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeComp.KeyPress
        ' Enter re-shows the city for the committed code and moves on to DCSedeAmm. It does
        ' nothing while no code is set.
        If Asc(e.KeyChar) = 13 Then


            If IsNt(C_SedeCompetenza) Then Exit Sub
            DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            DCSedeAmm.Focus()
        End If
    End Sub
    ''''''''''''''''''''''''''''''' fine COMBOBOX SEDE COMPETENZA '''''''''''''''''''''''''''''''''''

    ''''''''''''''''''''''''''''''' inizio COMBOBOX SEDE AMMINISTRATIVA '''''''''''''''''''''''''''''''''''
    Private Sub DCSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSedeAmm.SelectionChangeCommitted
        If DCSedeAmm.SelectedValue Is Nothing Then Exit Sub
        ' Holds the administrative site that TabPage6 and Command24 append to SedeEc.
        C_SedeAmm = DCSedeAmm.SelectedValue
        DCSedeAmm.Text = DCSedeAmm.GetItemText(DCSedeAmm.SelectedItem)
        If IsNt(C_SedeAmm) Then Exit Sub
        Command2.Focus()
    End Sub

    Private Sub DCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSedeAmm.Enter

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "


        If IsNt(C_Progetto) = False Then
            ' Same project-based site restriction as DCSedeComp_Enter.
            If C_Progetto > 10000000 Then
                sql = sql & vbCrLf & " where idsede = " & Sede_progetto(C_Progetto)
            Else
                'In questo caso non faccio niente
            End If
        End If


        sql = sql & vbCrLf & " ORDER BY città"
        On Error Resume Next
        Call CaricaCB(DCSedeAmm, sql, "città", "Idsede")

        ' Unlike the competence combo, the code here is normalised only after the list has been
        ' loaded.
        If IsNt(C_SedeAmm) Then C_SedeAmm = 0
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)

        With DCSedeAmm
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub DCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            ' Enter only re-shows and advances to Command2 when a site code is present.
            If IsNt(C_SedeAmm) Then Exit Sub
            DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
            Command2.Focus()
        End If
    End Sub
    ''''''''''''''''''''''''''''''' fine COMBOBOX SEDE AMMINISTRATIVA '''''''''''''''''''''''''''''''''''

    Private Sub AvereRendiconto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AvereRendiconto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            ' Numeric text is passed through ControllaVirgola in the copy NomeConto and then shown
            ' with two decimals. Non-numeric text becomes zero with two decimals, in the current
            ' locale's format.
            If IsNumeric(AvereRendiconto.Text) Then
                Dim NomeConto As String = AvereRendiconto.Text
                ControllaVirgola(NomeConto)
                AvereRendiconto.Text = FormatNumber(NomeConto, 2)
            Else
                AvereRendiconto.Text = FormatNumber(0, 2)
            End If
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub DCSedeAmm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCSedeAmm.KeyUp
        ' Delete clears the administrative site only when Shift is not held.
        If (e.KeyCode = Keys.Delete) And (e.Shift = False) Then
            C_SedeAmm = 0
            DCSedeAmm.Text = ""
        End If
    End Sub

    Private Sub DCSedeComp_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCSedeComp.KeyUp
        ' Unlike DCSedeAmm, Delete clears the competence site whether or not Shift is held.
        If (e.KeyCode = Keys.Delete) Then
            C_SedeCompetenza = 0
            DCSedeComp.Text = ""
        End If
    End Sub

    Private Sub TabControl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        VisualizzaFiltri()
    End Sub

    ''' <summary>
    ''' C_SedeFiltra and an end date are both required. The period then starts on 1 January of the
    ''' year of F_DataEsercizio, so a fiscal date in any month of year Y gives 1 January of Y.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsNt(C_SedeFiltra) Then
            MsgBox("Scegli la sede")
            Exit Sub
        End If
        If IsNt(DataFine.Text) Then
            MsgBox("Scegli le date")
            Exit Sub
        End If
        Dim EseguiFullScan As Boolean = False
        ' CheckBox4 being checked turns on the full-scan option passed to View_StdFin.
        If CheckBox4.CheckState = 1 Then
            EseguiFullScan = True
        End If

        ' NCol is reset before View_StdFin runs, so the shared counter starts from zero for each
        ' build.
        NCol = 0


        Dim DataMinimaEs As Date
        DataMinimaEs = DateSerial(Year(F_DataEsercizio()), 1, 1)



        ' CDate raises on end-date text that is not a date, and this handler has no error trap.
        Call View_StdFin(C_SedeFiltra, DataMinimaEs, CDate(DataFine.Text), EseguiFullScan)
        ' RidimensionaSaldiBanche runs only after View_StdFin has built the view.
        Call RidimensionaSaldiBanche()

    End Sub

    Private Sub ComboBox1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectionChangeCommitted
        If ComboBox1.SelectedValue Is Nothing Then Exit Sub
        ' C_SedeFiltra is the site required by Button1. ComboBox1.Text also becomes part of the
        ' export title in Button2.
        C_SedeFiltra = ComboBox1.SelectedValue
        ComboBox1.Text = ComboBox1.GetItemText(ComboBox1.SelectedItem)
        If IsNt(C_SedeFiltra) Then Exit Sub
        DCSedeAmm.Focus()

    End Sub
    Private Sub ComboBox1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboBox1.Enter

        ' Unlike the other site combos, this list is never narrowed by project.
        If IsNt(C_SedeFiltra) Then C_SedeFiltra = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        On Error Resume Next
        Call CaricaCB(ComboBox1, sql, "città", "Idsede")

        ComboBox1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeFiltra)

        With ComboBox1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(C_SedeFiltra) = False Then
                ComboBox1.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeFiltra)
                DCSedeAmm.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports DataGrid3 through the clipboard into the ExpForm workbook. The handler overwrites
    ''' whatever the clipboard held. Errors show a message and Resume Next continues with the
    ''' following statement.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        On Error GoTo Errore
        If DataGrid3 Is Nothing Then MsgBox("Error - Datagrid is Nothing") : Exit Sub
        Dim titolo As String

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")


        ' All cells are selected so GetClipboardContent copies the whole grid, which is then
        ' pasted from A1.
        DataGrid3.SelectAll()
        System.Windows.Forms.Clipboard.SetDataObject(DataGrid3.GetClipboardContent())
        xlSheet("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4

        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        ' Column A of the pasted block is removed, shifting the rest left before saving.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        titolo = "Saldi Fin" & ComboBox1.Text
        Call SalvaXls(titolo)

        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub DataGrid3_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid3.CellClick
        ' The first two grid columns are not data columns: column index 5 maps to col3 of the
        ' per-PC Journal table, and indexes 0 and 1 exit.
        Dim NumeroColonna As Integer = e.ColumnIndex - 2

        If NumeroColonna < 0 Then Exit Sub

        With rrcd0
            ' The table name includes NomePc, so each workstation reads its own Journal…CP table.
            ' Only the first row's value is taken as C_Conto.
            .Open("Select col" & NumeroColonna & " from Journal" & NomePc & "CP", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                C_Conto = .Fields(0).Value
            End If
            .Close()
        End With
        C_Progetto = Id_Progetto
        C_SedeAmm = Nothing
        C_Valuta = Nothing

        ' Project, site and currency come from the current row's named cells, which replaces the
        ' values assigned just above.
        C_Progetto = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idProgetto").Value
        C_SedeAmm = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idsede").Value
        C_Valuta = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idValuta").Value

        ' Setting CheckState in code does not raise Click, so CheckBox7_Click's clearing of
        ' CheckBox5 and CheckBox6 does not run here.
        Check7.CheckState = 1
        VisualizzaFiltri()
    End Sub

    Private Sub TabPage5_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabPage5.MouseDoubleClick
        DataGrid1.Visible = False
        DataGrid2.Visible = False
        DataGrid3.Visible = True
    End Sub

    ''' <summary>
    ''' Radio buttons 0–2 load lists with CaricaBItem, 3–4 with CaricaPConti, and each then
    ''' refreshes the filters.
    ''' </summary>
    Private Sub RadioButton0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton0.Click
        Call CaricaBItem()
        VisualizzaFiltri()
    End Sub

    Private Sub RadioButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        Call CaricaBItem()
        VisualizzaFiltri()
    End Sub

    Private Sub RadioButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        Call CaricaBItem()
        VisualizzaFiltri()
    End Sub

    Private Sub RadioButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        Call CaricaPConti()
        VisualizzaFiltri()
    End Sub

    Private Sub RadioButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton4.Click
        Call CaricaPConti()
        VisualizzaFiltri()
    End Sub

    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        CreaQueryBilanciExtra()
    End Sub

    Private Sub CheckBox8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox8.Click
        ' CheckBox8 and CheckBox10 exclude each other, but only when a click checks one of them.
        ' Unchecking leaves the other alone.
        If CheckBox8.CheckState = 1 Then
            CheckBox10.CheckState = 0

        End If

    End Sub

    Private Sub CheckBox10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox10.Click
        If CheckBox10.CheckState = 1 Then
            CheckBox8.CheckState = 0

        End If
    End Sub

    Private Sub CheckBox5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.Click

        ' Escluso is True only while CheckBox5 is checked. CheckBox6 clears it and CheckBox7
        ' leaves it as it was.
        Escluso = False
        If CheckBox5.CheckState = 1 Then
            Escluso = True
            CheckBox6.CheckState = 0
            CheckBox7.CheckState = 0
        End If
    End Sub

    Private Sub CheckBox6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.Click
        Escluso = False

        If CheckBox6.CheckState = 1 Then
            CheckBox5.CheckState = 0
            CheckBox7.CheckState = 0
        End If
    End Sub

    Private Sub CheckBox7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox7.Click

        If CheckBox7.CheckState = 1 Then
            CheckBox5.CheckState = 0
            CheckBox6.CheckState = 0
        End If
    End Sub

    Private Sub CheckBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
        If CheckBox1.CheckState = 1 Then
            CheckBox9.CheckState = 0

        End If
    End Sub

    ''' <summary>
    ''' This pair uses CheckedChanged for CheckBox9, so the code change made in CheckBox1_Click also
    ''' fires it. With state 0 it does nothing.
    ''' </summary>
    Private Sub CheckBox9_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox9.CheckedChanged
        If CheckBox9.CheckState = 1 Then
            CheckBox1.CheckState = 0

        End If
    End Sub


    Private Sub TabPage4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage4.Click
        DataGrid3.Visible = True
        DataGrid2.Visible = False
        DataGrid1.Visible = False
    End Sub

    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Conto.Enter
        Conto.Text = DataConti.Text
    End Sub

    ''' <summary>
    ''' Builds the statement summary from the main tab's fields. SedeEc joins competence,
    ''' administrative and general site texts with spaces for each code that is set, so it can start
    ''' with a space when no competence site is set.
    ''' </summary>
    Private Sub TabPage6_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage6.Enter
        On Error Resume Next
        Conto.Text = DataConti.Text
        DataInizio1.Text = DataInizio.Text
        DataFine1.Text = DataFine.Text
        ValutaEc.Text = DCValute.Text
        SedeEc.Text = ""
        If IsNt(C_SedeCompetenza) = False Then SedeEc.Text = DCSedeComp.Text
        If IsNt(C_SedeAmm) = False Then SedeEc.Text = SedeEc.Text & " " & DCSedeAmm.Text
        If IsNt(C_Sede) = False Then SedeEc.Text = SedeEc.Text & " " & DCSede.Text

    End Sub

    ''' <summary>
    ''' Reconciliation export. It needs an account, both dates and C_gruppoMastro, and exits
    ''' silently when any is missing. The "Movimenti" and "MovimentiNonSpuntati" sheets are filled
    ''' from RSet_Conciliazione with True and False, then the "Conciliazione" summary sheet is
    ''' filled.
    ''' </summary>
    Private Sub Command24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command24.Click
        On Error GoTo Errore

        Dim DataMinimaEs As Date
        ' Here the lower bound is F_DataEsercizio itself, not 1 January of its year as in
        ' Button1_Click.
        DataMinimaEs = F_DataEsercizio()
        Dim D1, D2 As Date

        Conto.Text = DataConti.Text
        DataInizio1.Text = DataInizio.Text
        DataFine1.Text = DataFine.Text
        ValutaEc.Text = DCValute.Text
        SedeEc.Text = ""

        If IsNt(Conto.Text) Then Exit Sub
        If IsNt(DataInizio1.Text) Then Exit Sub
        If IsNt(DataFine1.Text) Then Exit Sub
        If IsNt(C_gruppoMastro) Then Exit Sub


        If IsNt(C_SedeCompetenza) = False Then SedeEc.Text = DCSedeComp.Text
        If IsNt(C_SedeAmm) = False Then SedeEc.Text = SedeEc.Text & " " & DCSedeAmm.Text
        ' Unlike TabPage6_Enter, a general site replaces SedeEc instead of being appended to it.
        If IsNt(C_Sede) = False Then SedeEc.Text = DCSede.Text
        ' With a currency code set, ValutaEc is prefixed by the site text, and that combined text
        ' also ends up in the file name.
        If IsNt(C_Valuta) = False Then ValutaEc.Text = SedeEc.Text & " " & DCValute.Text

        ' With Option Strict Off the texts convert to dates implicitly. Text that is not a date
        ' jumps to Errore before Excel is opened.
        D1 = DataInizio1.Text
        D2 = DataFine1.Text

        GetExcel(NomeFolderTemp & "\ConciliazioneBanche.xlsx")
        MyXl.Application.Visible = True
        MyXl.Application.Worksheets("Movimenti").Select()
        sql = ""

        ' Row 1 of each detail sheet shows the Budgetitem and Dettagli of the selected group from
        ' gruppicoge.
        MyXl.Application.Cells(1, 2).Value = CaricaValore("gruppicoge", "Budgetitem", "Idgruppo", C_gruppoMastro)
        MyXl.Application.Cells(1, 3).Value = CaricaValore("gruppicoge", "Dettagli", "Idgruppo", C_gruppoMastro)

        MyXl.Application.Cells(2, 3).Value = "From " & DataInizio1.Text & " to " & DataFine1.Text
        Dim rSet As String


        rSet = RSet_Conciliazione(True, D1, D2, DataMinimaEs)
        Call ExportRsetInXls("A5", rSet)

        FocusSheet("MovimentiNonSpuntati")
        MyXl.Application.Cells(1, 2).Value = CaricaValore("gruppicoge", "Budgetitem", "Idgruppo", C_gruppoMastro)
        MyXl.Application.Cells(1, 3).Value = CaricaValore("gruppicoge", "Dettagli", "Idgruppo", C_gruppoMastro)
        MyXl.Application.Cells(2, 3).Value = "From " & DataInizio1.Text & " to " & DataFine1.Text
        rSet = RSet_Conciliazione(False, D1, D2, DataMinimaEs)

        Call ExportRsetInXls("A5", rSet)

        FocusSheet("Conciliazione")


        MyXl.Application.Cells(2, 2).Value = Conto.Text
        MyXl.Application.Cells(4, 2).Value = DataFine1.Text
        MyXl.Application.Cells(4, 2).Value = DataFine1.Text
        MyXl.Application.Cells(5, 2).Value = ValutaEc.Text
        MyXl.Application.Cells(6, 2).Value = SedeEc.Text

        ' The closing balance is taken from the SaldoFinale box as shown, not recalculated.
        MyXl.Application.Cells(10, 4).Value = SaldoFinale.Text

        ' Excel is hidden again before SalvaXls runs.
        MyXl.Application.Visible = False

        Dim NomeFile As String
        NomeFile = "Reconciliation_"
        ' Only the first 40 characters of the account text go through Controlla_stringa into the
        ' name, followed by the currency text when present.
        NomeFile &= Controlla_stringa(Mid(Conto.Text, 1, 40))
        If IsNt(ValutaEc.Text) = False Then
            NomeFile = NomeFile & ValutaEc.Text
        End If
        Call SalvaXls(NomeFile)

        Exit Sub
' After the message the sub ends without Resume, so every step after the failing one is skipped
' and the workbook stays as far as it got.
Errore:
        MsgBox(Err.Description)

    End Sub

End Class
