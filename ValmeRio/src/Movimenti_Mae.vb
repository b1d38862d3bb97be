' Shows the double-entry movements (PartitaDoppia rows) of the account in the shared Id_conto,
' together with its currency, budget and balances, and lets the user filter them, export them to
' Excel or open one transaction in another form. Movimenti_Mae_Load reads the account, fills the
' currency combo and calls Ridimensiona, which builds the SELECT from the filter controls and
' shared values, loads it into Elenco, binds it to DataGrid1, formats the columns by position and
' calls Calcola_totali for the balances. The filter controls' events call Ridimensiona again.
' DataGrid1_DoubleClick saves the grid position in PosStart1 and PosDgv1, which each reload reads
' to restore the scroll and the selection. Column indexes used in formatting follow the order of
' the SELECT list, so the query and the formatting code must change together.
Option Strict Off
Option Explicit On
Imports ADODB
Imports vb = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.ComponentModel

Friend Class Movimenti_Mae
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilt as a new DataTable on every reload and bound to DataGrid1 through a fresh
    ''' BindingSource, so any reference kept to an earlier instance no longer follows the grid.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    ''' <summary>
    ''' Balances set by Calcola_totali: received minus paid, in euro and in the local currency.
    ''' </summary>
    Dim Saldo_euro As Double
    Dim Ricevuto_euro As Double
    Dim Pagato_euro As Double
    ''' <summary>
    ''' Currency id used as the idValuta filter in the query builders, set from DataCombo2 and reset
    ''' to 0 by Load, by the combo's Enter event and by the Delete key.
    ''' </summary>
    Dim C_Valuta As Double
    Dim StringaCs As String
    Dim StringaExportDataGrid2 As String
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Reassigned from cs.CreateCommand on each reload and passed to Cs_close afterwards.
    ''' </summary>
    Dim Command As New SqlCommand
    ''' <summary>
    ''' PosStart1 is the first visible row and PosDgv1 the current row, both saved by
    ''' DataGrid1_DoubleClick and applied at the end of each reload to scroll back and reselect that
    ''' row.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double


    Dim Saldo_locale As Double
    Dim Ricevuto_locale As Double
    Dim Pagato_locale As Double
    Dim Id_Conto_Nuovo As Double
    Dim Id_Gruppo_Nuovo As Double
    Dim C_progettorendiconto_old As Double
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Toggling Check1 reloads the grid, because the query builders add the opening and closing
    ''' exclusion only while Check1 is checked.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Opens the selected transaction in the form "Sm_Conti" by passing its number and site through
    ''' the shared N_transizione and Sede_Passaggio, then hides this form instead of closing it.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Me.Cursor = Cursors.AppStarting
        ' Both values come from the current row and must be set before LoadForm, since the opened
        ' form reads them from the shared variables.
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        LoadForm("Sm_Conti", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Clears the shared Id_conto before closing, so that code reading it after this form closes
    ''' does not see this account.
    ''' </summary>
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Id_conto = 0
        Me.Close()
    End Sub


    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        EsportaInExcel()
    End Sub
    ''' <summary>
    ''' Selects the whole date text on entry, so typing replaces it instead of appending to it.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, normalises the end date through Formatta_data when it is valid and then reloads
    ''' the grid whatever the outcome; other keys pass through unchanged.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim keyAscii As Short = Asc(eventArgs.KeyChar)
        If keyAscii = 13 Then
            If IsNt(DataFine.Text) Then
                On Error Resume Next
                On Error Resume Next
            Else
                ' Formatta_data takes the text and a flag, and on success the rewritten text is
                ' copied back into DataFine.
                Dim gg As String = DataFine.Text
                Dim Returnvalue As Boolean
                Formatta_data(gg, Returnvalue)
                If Returnvalue = False Then
                    On Error Resume Next
                    On Error Resume Next
                Else
                    DataFine.Text = gg
                    gg = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                End If
            End If
            ' The reload runs for an empty, invalid or valid end date; Ridimensiona itself ignores
            ' text that IsDate rejects.
            Ridimensiona()

        End If

        ' Writes the key back unchanged and marks it handled only when its code is 0, following
        ' the KeyAscii style of the other key handlers here.
        eventArgs.KeyChar = Chr(keyAscii)
        If keyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sums the four amount columns over every grid row and shows received minus paid, in euro in
    ''' s_euro and in the local currency in s_locale. Both labels are set to 0.00 first, so
    ''' answering No to the prompt, or having no rows, leaves zero balances on screen. For example,
    ''' rows with eurodepositi 100 and europrelievi 30, plus one with europrelievi 20, give
    ''' Saldo_euro = 100 - 50 = 50, shown as 50.00 with the regional separators.
    ''' </summary>
    Private Sub Calcola_totali()
        On Error Resume Next

        s_euro.Text = vb.FormatNumber(0, 2)
        s_locale.Text = vb.FormatNumber(0, 2)

        ' The question is asked on every call, and Ridimensiona calls this method at the end of
        ' each reload, so every filter change prompts the user before recomputing.
        If MsgBox(S_AskBalances(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        ' The totals are fields and are accumulated with +=, so they must be zeroed here or an
        ' earlier run's sums would carry over.
        Ricevuto_euro = 0
        Pagato_euro = 0
        Ricevuto_locale = 0
        Pagato_locale = 0

        Saldo_euro = 0
        Saldo_locale = 0
        On Error Resume Next

        C_rig = 0
        ' C_rig is a shared counter, not a local one, so after the loop it is left at the row
        ' count for any other code that reads it.
        While C_rig <> DataGrid1.Rows.Count
            ' Cells that IsNt flags are skipped, so empty amounts add nothing instead of failing
            ' the sum.
            If Not IsNt(DataGrid1.Rows(C_rig).Cells("eurodepositi").Value) Then
                Ricevuto_euro += DataGrid1.Rows(C_rig).Cells("eurodepositi").Value

            End If


            If Not IsNt(DataGrid1.Rows(C_rig).Cells("europrelievi").Value) Then
                Pagato_euro += DataGrid1.Rows(C_rig).Cells("europrelievi").Value

            End If


            If Not IsNt(DataGrid1.Rows(C_rig).Cells("importodepositi").Value) Then
                Ricevuto_locale += DataGrid1.Rows(C_rig).Cells("importodepositi").Value

            End If


            If Not IsNt(DataGrid1.Rows(C_rig).Cells("importoprelievi").Value) Then
                Pagato_locale += DataGrid1.Rows(C_rig).Cells("importoprelievi").Value

            End If

            C_rig += 1
        End While

        ' Deposits count as received and withdrawals as paid, so a positive balance means more
        ' deposits than withdrawals for the rows shown.
        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale

        ' FormatNumber with 2 decimals follows the regional settings for the separators.
        s_euro.Text = vb.FormatNumber(Saldo_euro, 2)
        s_locale.Text = vb.FormatNumber(Saldo_locale, 2)
        If IsNt(DataGrid1.Rows.Count) Then

            DataGrid1.Rows(0).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Checks the selected transaction and, if its report date is not before the date returned by
    ''' LaDataDefProgetto for its project, opens it in "M_MovimentiMae" through the shared
    ''' N_transizione and Sede_Passaggio, then hides this form. Errors in any step are skipped
    ''' because of On Error Resume Next.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        Dim dtc As New ADODB.Recordset
        Dim Sql As Object
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' Saving the scroll position and current row lets the next reload put the user back on the
        ' same row.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        Dim Newdebito As Decimal
        Dim Newcredito As Decimal
        Dim Neweurodebito As Decimal
        Dim Neweurocredito As Decimal
        If Not IsNt(DataGrid1.Rows.Count) Then

            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub
            ' Reads every line of the same transaction number at the same site, because one
            ' transaction is stored as several PartitaDoppia rows.
            Sql = "SELECT * FROM PartitaDoppia WHERE NumeroTransazione = "
            Sql &= DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sql += " And idsede = "
            Sql &= DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            ' Opened with a keyset cursor and pessimistic locking, and the loop below writes to
            ' the fields of this recordset.
            dtc.Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Newdebito = 0
            Newcredito = 0
            Neweurodebito = 0
            Neweurocredito = 0
            ' A transaction with no lines ends the handler here, without opening the detail form.
            If dtc.EOF Then
                dtc.Close()
                Exit Sub
            End If

            ' Adds up the transaction's local and euro deposits and withdrawals into the four New
            ' locals, writing 0 into any amount field that is not numeric before adding it.
            Do While Not dtc.EOF
                ' The stored number is compared with the grid value as formatted by FormatNumber
                ' with -1 decimals, that is, the regional default; lines that do not compare equal
                ' are skipped.
                If dtc.Fields("numerotransazione").Value <> vb.FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value, -1) Then
                    dtc.MoveNext()
                Else
                    If Not IsNumeric(dtc.Fields("importodepositi").Value) Then
                        dtc.Fields("importodepositi").Value = 0
                    End If
                    If Not IsNumeric(dtc.Fields("importoprelievi").Value) Then
                        dtc.Fields("importoprelievi").Value = 0
                    End If
                    If Not IsNumeric(dtc.Fields("eurodepositi").Value) Then
                        dtc.Fields("eurodepositi").Value = 0
                    End If
                    If Not IsNumeric(dtc.Fields("europrelievi").Value) Then
                        dtc.Fields("europrelievi").Value = 0
                    End If

                    Newdebito += dtc.Fields("importodepositi").Value
                    Newcredito += dtc.Fields("importoprelievi").Value
                    Neweurodebito += dtc.Fields("eurodepositi").Value
                    Neweurocredito += dtc.Fields("europrelievi").Value
                    dtc.MoveNext()
                End If
            Loop

            dtc.Close()

            ' Movements reported before the project's date are refused with the S_WrongDate
            ' message, and the detail form is not opened.
            Dim C_DataPassaggio As DateTime = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value
            Dim Dp_Progdef As DateTime = LaDataDefProgetto(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value)

            If C_DataPassaggio < Dp_Progdef Then
                MsgBox(S_WrongDate)
                Exit Sub
            End If
            ' These shared values are read by the form opened next, so they are assigned just
            ' before LoadForm.
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            LoadForm("M_MovimentiMae", True)
            Me.Hide()

        End If
    End Sub


    ''' <summary>
    ''' Delete clears the currency filter by setting C_Valuta to 0 and reloads the grid.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Valuta = 0
            Ridimensiona()
        End If

    End Sub
    ''' <summary>
    ''' Takes the committed currency id as the new filter, shows its display text in the combo and
    ''' reloads the grid.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        On Error Resume Next
        ' SelectedValue is the idValuta value bound by CaricaCB in Movimenti_Mae_Load.
        C_Valuta = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Entering the combo sets C_Valuta to 0 without reloading, so the grid keeps its current rows
    ''' until a selection is committed or another filter triggers a reload, which then runs with no
    ''' currency filter.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        C_Valuta = 0
        With DataCombo2
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim keyAscii As Short = Asc(e.KeyChar)
        If keyAscii = 13 Or keyAscii = 9 Then
        End If
    End Sub
    ''' <summary>
    ''' Selects the whole start date on entry, so typing replaces it.
    ''' </summary>
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter with an empty start date the grid reloads at once. A valid date is normalised and
    ''' focus moves to DataFine without reloading, so a new start date takes effect when Enter is
    ''' pressed in the end date or another filter reloads.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim keyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Returnvalue As Boolean
        If keyAscii = 13 Then
            If IsNt(DataInizio.Text) Then
                Ridimensiona()
            Else
                ' Val_Data is a shared variable, and Formatta_data rewrites it in place and sets
                ' Returnvalue.
                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, Returnvalue)
                If Returnvalue = True Then
                    DataInizio.Text = Val_Data
                    DataFine.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(keyAscii)
        If keyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' On Enter, turns the amount-search text into a two-decimal number, or 0.00 if it is not
    ''' numeric, and reloads; Ridimensiona uses this text to match any of the four amount columns.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim keyAscii As Short = Asc(eventArgs.KeyChar)
        If keyAscii = 13 Then
            If IsNumeric(Europrelievi.Text) Then
                Dim Wtesto As String = Europrelievi.Text
                ' ControllaVirgola receives the text before it is formatted, so any change it
                ' makes to the text is applied before FormatNumber.
                ControllaVirgola(Wtesto)
                Europrelievi.Text = vb.FormatNumber(Wtesto, 2)
            Else
                Europrelievi.Text = vb.FormatNumber(0, 2)
            End If
            Ridimensiona()
        End If

        eventArgs.KeyChar = Chr(keyAscii)
        If keyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the whole grid into the Excel workbook opened by GetExcel from ExpForm.xlsx in
    ''' NomeFolderTemp, through the clipboard. It pastes at A1, sets row heights and fits columns,
    ''' deletes column A, and saves the file under the form's Name through SalvaXls.
    ''' </summary>
    Private Sub EsportaInExcel()

        If DataGrid1 Is Nothing Then Exit Sub


        ' Excel is made visible before pasting, so the user sees the sheet being filled; MyXl and
        ' xlSheet are shared objects prepared by GetExcel and FocusSheet.
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        ' SelectAll followed by GetClipboardContent replaces whatever the user had on the
        ' clipboard.
        DataGrid1.SelectAll()
        Dim foo = DataGrid1.GetClipboardContent
        Clipboard.SetDataObject(foo)

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()

        xlSheet.Cells.Select()
        ' A fixed height is set first and AutoFit then resizes rows and columns to their content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        ' Deletes the first pasted column and shifts the rest left, so the data starts in column
        ' A.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        Dim SNomeFile As String
        SNomeFile = Me.Name
        SalvaXls(SNomeFile)

    End Sub


    ''' <summary>
    ''' Loads the account named by the shared Id_conto and closes the form if it does not exist. It
    ''' shows the account's id, name and number, fills the currency combo from the currencies
    ''' present in the account's movements, then runs the first Ridimensiona.
    ''' </summary>
    Private Sub Movimenti_Mae_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormMovimenti_Mae()
        C_Valuta = 0

        Dim dtc As New ADODB.Recordset

        ' The id is appended to the SQL text directly, so Id_conto must hold a numeric value.
        sql = "select * from conti where idconto=" & Id_conto
        dtc.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        C_Valuta = 0
        ' With no matching account, the form closes before any control is filled, and FormClosed
        ' then runs TreatForms.Back_Form.
        If dtc.EOF Then
            dtc.Close()
            Me.Close()
            Exit Sub
        End If
        On Error Resume Next
        Idconto.Text = dtc.Fields("idconto").Value
        Descrizione.Text = dtc.Fields("nomeconto").Value
        Numero.Text = dtc.Fields("numeroconto").Value
        ' The budget stays 0 unless the account's Idmastro is 4, in which case Valore_budget gives
        ' the amount for the account's project and id, shown with two decimals.
        S_budget.Text = 0
        If dtc.Fields("Idmastro").Value = 4 Then
            S_budget.Text = vb.FormatNumber(Valore_budget(dtc.Fields("idprogetto").Value, dtc.Fields("idconto").Value), 2)
        End If

        dtc.Close()
        ' Lists each currency used by the account's movements once, through GROUP BY on id and
        ' description and sorted by name, so the combo offers only currencies that actually occur.
        sql = " SELECT "
        sql += " P.IdValuta as idValuta ,"
        sql += vbCrLf & " valute.Descrizione as descrizione"
        sql += vbCrLf & " FROM partitadoppia  P left JOIN"
        sql += vbCrLf & " valute ON valute.Id = P.IdValuta"
        ' When Id_Progetto is set, the combo is limited to the currencies of that project's
        ' movements.
        sql += vbCrLf & " where P.idconto=" & Id_conto
        If Not IsNt(Id_Progetto) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " idprogettorendiconto = "
            sql &= Id_Progetto
        End If
        sql += vbCrLf & " GROUP BY P.IdValuta, "
        sql += vbCrLf & " valute.Descrizione"
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " valute.Descrizione"

        ' CaricaCB binds the combo with Descrizione as display text and idValuta as value, which
        ' the selection handler then reads.
        CaricaCB(DataCombo2, sql, "Descrizione", "idValuta")
        ' C_Valuta was reset to 0 above, so this shows the description that CaricaValore returns
        ' for id 0.
        DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        ' When an end date is already present, Val_Data is set to the day after it through
        ' DateSerial's day overflow.
        If Not IsNt(DataFine.Text) Then
            Val_Data = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
        End If
        On Error Resume Next
        Ridimensiona()
        C_progettorendiconto_old = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value


    End Sub
    ''' <summary>
    ''' Builds and loads the grid like Ridimensiona, with the currency filter inside the
    ''' parenthesised account clause and an extra filter on Spunta: -1 when Spuntati is set,
    ''' otherwise 0 or null. It has no site or amount filter and does not compute totals.
    ''' </summary>
    Private Sub RidimensionaSiNo()
        On Error Resume Next
        ' Sets every null Spunta to 0 in PartitaDoppia before reading, across all accounts, or
        ' only within Id_Progetto when one is set.
        sql = "update partitadoppia set spunta = 0 where spunta is null "
        If Not IsNt(Id_Progetto) Then
            sql += vbCrLf & " and  "
            sql += vbCrLf & " idprogettorendiconto = " & Id_Progetto
        End If
        cn.Execute(sql)
        sql = "SELECT P.IDTransazione, "
        sql += vbCrLf & " P.DataTransazione, "
        sql += vbCrLf & " P.Datareport, "
        sql += vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql += vbCrLf & " P.NumeroTransazione,"
        sql += vbCrLf & " P.Description,"
        sql += vbCrLf & " P.Ref_Nr, "
        sql += vbCrLf & " P.IdValuta, "
        sql += vbCrLf & " V.Descrizione, "
        sql += vbCrLf & " P.ImportoDepositi, "
        sql += vbCrLf & " P.ImportoPrelievi,"
        sql += vbCrLf & "  P.EuroDepositi,"
        sql += vbCrLf & "  P.EuroPrelievi, "
        sql += vbCrLf & " P.idprogettorendiconto,"
        sql += vbCrLf & "  Progetti.TitoloBreve as Progetto, "
        sql += vbCrLf & " P.IdSede, "
        sql += vbCrLf & " E.Città,"
        sql += vbCrLf & " P.seziva "
        sql += vbCrLf & ", P.NumeroFatturaAcquisto "
        sql += vbCrLf & ", P.DataFattura "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " ((PartitaDoppia AS P "
        sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
        sql += vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID) "
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql += vbCrLf & " where "
        ' When Check1 is checked, drops every transaction (same number and site) that has any line
        ' on one of the accounts returned by Id_contoApertura, Id_contoChiusuraP or
        ' Id_contoChiusuraE.
        If Check1.CheckState = CheckState.Checked Then
            sql += vbCrLf & " (NOT EXISTS"
            sql += vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql += vbCrLf & "  WHERE"
            sql += vbCrLf & " (B.numerotransazione = P.numerotransazione"
            sql += vbCrLf & " and B.idsede = P.idsede)"
            sql += vbCrLf & " and ("
            sql += vbCrLf & " b.idconto = " & Id_contoApertura()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql += vbCrLf & "))) and "

        End If
        sql += vbCrLf & " (P.idconto = " & Id_conto

        ' With both dates the range is inclusive through BETWEEN. With only an end date, the
        ' filter is DataReport < the next day, so the whole end day is kept. With only a start
        ' date, it is DataReport > the day before.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql += vbCrLf & " and DataReport between "
            sql += StringaData(CDate(DataInizio.Text))
            sql += vbCrLf & " and "
            sql += StringaData(CDate(DataFine.Text))
        Else
            Dim QD As DateTime
            Dim QDS As String
            If Not IsNt(DataFine.Text) Then
                QD = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
                QDS = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                sql += vbCrLf & " and "
                sql += vbCrLf & " DataReport < "
                sql += vbCrLf & "  CONVERT(DATETIME, '"
                sql += Year(QDS) & "-"
                sql += Month(QDS) & "-"
                sql += Day(QDS) & "', 102)"
            Else
                If Not IsNt(DataInizio.Text) Then
                    QD = vb.DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
                    QDS = vb.DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)
                    sql += vbCrLf & " and "
                    sql += vbCrLf & " DataReport > "
                    sql += vbCrLf & "  CONVERT(DATETIME, '"
                    sql += Year(QDS) & "-"
                    sql += Month(QDS) & "-"
                    sql += Day(QDS) & "', 102)"
                End If
            End If
        End If
        If Not IsNt(Id_Progetto) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " idprogettorendiconto = "
            sql += Id_Progetto
        End If
        If Not IsNt(C_Valuta) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " P.idValuta = "
            sql &= C_Valuta
        End If
        ' The parenthesis opened before P.idconto closes here in both branches, so the Spunta
        ' condition is joined with AND to the whole account clause.
        If Spuntati Then
            sql += vbCrLf & ") and (spunta= -1)"
        Else
            sql += vbCrLf & ") and (spunta= 0 or spunta is null) "

        End If
        sql += vbCrLf & "  ORDER BY DataReport, NumeroTransazione"
        ' Apri_Cs must run before cs.CreateCommand, and Cs_close below receives the same cs and
        ' Command.
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim s As BindingSource

        s = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = s

        If DataGrid1.DataSource IsNot Nothing Then

            Dim c As DataGridViewColumn

            For Each c In DataGrid1.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next c
        End If


        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        DataGrid1.Columns(3).ReadOnly = False

        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(4).Width = 70 'protocollo
        DataGrid1.Columns(5).Width = 300 'descrizione
        DataGrid1.Columns(6).Width = 130 'documento

        DataGrid1.Columns(7).Visible = False

        DataGrid1.Columns(8).Width = 70
        DataGrid1.Columns(9).Width = 120

        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120

        DataGrid1.Columns(12).Width = 120


        DataGrid1.Columns(9).HeaderText = "Dare in Valuta"

        DataGrid1.Columns(10).HeaderText = "Avere in Valuta"

        DataGrid1.Columns(11).HeaderText = "Dare in €"

        DataGrid1.Columns(12).HeaderText = "Avere in €"

        DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).Width = 220
        DataGrid1.Columns(3).Width = 70

        DataGrid1.Columns(16).Width = 100
        DataGrid1.Columns(15).Visible = False

        For i = 9 To 12
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next
        TraduciFormDataGrid_Movimenti_Mae()

        On Error Resume Next

        DataGrid1.Rows(0).Selected = False

        If Not IsNt(PosDgv1) Then


            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Same load and grid layout as RidimensionaSiNo, but without the update of null Spunta values.
    ''' With Spuntati set it keeps only rows with Spunta -1; otherwise it applies no Spunta filter.
    ''' The currency filter is appended after the parenthesised account clause.
    ''' </summary>
    Private Sub RidimensionaSpunta()

        sql = "SELECT P.IDTransazione, "
        sql += vbCrLf & " P.DataTransazione, "
        sql += vbCrLf & " P.Datareport, "
        sql += vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql += vbCrLf & " P.NumeroTransazione,"
        sql += vbCrLf & " P.Description,"
        sql += vbCrLf & " P.Ref_Nr, "
        sql += vbCrLf & " P.IdValuta, "
        sql += vbCrLf & " V.Descrizione, "
        sql += vbCrLf & " P.ImportoDepositi, "
        sql += vbCrLf & " P.ImportoPrelievi,"
        sql += vbCrLf & "  P.EuroDepositi,"
        sql += vbCrLf & "  P.EuroPrelievi, "
        sql += vbCrLf & " P.idprogettorendiconto,"
        sql += vbCrLf & "  Progetti.TitoloBreve as Progetto, "
        sql += vbCrLf & " P.IdSede, "
        sql += vbCrLf & " E.Città,"
        sql += vbCrLf & " P.seziva "
        sql += vbCrLf & ", P.NumeroFatturaAcquisto "
        sql += vbCrLf & ", P.DataFattura "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " ((PartitaDoppia AS P "
        sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
        sql += vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID) "
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql += vbCrLf & " where "
        If Check1.CheckState = CheckState.Checked Then
            sql += vbCrLf & " (NOT EXISTS"
            sql += vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql += vbCrLf & "  WHERE"
            sql += vbCrLf & " (B.numerotransazione = P.numerotransazione"
            sql += vbCrLf & " and B.idsede = P.idsede)"
            sql += vbCrLf & " and ("
            sql += vbCrLf & " b.idconto = " & Id_contoApertura()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql += vbCrLf & "))) and "

        End If

        sql += vbCrLf & " (P.idconto=" & Id_conto
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql += vbCrLf & " and DataReport between "
            sql += StringaData(CDate(DataInizio.Text))
            sql += vbCrLf & " and "
            sql += StringaData(CDate(DataFine.Text))
        Else
            Dim QD As DateTime
            Dim QDS As String
            If Not IsNt(DataFine.Text) Then
                QD = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
                QDS = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                sql += vbCrLf & " and "
                sql += vbCrLf & " DataReport < "
                sql += vbCrLf & "  CONVERT(DATETIME, '"
                sql += Year(QDS) & "-"
                sql += Month(QDS) & "-"
                sql += Day(QDS) & "', 102)"
            Else
                If Not IsNt(DataInizio.Text) Then
                    QD = vb.DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
                    QDS = vb.DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)
                    sql += vbCrLf & " and "
                    sql += vbCrLf & " DataReport > "
                    sql += vbCrLf & "  CONVERT(DATETIME, '"
                    sql += Year(QDS) & "-"
                    sql += Month(QDS) & "-"
                    sql += Day(QDS) & "', 102)"
                End If
            End If
        End If
        If Not IsNt(Id_Progetto) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " idprogettorendiconto = "
            sql += Id_Progetto
        End If
        ' With Spuntati false only the closing parenthesis is added, so all rows are kept whatever
        ' their Spunta value.
        If Spuntati Then
            sql += vbCrLf & ") and (spunta= -1)"
        Else
            sql += vbCrLf & ") "
        End If
        If Not IsNt(C_Valuta) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " idValuta = " & C_Valuta
        End If
        sql += vbCrLf & "  ORDER BY DataReport, NumeroTransazione"
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim s As BindingSource

        s = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = s

        If DataGrid1.DataSource IsNot Nothing Then

            Dim c As DataGridViewColumn

            For Each c In DataGrid1.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next c
        End If


        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        DataGrid1.Columns(3).ReadOnly = False

        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(4).Width = 70 'protocollo
        DataGrid1.Columns(5).Width = 300 'descrizione
        DataGrid1.Columns(6).Width = 130 'documento


        DataGrid1.Columns(7).Visible = False


        DataGrid1.Columns(8).Width = 70
        DataGrid1.Columns(9).Width = 120

        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120

        DataGrid1.Columns(12).Width = 120
        DataGrid1.Columns(9).HeaderText = "Dare in Valuta"

        DataGrid1.Columns(10).HeaderText = "Avere in Valuta"

        DataGrid1.Columns(11).HeaderText = "Dare in €"

        DataGrid1.Columns(12).HeaderText = "Avere in €"

        DataGrid1.Columns(13).Visible = False

        DataGrid1.Columns(14).Width = 220
        DataGrid1.Columns(3).Width = 70

        DataGrid1.Columns(16).Width = 100
        DataGrid1.Columns(15).Visible = False

        For i = 9 To 12
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next


        ' These settings run after the earlier column layout and override it: column 2, the report
        ' date, ends hidden, and the loop makes column 3 read-only again.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 70
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(4).Width = 150
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        TraduciFormDataGrid_Movimenti_Mae()

        On Error Resume Next

        DataGrid1.Rows(0).Selected = False

        If Not IsNt(PosDgv1) Then


            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Main reload, used by Load and by every filter control. It turns null Spunta values into 0,
    ''' builds the SELECT from the closing-entry checkbox, account, dates, project, currency, site
    ''' and amount, and loads the result into Elenco bound to DataGrid1. It then lays out the
    ''' columns, recomputes the balances through Calcola_totali and restores the saved scroll and
    ''' selection.
    ''' </summary>
    Private Sub Ridimensiona()

        ' This method has no On Error Resume Next until the grid layout, so a failure in this
        ' update or in the SELECT below raises an error to the caller.
        sql = "update partitadoppia set spunta = 0 where spunta is null "
        If Not IsNt(Id_Progetto) Then
            sql += vbCrLf & " and  "
            sql += vbCrLf & " idprogettorendiconto = " & Id_Progetto
        End If

        cn.Execute(sql)
        ' Column order: 0 IDTransazione, 1 DataTransazione, 2 Datareport, 3 Spunta (1 or -1 cast
        ' to bit true, anything else false), 4 NumeroTransazione, 5 Description, 6 Ref_Nr, 7
        ' IdValuta, 8 currency name, 9 to 12 the four amounts, 13 idprogettorendiconto, 14 project
        ' title, 15 IdSede, 16 Città, then seziva, NumeroFatturaAcquisto, DataFattura. The layout
        ' code below relies on these positions.
        sql = " SELECT P.IDTransazione, "
        sql += vbCrLf & " P.DataTransazione, "
        sql += vbCrLf & " P.Datareport, "
        sql += vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql += vbCrLf & " P.NumeroTransazione,"
        sql += vbCrLf & " P.Description,"
        sql += vbCrLf & " P.Ref_Nr, "
        sql += vbCrLf & " P.IdValuta, "
        sql += vbCrLf & " V.Descrizione, "
        sql += vbCrLf & " P.ImportoDepositi, "
        sql += vbCrLf & " P.ImportoPrelievi,"
        sql += vbCrLf & "  P.EuroDepositi,"
        sql += vbCrLf & "  P.EuroPrelievi, "
        sql += vbCrLf & " P.idprogettorendiconto,"
        sql += vbCrLf & "  Progetti.TitoloBreve as Progetto, "
        sql += vbCrLf & " P.IdSede, "
        sql += vbCrLf & " E.Città,"
        sql += vbCrLf & " P.seziva "
        sql += vbCrLf & ", P.NumeroFatturaAcquisto "
        sql += vbCrLf & ", P.DataFattura "

        sql += vbCrLf & " FROM "
        sql += vbCrLf & " ((PartitaDoppia AS P "
        sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
        sql += vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID) "
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql += vbCrLf & " where "
        ' When Check1 is checked, excludes any transaction (matched on number and site) that has a
        ' line on one of the accounts returned by Id_contoApertura, Id_contoChiusuraP or
        ' Id_contoChiusuraE.
        If Check1.CheckState = CheckState.Checked Then
            sql += vbCrLf & " (NOT EXISTS"
            sql += vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql += vbCrLf & "  WHERE"
            sql += vbCrLf & " (B.numerotransazione = P.numerotransazione"
            sql += vbCrLf & " and B.idsede = P.idsede)"
            sql += vbCrLf & " and ("
            sql += vbCrLf & " b.idconto = " & Id_contoApertura()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql += vbCrLf & "))) and "
        End If

        sql += vbCrLf & " P.idconto = " & Id_conto

        ' This builder tests the dates with IsDate, so text that is not a date is ignored; the
        ' sibling builders test with IsNt instead.
        If IsDate(DataInizio.Text) And IsDate(DataFine.Text) Then
            sql += vbCrLf & " and DataReport between "
            sql += StringaData(CDate(DataInizio.Text))
            sql += vbCrLf & " and "
            sql += StringaData(CDate(DataFine.Text))
        Else
            Dim QD As DateTime
            Dim QDS As String
            If IsDate(DataFine.Text) Then
                QD = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
                ' QDS is a String, so the next day's date is turned into text and read back by
                ' Year, Month and Day. An end day of 31 in December becomes day 32, which
                ' DateSerial rolls to 1 January of the next year, giving DataReport < that date in
                ' CONVERT style 102, so the whole end day is kept.
                QDS = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                sql += vbCrLf & " and "
                sql += vbCrLf & " DataReport < "
                sql += vbCrLf & "  CONVERT(DATETIME, '"
                sql += Year(QDS) & "-"
                sql += Month(QDS) & "-"
                sql += Day(QDS) & "', 102)"
            Else
                If IsDate(DataInizio.Text) Then
                    QD = vb.DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
                    ' Day - 1 rolls back across month starts, so a start on the 1st gives the last
                    ' day of the previous month, and the condition DataReport > that day keeps
                    ' rows dated on the start day.
                    QDS = vb.DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)
                    sql += vbCrLf & " and "
                    sql += vbCrLf & " DataReport > "
                    sql += vbCrLf & "  CONVERT(DATETIME, '"
                    sql += Year(QDS) & "-"
                    sql += Month(QDS) & "-"
                    sql += Day(QDS) & "', 102)"
                End If
            End If
        End If
        If Not IsNt(Id_Progetto) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " idprogettorendiconto = "
            sql &= Id_Progetto
        End If
        ' Applied only when IsNt does not flag C_Valuta, which is reset to 0 when the currency
        ' selection is cleared.
        If Not IsNt(C_Valuta) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " idValuta = " & C_Valuta
        End If

        ' Only project ids above 10000001 set C_SedeCompetenza through Sede_progetto. Otherwise
        ' the shared C_SedeCompetenza keeps whatever value it already had, and that value still
        ' drives the site filter below.
        If Not IsNt(Id_Progetto) And Id_Progetto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(Id_Progetto)
        End If
        ' A row passes the site filter when either its idsedecompetenza or its P.idsedeamm equals
        ' the chosen site.
        If Not IsNt(C_SedeCompetenza) Then
            sql += vbCrLf & " and "

            sql += vbCrLf & " ( idsedecompetenza = " & C_SedeCompetenza
            sql += vbCrLf & " or "
            sql += vbCrLf & " P.idsedeamm = " & C_SedeCompetenza
            sql += vbCrLf & ") "
        End If
        If Not IsNt(Europrelievi.Text) Then
            ' The search amount is multiplied by 100 and truncated by Int, then compared with each
            ' of the four amount columns times 100. For example, 12.34 gives 1234, which matches a
            ' row whose amount in any currency column is 12.34.
            SVal = vb.Int((CDec(Europrelievi.Text) + 0) * 100)
            sql += vbCrLf & "  and (P.eurodepositi*100 = " & SVal & " or P.europrelievi*100 = " & SVal
            sql += vbCrLf & "  or P.importodepositi*100 = " & SVal & " or P.importoprelievi*100 = " & SVal & ")"
        End If
        sql += vbCrLf & "  ORDER BY DataReport, NumeroTransazione"

        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' The final SQL text is kept in StringaExportDataGrid1 after each reload.
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim s As BindingSource

        ' The grid is made editable while it is bound, then set read-only again just below.
        s = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = s

        If DataGrid1.DataSource IsNot Nothing Then

            Dim c As DataGridViewColumn

            ' Each header becomes a DataGridViewAutoFilterColumnHeaderCell built from the existing
            ' one, and each column gets a 10.2-pixel font.
            For Each c In DataGrid1.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next c
        End If


        ' RowTemplate.Height applies to rows created from the template; DataGrid1_KeyUp with F12
        ' resets existing rows to the same height.
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        ' Column 3 (Spunta) is the only column left editable by this step, until the loop further
        ' down makes every column read-only again.
        DataGrid1.Columns(3).ReadOnly = False

        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(4).Width = 70 'protocollo
        DataGrid1.Columns(5).Width = 300 'descrizione
        DataGrid1.Columns(6).Width = 130 'documento

        DataGrid1.Columns(7).Visible = False

        DataGrid1.Columns(8).Width = 70
        DataGrid1.Columns(9).Width = 120

        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120

        DataGrid1.Columns(12).Width = 120

        ' Columns 9 to 12 are ImportoDepositi, ImportoPrelievi, EuroDepositi and EuroPrelievi,
        ' labelled as debit and credit in the currency and in euro.
        DataGrid1.Columns(9).HeaderText = "Dare in Valuta"

        DataGrid1.Columns(10).HeaderText = "Avere in Valuta"

        DataGrid1.Columns(11).HeaderText = "Dare in €"

        DataGrid1.Columns(12).HeaderText = "Avere in €"

        DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).Width = 220
        ' Column 14 is Progetti.TitoloBreve and column 16 is Città; only this builder sets these
        ' two headers.
        DataGrid1.Columns(14).HeaderText = "Progetto Competenza"
        DataGrid1.Columns(3).Width = 70

        DataGrid1.Columns(16).Width = 100
        DataGrid1.Columns(16).HeaderText = "Sede Reg."
        DataGrid1.Columns(15).Visible = False

        ' The four amount columns get a thousands-separated two-decimal format and right
        ' alignment, and their width becomes 100, overriding the 120 set above.
        For i = 9 To 12
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next


        ' This second pass overrides parts of the layout above: column 2 (report date) ends
        ' hidden, column 3 is widened to 90, and column 4 to 150.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 70
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(4).Width = 150
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        TraduciFormDataGrid_Movimenti_Mae()

        ' The balances are recomputed from the rows just loaded, which brings up Calcola_totali's
        ' prompt on every reload.
        Calcola_totali()
        On Error Resume Next

        DataGrid1.Rows(0).Selected = False

        ' Restores the position saved by DataGrid1_DoubleClick; an index beyond the new row count
        ' raises an error that On Error Resume Next skips.
        If Not IsNt(PosDgv1) Then


            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Same query and layout as Ridimensiona without the Spunta update, without the site and amount
    ''' filters and without computing totals. Its dates are tested with IsNt, not IsDate.
    ''' </summary>
    Private Sub RidimensionaDopo()
        sql = "SELECT P.IDTransazione, "
        sql += vbCrLf & " P.DataTransazione, "
        sql += vbCrLf & " P.Datareport, "
        sql += vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql += vbCrLf & " P.NumeroTransazione,"
        sql += vbCrLf & " P.Description,"
        sql += vbCrLf & " P.Ref_Nr, "
        sql += vbCrLf & " P.IdValuta, "
        sql += vbCrLf & " V.Descrizione, "
        sql += vbCrLf & " P.ImportoDepositi, "
        sql += vbCrLf & " P.ImportoPrelievi,"
        sql += vbCrLf & "  P.EuroDepositi,"
        sql += vbCrLf & "  P.EuroPrelievi, "
        sql += vbCrLf & " P.idprogettorendiconto,"
        sql += vbCrLf & "  Progetti.TitoloBreve as Progetto, "
        sql += vbCrLf & " P.IdSede, "
        sql += vbCrLf & " E.Città,"
        sql += vbCrLf & " P.seziva "
        sql += vbCrLf & ", P.NumeroFatturaAcquisto "
        sql += vbCrLf & ", P.DataFattura "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " ((PartitaDoppia AS P "
        sql += vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
        sql += vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID) "
        sql += vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql += vbCrLf & " where "
        If Check1.CheckState = CheckState.Checked Then
            sql += vbCrLf & " (NOT EXISTS"
            sql += vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql += vbCrLf & "  WHERE"
            sql += vbCrLf & " (B.numerotransazione = P.numerotransazione"
            sql += vbCrLf & " and B.idsede = P.idsede)"
            sql += vbCrLf & " and ("
            sql += vbCrLf & " b.idconto = " & Id_contoApertura()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql += vbCrLf & " or"
            sql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql += vbCrLf & "))) and "

        End If

        sql += vbCrLf & " P.idconto = " & Id_conto
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql += vbCrLf & " and DataReport between "
            sql += StringaData(CDate(DataInizio.Text))
            sql += vbCrLf & " and "
            sql += StringaData(CDate(DataFine.Text))
        Else
            Dim QD As DateTime
            Dim QDS As String
            If Not IsNt(DataFine.Text) Then
                QD = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
                QDS = vb.DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                sql += vbCrLf & " and "
                sql += vbCrLf & " DataReport < "
                sql += vbCrLf & "  CONVERT(DATETIME, '"
                sql += Year(QDS) & "-"
                sql += Month(QDS) & "-"
                sql += Day(QDS) & "', 102)"
            Else
                If Not IsNt(DataInizio.Text) Then
                    QD = vb.DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
                    QDS = vb.DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)
                    sql += vbCrLf & " and "
                    sql += vbCrLf & " DataReport > "
                    sql += vbCrLf & "  CONVERT(DATETIME, '"
                    sql += Year(QDS) & "-"
                    sql += Month(QDS) & "-"
                    sql += Day(QDS) & "', 102)"
                End If
            End If
        End If
        If Not IsNt(Id_Progetto) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " idprogettorendiconto = "
            sql += Id_Progetto
        End If
        If Not IsNt(C_Valuta) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " idValuta = " & C_Valuta
        End If

        sql += vbCrLf & "  ORDER BY DataReport, NumeroTransazione"
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim s As BindingSource

        s = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = s

        If DataGrid1.DataSource IsNot Nothing Then

            Dim c As DataGridViewColumn

            For Each c In DataGrid1.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next c
        End If


        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        DataGrid1.Columns(3).ReadOnly = False

        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(4).Width = 70 'protocollo
        DataGrid1.Columns(5).Width = 300 'descrizione
        DataGrid1.Columns(6).Width = 130 'documento

        DataGrid1.Columns(7).Visible = False

        DataGrid1.Columns(8).Width = 70
        DataGrid1.Columns(9).Width = 120

        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120

        DataGrid1.Columns(12).Width = 120

        DataGrid1.Columns(9).HeaderText = "Dare in Valuta"

        DataGrid1.Columns(10).HeaderText = "Avere in Valuta"

        DataGrid1.Columns(11).HeaderText = "Dare in €"

        DataGrid1.Columns(12).HeaderText = "Avere in €"

        DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).Width = 220
        DataGrid1.Columns(3).Width = 70

        DataGrid1.Columns(16).Width = 100
        DataGrid1.Columns(15).Visible = False

        For i = 9 To 12
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next


        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 70
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(4).Width = 150
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        TraduciFormDataGrid_Movimenti_Mae()

        On Error Resume Next

        DataGrid1.Rows(0).Selected = False

        If Not IsNt(PosDgv1) Then


            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Keeps the grid 19 pixels narrower than the form and stretches Label21 across the top edge at
    ''' 0,0; layout errors are skipped.
    ''' </summary>
    Private Sub Movimenti_Mae_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 19
        Label21.Width = Me.Width

        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
    End Sub

    ''' <summary>
    ''' On close, hands control to TreatForms.Back_Form, skipping any error it raises.
    ''' </summary>
    Private Sub Movimenti_Mae_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        TreatForms.Back_Form()
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim xx As Double
        xx = DataGrid1.RowCount

        ' F12 resets the row template and every existing row to a height of 19; other keys do
        ' nothing here.
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets the button and label captions for the language in the shared Id_LinguaClient: EN, ES,
    ''' PO and FR each have their own set, and any other value falls to the Italian captions. Errors
    ''' are skipped, so a missing control does not stop the other captions.
    ''' </summary>
    Private Sub TraduciFormMovimenti_Mae()

        On Error Resume Next


        Select Case Id_LinguaClient

            Case Is = "EN"
                Command1.Text = "View rows"
                Label1.Text = "Find Amount"
                Label2.Text = "Name"
                Label21.Text = "Records by Account"
                Label3.Text = "Number"
                Label4.Text = "Currency"
                Label5.Text = "Balances"
                Label6.Text = "Date"
                Label8.Text = "Budget"
                Label9.Text = "Exclude Closures"

            Case Is = "ES"
                Command1.Text = "Ver movimiento"
                Label1.Text = "Buscar Monto"
                Label2.Text = "Nombre"
                Label21.Text = "Registros de Cuenta"
                Label3.Text = "Número"
                Label4.Text = "Moneda"
                Label5.Text = "Saldos"
                Label6.Text = "Fecha"
                Label8.Text = "Presupuesto"
                Label9.Text = "Excluir Cierres"

            Case Is = "PO"
                Command1.Text = "Ver movimento"
                Label1.Text = "Pesquisa Montante"
                Label2.Text = "Nome"
                Label21.Text = "Movimentos de conta"
                Label3.Text = "Número"
                Label4.Text = "Moeda"
                Label5.Text = "Saldos"
                Label6.Text = "Data"
                Label8.Text = "Orçamento"
                Label9.Text = "Excluir Escrituras fechamento"
            Case Is = "FR"
                Command1.Text = "Voir mouvement"
                Label1.Text = "Recherche Montant"
                Label2.Text = "Nom"
                Label21.Text = "Mouvements de compte"
                Label3.Text = "Nombre"
                Label4.Text = "Devise"
                Label5.Text = "Soldes"
                Label6.Text = "Date"
                Label8.Text = "Budget"
                Label9.Text = "Exclure fermeture Écritures"
            Case Else
                Command1.Text = "Visualizza movimento"
                Label1.Text = "Cerca Importo"
                Label2.Text = "Nome"
                Label21.Text = "Movimenti del conto"
                Label3.Text = "Numero"
                Label4.Text = "Valuta"
                Label5.Text = "Saldi"
                Label6.Text = "Data"
                Label8.Text = "Budget"
                Label9.Text = "Escludi Scritture di chiusura"
        End Select


    End Sub

End Class
