' Shows balances of non-reported charges: one grid row per account, or per account and project,
' summed from partitadoppia and filtered by account, project and date range. Check1 chooses the
' query. When it is checked, RidimensionaCheck groups by account only. Otherwise Ridimensiona also
' groups by project. Each handler that edits a filter ends by calling one of the two, so the grid
' reloads at once. The filters live in state shared across handlers: Id_conto (account),
' C_Progetto (project), and the date text boxes. Double-clicking a row and Command1 hand over to
' other forms and then hide this one.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports ADODB
Imports Microsoft.Office.Core
Friend Class VisualizzaSaldiOneriNR
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Result set bound to DataGrid1; each reload replaces it with a new DataTable rather than
    ''' reusing it.
    ''' </summary>
    Public WithEvents Elenco As DataTable = New DataTable
    ''' <summary>
    ''' Set by Formatta_data in the date KeyPress handlers; False means the typed date was rejected.
    ''' </summary>
    Dim valida As Boolean
    Dim Command As SqlCommand = New SqlCommand()
    ''' <summary>
    ''' Keeps the SQL text of the most recent grid load.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Scroll position and selected row index saved on double-click; only RidimensionaCheck uses
    ''' them to restore the view after a reload.
    ''' </summary>
    Dim PosStart1, PosDgv1 As Double
    ''' <summary>
    ''' Selected project id, used as the idprogettorendiconto filter; set to 0 when cleared with
    ''' Backspace, or when IsNt reports it empty.
    ''' </summary>
    Dim C_Progetto As Double
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")


    ''' <summary>
    ''' Toggling Check1 switches between the per-account query (RidimensionaCheck) and the
    ''' per-account-and-project query (Ridimensiona).
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaCheck()
        Else
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Check2 only changes the HAVING clause, so the reload still follows Check1's state to pick
    ''' the query.
    ''' </summary>
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaCheck()
        Else
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Opens the movimenti_contiNR form and copies only non-empty dates into MovimentiFiltri_Pd's
    ''' date boxes before hiding this form.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        LoadForm("movimenti_contiNR", True)

        If Not IsNt(Datainizio.Text) Then
            MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
        End If
        If Not IsNt(Datafine.Text) Then
            MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
        End If
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Exports the grid to the ExpForm sheet of ExpForm.xlsx in the temp folder by way of the
    ''' clipboard, then saves the workbook under this form's name.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If


        Dim Nome_Ds_senza_path As String

        Nome_Ds_senza_path = NomeFolderTemp & "\ExpForm.xlsx"
        ' The workbook is opened and made visible before pasting, so the user sees the sheet as it
        ' fills.
        GetExcel(Nome_Ds_senza_path)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        ' Get the DataGridView to copy to the clipboard.
        DataGrid1.SelectAll()
        ' GetClipboardContent covers the cells selected by SelectAll; if it returns Nothing,
        ' nothing is pasted but the formatting and save steps still run.
        Dim ContenutoGriglia As System.Windows.Forms.DataObject = DataGrid1.GetClipboardContent()
        If Not ContenutoGriglia Is Nothing Then
            Clipboard.SetDataObject(ContenutoGriglia)
            ' Paste the data into the worksheet.
            xlSheet.Range("A1").Activate()
            xlSheet.Paste()
        End If

        ' Formatting is applied to the whole sheet after pasting, so row heights and column widths
        ' fit the pasted data.
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        ' Removes the first worksheet column from the pasted block and shifts the remaining
        ' columns into its place.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=-4159)

        ' The variable is reused here to hold the save name, which is the form's Name and not the
        ' temp path.
        Nome_Ds_senza_path = Me.Name
        SalvaXls(Nome_Ds_senza_path)

    End Sub
    ''' <summary>
    ''' Choosing an account from the list stores its id in Id_conto and reloads the grid filtered to
    ''' that account.
    ''' </summary>
    Private Sub DataBItem_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DataBItem.SelectionChangeCommitted
        If DataBItem.SelectedValue Is Nothing Then

        Else
            Id_conto = DataBItem.SelectedValue
            DataBItem.Text = DataBItem.GetItemText(DataBItem.SelectedItem)
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaCheck()
            Else
                Ridimensiona()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces the current account name.
    ''' </summary>
    Private Sub DataBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataBItem.Enter
        DataBItem.Select(0, Len(DataBItem.Text))
    End Sub
    ''' <summary>
    ''' Enter or Tab reloads the grid with the current Id_conto; the typed text itself is not used
    ''' as a filter.
    ''' </summary>
    Private Sub DataBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataBItem.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            On Error Resume Next
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaCheck()
            Else
                Ridimensiona()
            End If
        End If
    End Sub

    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Plain Backspace clears the account filter: with Id_conto at 0, the reload shows all accounts
    ''' again.
    ''' </summary>
    Private Sub DataBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataBItem.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Back And eventArgs.Shift = 0 Then
            On Error Resume Next
            Id_conto = 0
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaCheck()
            Else
                Ridimensiona()
            End If

        End If
    End Sub


    ''' <summary>
    ''' Double-clicking a row opens the Scegli_date form for that row's account, but only when the
    ''' user passes the IdContoLeggi check and AB_Progetta is set.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' Saved here so that a later RidimensionaCheck can scroll back to this row and reselect
        ' it.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' Rows without an idconto value stop here, so the globals below keep their previous
        ' values.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value) Then Exit Sub
        Id_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
        Variabile_passaggio = Id_conto
        Variabile_passaggio1 = Conto_Collegato(Variabile_passaggio)

        ' When IdContoLeggi returns True for the account and its linked account from
        ' Conto_Collegato, a not-allowed warning is shown and the form stays open.
        If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
            MsgBox(S_WarnNonConsentito())
            Exit Sub
        End If
        If Not AB_Progetta Then Exit Sub
        Me.Cursor = Cursors.AppStarting
        ' Id_Scelta and the Variabile_passaggio values are set before LoadForm, and this form is
        ' hidden after it.
        Id_Scelta = 44
        LoadForm("Scegli_date", True)
        Me.Hide()

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter
        With Datafine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (key code 13) validates the end date and reloads the grid; other keys pass through
    ''' unchanged.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If Not IsNt(Datafine.Text) Then

                Val_Data = Datafine.Text
                ' Formatta_data works on Val_Data and reports through valida; when valid, the
                ' normalized text is written back into the box.
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    Datafine.SelectionStart = 0
                    Datafine.SelectionLength = Len(Datafine.Text)
                    Datafine.Focus()
                Else
                    Datafine.Text = Val_Data
                    Datafine.Text = Val_Data
                End If

            End If

            ' The grid reloads on Enter even when the date was rejected; the query then uses
            ' whatever text is in the box.
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaCheck()
            Else
                Ridimensiona()
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Every time the start-date box gets focus, both date boxes are overwritten with the latest
    ''' and earliest datatransazione found in partitadoppia. Errors are ignored, so a failed query
    ''' leaves the boxes as they were.
    ''' </summary>
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
        On Error Resume Next
        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        cmdByRoyalty.CommandTimeout = 0
        ' Uses the ADODB recordset rrcd0 on cn, not the SqlClient connection the grid uses; it is
        ' closed before reopening for the second query.
        rrcd0.Open("select max(datatransazione) as Datareport from partitadoppia", cn, CursorTypeEnum.adOpenKeyset _
     , LockTypeEnum.adLockPessimistic)
        ' The max date goes into Datafine, and the min query below fills Datainizio.
        If Not IsNt(rrcd0.Fields("DataReport").Value) And Not rrcd0.EOF Then
            Datafine.Text = CDate(rrcd0.Fields("DataReport").Value)

        End If
        rrcd0.Close()
        ' Reopened on the same recordset object, so the Close above is needed first.
        rrcd0.Open("select min(datatransazione) as Datareport from partitadoppia", cn, CursorTypeEnum.adOpenKeyset _
            , LockTypeEnum.adLockPessimistic)
        If Not IsNt(rrcd0.Fields("DataReport").Value) And Not rrcd0.EOF Then
            Datainizio.Text = CDate(rrcd0.Fields("DataReport").Value)

        End If
        rrcd0.Close()
        With Datainizio
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Same Enter handling as Datafine_KeyPress, except that a valid start date moves focus on to
    ''' Datafine.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If Not IsNt(Datainizio.Text) Then

                Val_Data = Datainizio.Text

                Formatta_data(Val_Data, valida)

                If valida = False Then
                    Datainizio.SelectionStart = 0
                    Datainizio.SelectionLength = Len(Datainizio.Text)
                    Datainizio.Focus()
                Else
                    Datainizio.Text = Val_Data
                    Datainizio.Text = Val_Data
                    Datafine.Focus()
                End If
            End If

            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaCheck()
            Else
                Ridimensiona()
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Stores the chosen project id, shows its titolobreve looked up from progetti, then reloads
    ''' the grid filtered to that project.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        If DcProgettoL.SelectedValue Is Nothing Then

        Else
            C_Progetto = DcProgettoL.SelectedValue

            DcProgettoL.Text = CStr(DcProgettoL.GetItemText(DcProgettoL.SelectedItem))

            If Not IsNt(C_Progetto) Then

                ' Replaces the list's display text with the stored title for the id, so the box
                ' shows exactly what is saved in progetti.
                DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            End If
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaCheck()
            Else
                Ridimensiona()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Fills the project list with all projects by short title, then shows the title of the current
    ''' C_Progetto.
    ''' </summary>
    Private Sub CaricaDcProgettiL()

        If IsNt(C_Progetto) Then C_Progetto = 0

        sql = "Select id,titolobreve from progetti order by titolobreve"
        CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
        On Error Resume Next
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
    End Sub

    ''' <summary>
    ''' Entering the box shows the title for C_Progetto again, discarding any partial typing, and
    ''' selects it for replacement.
    ''' </summary>
    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        If IsNt(C_Progetto) Then C_Progetto = 0
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        With DcProgettoL
            DcProgettoL.Select(0, Len(DcProgettoL.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter reloads the grid with the current C_Progetto; the typed text is not itself a filter.
    ''' </summary>
    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Then
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaCheck()
            Else
                Ridimensiona()
            End If
        End If
    End Sub

    ''' <summary>
    ''' F8 narrows the project list to titles containing the typed text; Backspace clears the
    ''' project filter.
    ''' </summary>
    Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo S1
            End If
            sql = sql & vbCrLf & " and "
S1:
            ' The typed text goes through Controlla_Likestringa before being put between %
            ' wildcards. For example, typing "acqua" lists every title containing "acqua".
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgettoL.Text) & "%' "
            sql = sql & vbCrLf & "  order by titolobreve"
            CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With DcProgettoL
                .Select(0, Len(.Text))
            End With
        End If


        ' Setting C_Progetto to 0 matches the value used on load when no project is chosen, so the
        ' reload drops the project filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Back And eventArgs.Shift = 0 Then
            On Error Resume Next
            C_Progetto = 0
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                RidimensionaCheck()
            Else
                Ridimensiona()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Order matters: labels are translated first, then the account filter is reset and both lists
    ''' are filled, and only then is the grid loaded using those filters.
    ''' </summary>
    Private Sub VisualizzaSaldiOneriNR_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormVisualizzaSaldiOneriNR()

        Id_conto = 0
        CaricaDcBItems()

        CaricaDcProgettiL()
        On Error Resume Next
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaCheck()
        Else
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Fills the account list with only the accounts that have rows in partitadoppia under the same
    ''' fixed conditions as the grid queries. Each item shows NomeConto and ContoReport joined with
    ''' a space.
    ''' </summary>
    Private Sub CaricaDcBItems()


        If IsNt(Id_Progetto) Then Id_Progetto = 0
        sql = " SELECT   "
        sql += vbCrLf & " partitadoppia.IDConto, "
        sql += vbCrLf & " conti.NomeConto + ' ' +    conti.ContoReport as nomeconto"
        sql += vbCrLf & " FROM partitadoppia "
        sql += vbCrLf & "  INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto "
        sql += vbCrLf & " Where "
        ' These fixed conditions are repeated in both grid queries, so the list offers only
        ' accounts the grid can show.
        sql += vbCrLf & " conti.IDprogetto = 10000001 and conti.idmastro = 4 and partitadoppia.idprogettorendiconto > 10000001 "
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " partitadoppia.IDConto, "
        sql += vbCrLf & " conti.NomeConto + ' ' +    conti.ContoReport"

        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " conti.NomeConto + ' ' +    conti.ContoReport"

        ' The display member is NomeConto, the alias of the joined name, and the value member is
        ' idconto.
        CaricaCB(DataBItem, sql, "NomeConto", "idconto")
        On Error Resume Next
        DataBItem.Text = CaricaValore("conti", "conti.NomeConto + ' ' +    conti.ContoReport", "idconto", Id_conto)


    End Sub

    ''' <summary>
    ''' Builds and runs the per-account query, binds the result to DataGrid1 with auto-filter
    ''' headers, then restores the scroll position and row saved by the last double-click.
    ''' </summary>
    Private Sub RidimensionaCheck()
        On Error Resume Next
        Me.Cursor = Cursors.AppStarting

        ' The query text goes into the shared sql variable, which CaricaCB calls elsewhere also
        ' use; it is rebuilt from scratch here.
        sql = " SELECT   "
        sql += vbCrLf & " partitadoppia.IDConto, "
        sql += vbCrLf & " conti.ContoReport,"
        sql += vbCrLf & " conti.NomeConto, "

        ' Each balance is deposits minus withdrawals summed over all matching rows. For example,
        ' rows with 100 and 50 deposited and 30 withdrawn give a Saldo of 120.
        sql += vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [Saldo in Valuta], "
        sql += vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) As [Saldo in Euro] "

        sql += vbCrLf & " FROM partitadoppia "
        sql += vbCrLf & "  INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto "
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.IDprogetto = 10000001 and conti.idmastro = 4 and partitadoppia.idprogettorendiconto > 10000001 "

        ' Adds the account filter unless IsNt(Id_conto) is true; the where keyword is already in
        ' the text, so the condition is joined with and.
        If Not IsNt(Id_conto) Then


            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S10
            End If
            sql += vbCrLf & " and "
S10:

            sql += vbCrLf & " partitadoppia.IDCONTO = " & CStr(Id_conto)

        End If


        ' Project filter on idprogettorendiconto, put in parentheses so it joins the preceding and
        ' chain cleanly.
        If Not IsNt(C_Progetto) Then

            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S30
            End If
            sql += vbCrLf & " and "
S30:
            sql = sql & vbCrLf & " (idprogettorendiconto= " & C_Progetto & ")"
        End If


        ' Date handling covers three cases: start only (after the start), both (between the two),
        ' and end only. With neither date, no date condition is added.
        If Not IsNt(Datainizio.Text) And IsNt(Datafine.Text) Then

            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S40
            End If
            sql += vbCrLf & " and "
S40:

            sql += vbCrLf & " datatransazione > " & MaggioreStringaData(CDate(Datainizio.Text))

        End If

        ' Both dates are inclusive bounds formatted by StringaData.
        If Not IsNt(Datainizio.Text) And Not IsNt(Datafine.Text) Then

            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S50
            End If
            sql += vbCrLf & " and "
S50:

            sql += vbCrLf & " datatransazione between " & StringaData(CDate(Datainizio.Text))


            sql += vbCrLf & " and " & StringaData(CDate(Datafine.Text))


        ElseIf IsNt(Datainizio.Text) And Not IsNt(Datafine.Text) Then
            ' End date only: the filter is added only when the text parses as a date, and the
            ' range starts at the beginning of a year, not at the earliest transaction.
            If IsDate(Datafine.Text) Then

                If InStr(1, LCase(sql), "where") <> 0 Then
                Else
                    sql += vbCrLf & " where "
                    GoTo S60
                End If
                sql += vbCrLf & " and "
S60:
                ' If the end date falls in a later year than F_DataBilancio(), the range starts at
                ' MinoreStringaData of that date. Otherwise it starts on the first of January of
                ' the end date's own year.
                If DatePart("yyyy", CDate(Datafine.Text)) > DatePart("yyyy", F_DataBilancio()) Then

                    sql += vbCrLf & " (datatransazione between " & MinoreStringaData(F_DataBilancio())
                    sql += vbCrLf & " and" & StringaData(CDate(Datafine.Text))
                    sql += vbCrLf & " )"

                Else
                    ' DateSerial builds the first of January of the end date's year, so the
                    ' balance covers that year only.
                    sql += vbCrLf & " (datatransazione between " & StringaData(DateSerial(DatePart("yyyy", CDate(Datafine.Text)), 1, 1))
                    sql += vbCrLf & " and" & StringaData(CDate(Datafine.Text))
                    sql += vbCrLf & " )"
                End If
            End If

        End If
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " partitadoppia.IDConto, "
        sql += vbCrLf & " conti.NomeConto, "
        sql += vbCrLf & " conti.ContoReport "
        ' With Check2 checked, accounts whose euro balance sums to exactly zero are dropped. For
        ' example, rows of +50 and -50 cancel out and the account disappears.
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " having not SUM(EuroDepositi - EuroPrelievi)  =0 "
        End If

        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " conti.ContoReport,"
        sql += vbCrLf & " conti.NomeConto "

        Me.Cursor = Cursors.AppStarting
        ' From here, an error shows its message and Resume Next continues with the following
        ' statement, so the grid setup still runs after a failed query.
        On Error GoTo ConricaImpegniRic_Error
        Apri_Cs()

        ' A new table replaces the previous one; Load then fills it from the reader.
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        ' Binding through a BindingSource lets DataGridViewAutoFilterColumnHeaderCell filter the
        ' rows.
        Dim FrmBindingSource = New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = FrmBindingSource
        If Not DataGrid1.DataSource Is Nothing Then

            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter cell; this must happen after DataSource
                ' is set, because the columns only exist then.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        ' The connection and command are closed once the data sits in Elenco, so the grid does not
        ' depend on an open reader.
        Cs_close(cs, Command)


        DataGrid1.ReadOnly = True
        On Error Resume Next
        Me.Cursor = Cursors.Default
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        ' Column positions follow the SELECT order: 0 IDConto (hidden), 1 ContoReport, 2
        ' NomeConto, 3 and 4 the two balances.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(2).Width = 250
        DataGrid1.Columns(3).HeaderText = "Saldo in Valuta"
        DataGrid1.Columns(4).HeaderText = "saldo in €"

        For i = 3 To 4

            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        Me.Cursor = Cursors.Default
        On Error Resume Next
        ' Scrolls back to the saved first row and selects the saved row, so after a return from
        ' the double-click target the user is on the same account.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True

        End If
        TraduciFormDataGrid_VisualizzaSaldiOneriNR()

        Exit Sub
' Shows the error text and resumes at the statement after the one that failed.
ConricaImpegniRic_Error:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Same steps as RidimensionaCheck, but each row is an account and project pair, adding the
    ''' project short title as column 5; this variant does not restore the saved scroll position.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next
        Me.Cursor = Cursors.AppStarting

        sql = " SELECT   "
        sql += vbCrLf & " partitadoppia.IDConto, "
        sql += vbCrLf & " conti.ContoReport,"
        sql += vbCrLf & " conti.NomeConto, "

        sql += vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [Saldo in Valuta], "
        sql += vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) As [Saldo in Euro], "
        sql += vbCrLf & " progetti.titolobreve"

        sql += vbCrLf & " FROM partitadoppia "
        sql += vbCrLf & "  INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto "
        ' LEFT JOIN keeps rows whose idprogettorendiconto has no match in progetti; those rows
        ' group under an empty title.
        sql += vbCrLf & "  left JOIN progetti ON progetti.ID = partitadoppia.Idprogettorendiconto "
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.IDprogetto = 10000001 and conti.idmastro = 4 and partitadoppia.idprogettorendiconto > 10000001 "

        If Not IsNt(Id_conto) Then


            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S1
            End If
            sql += vbCrLf & " and "
S1:

            sql += vbCrLf & " partitadoppia.IDCONTO = " & CStr(Id_conto)

        End If


        If Not IsNt(C_Progetto) Then

            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S3
            End If
            sql += vbCrLf & " and "
S3:
            ' Unlike RidimensionaCheck, this condition has no parentheses; it makes no difference
            ' because every condition is joined with and.
            sql = sql & vbCrLf & " idprogettorendiconto= " & C_Progetto
        End If

        If Not IsNt(Datainizio.Text) And IsNt(Datafine.Text) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S4
            End If
            sql += vbCrLf & " and "
S4:

            sql += vbCrLf & " datatransazione > " & MaggioreStringaData(CDate(Datainizio.Text))

        End If

        If Not IsNt(Datainizio.Text) And Not IsNt(Datafine.Text) Then

            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S2
            End If
            sql += vbCrLf & " and "
S2:

            sql += vbCrLf & " datatransazione between " & StringaData(CDate(Datainizio.Text))


            sql += vbCrLf & " and " & StringaData(CDate(Datafine.Text))


        ElseIf IsNt(Datainizio.Text) And Not IsNt(Datafine.Text) Then

            If InStr(1, sql, "where") <> 0 Then
            Else
                sql += vbCrLf & " where "
                GoTo S5
            End If
            sql += vbCrLf & " and "
S5:
            ' End date only: here the filter is every transaction before MinoreStringaData(end)
            ' with no lower bound, unlike the yearly range in RidimensionaCheck.
            sql += vbCrLf & " datatransazione < " & MinoreStringaData(CDate(Datafine.Text))

        End If
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " partitadoppia.IDConto, "
        sql += vbCrLf & " conti.NomeConto, "
        sql += vbCrLf & " conti.ContoReport, "
        sql += vbCrLf & " progetti.titolobreve "

        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql += vbCrLf & " having not SUM(EuroDepositi - EuroPrelievi)  =0 "
        End If

        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " conti.ContoReport,"
        sql += vbCrLf & " conti.NomeConto, "
        sql += vbCrLf & " progetti.titolobreve "

        Me.Cursor = Cursors.AppStarting
        On Error GoTo ConricaImpegniRic_Error
        Apri_Cs()

        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim FrmBindingSource = New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = FrmBindingSource
        If Not DataGrid1.DataSource Is Nothing Then

            For Each col As DataGridViewColumn In DataGrid1.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)


        DataGrid1.ReadOnly = True
        On Error Resume Next
        Me.Cursor = Cursors.Default
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        ' Same layout as RidimensionaCheck plus the account report column (1) and the project
        ' title column (5).
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(2).Width = 250
        DataGrid1.Columns(1).Width = 120
        DataGrid1.Columns(3).HeaderText = "Saldo in Valuta"
        DataGrid1.Columns(4).HeaderText = "saldo in €"
        DataGrid1.Columns(5).Width = 300

        For i = 3 To 4

            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        Me.Cursor = Cursors.Default
        TraduciFormDataGrid_VisualizzaSaldiOneriNR()

        Exit Sub
ConricaImpegniRic_Error:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' On close, Back_Form is called, and any error it raises is ignored.
    ''' </summary>
    Private Sub VisualizzaSaldiOneriNR_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub
    ''' <summary>
    ''' Sets label and button texts from Id_LinguaClient: EN, ES, PO and FR have their own texts.
    ''' </summary>
    Private Sub TraduciFormVisualizzaSaldiOneriNR()

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "All Records"
                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"
                Label1.Text = "Account"
                Label20.Text = "Balance <> 0"
                Label21.Text = "Charges not reported to the Donor"
                Label3.Text = "Project"
                Label7.Text = "Group"

            Case "ES"
                Command1.Text = "Todos Movimientos"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "Del"
                Label1.Text = "Cuenta"
                Label20.Text = "Saldos <> 0"
                Label21.Text = "Visualización de gastos no representado al Donante"
                Label3.Text = "Proyecto"
                Label7.Text = "Grupo"

            Case "PO"
                Command1.Text = "Todos os movimentos"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"
                Label1.Text = "Conta"
                Label20.Text = "Saldo <> 0"
                Label21.Text = "Encargos  Despesas não contabilizadas ao doador"
                Label3.Text = "Projeto"
                Label7.Text = "Grupo"


            Case "FR"
                Command1.Text = "Tous Mouvements"
                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"
                Label1.Text = "Compte"
                Label20.Text = "Solde <> 0"
                Label21.Text = "Charges ne représentaient au Donateur"
                Label3.Text = "Projet"
                Label7.Text = "Groupe"

            ' Any other language code, including an empty one, gets the Italian texts.
            Case Else
                Command1.Text = "Tutti i movimenti"
                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"
                Label1.Text = "Conto"
                Label20.Text = "Saldo <> 0"
                Label21.Text = "Visualizzazione Saldi Oneri Non Rendicontati al Donor"
                Label3.Text = "Progetto"
                Label7.Text = "Raggr."

        End Select

    End Sub

End Class
