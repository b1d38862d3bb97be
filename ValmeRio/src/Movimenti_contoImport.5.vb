' Shows the double-entry movements of one account. Load reads the account from conti, fills the
' currency combo and the other combos, then calls Ridimensiona. The key and combo handlers change
' shared form-level state such as C_Valuta, C_rig, PosDgv1, Ricalcolo and sql, then call
' Ridimensiona again; bulk flag changes also call Calcola_Totale. From the grid the user can flag
' or unflag every row, open the current transaction for correction, or export the grid to Excel,
' where it is written header first and then row by row before SalvaXls saves it.
Imports ADODB
Imports Microsoft.Office.Interop.Excel

Imports ValmeRio.CaricaValoriControlli
Imports ValmeRio.ErrorHandling
Imports ValmeRio.VariabiliComuni
Imports ValmeRio.ModuleTraduzioni
Imports ValmeRio.ModuliUniversali
Imports ValmeRio.GestisciExcel
Imports ValmeRio.IsNothing


Partial Friend Class Movimenti_contoImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Currency filter: the value committed here sets C_Valuta, and 0 means no currency is
    ''' selected.
    ''' </summary>
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    Public WithEvents Label21 As System.Windows.Forms.Label


    ''' <summary>
    ''' The keys handled are F12 to reset row heights, Ctrl+[ or F3 for a help message, F11 to
    ''' correct the current transaction, and Ctrl+Z or Ctrl+X to flag or unflag all rows. The scroll
    ''' position and current row are recorded before any key is checked.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        ' With an empty grid CurrentRow is Nothing; the failing assignment is skipped instead of
        ' ending the handler.
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If eventArgs.KeyCode = Keys.F12 Then
            ' The template is set as well as the existing rows, so rows added later also get
            ' height 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
            If IsNt(eventArgs.KeyCode) Then Exit Sub
            On Error Resume Next
            If (eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets) Or eventArgs.KeyCode = Keys.F3 Then
                MsgBox(S_InfoCtrlZ_SelectAll() + vbCrLf + S_InfoCtrlX_UnSelectAll())
            Else
                On Error Resume Next
                If eventArgs.KeyCode = Keys.F11 Then
                    ' Correction is only offered when the active accounting is partitadoppia.
                    If LCase(NomeContabilità) <> "partitadoppia" Then Exit Sub

                    If IsNt(DataGrid1.Rows.Count) Then
                        Exit Sub
                    End If
                    On Error Resume Next
                    PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                    ' Zero is set first so that, if reading CurrentRow fails, PosDgv1 holds 0
                    ' instead of an older row index.
                    PosDgv1 = 0
                    PosDgv1 = DataGrid1.CurrentRow.Index
                    N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                    Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
                    ' Rows of sede 1 can only be corrected when the global sede is also 1.
                    If Sede_Passaggio = 1 And Id_SedeGlobale <> 1 Then
                        MsgBox(S_WarnLivelloSuperiore)
                        Exit Sub
                    End If

                    If IsNt(Sede_Passaggio) Or IsNt(N_transizione) Then Exit Sub
                    ' The flag is cleared before the call, so only an error raised by this
                    ' correction keeps the form visible; otherwise the form hides.
                    ApriDbSede.Errore = False
                    Correggi_Contabilità()
                    If ApriDbSede.Errore Then
                    Else
                        Me.Hide()
                    End If

                End If
                On Error Resume Next
                If (eventArgs.Control And eventArgs.KeyCode = Keys.Z) Then
                    If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
                    C_rig = 0

                    ' One UPDATE is sent per grid row, keyed on that row's idtransazione. Rows
                    ' sharing a transaction repeat the same update. An empty grid runs no
                    ' iterations, but Ridimensiona and Calcola_Totale still run.
                    Do Until C_rig = DataGrid1.Rows.Count
                        sql = "update partitadoppia set Seleziona = 1 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                        EseguiSqlComm(sql)

                        C_rig = C_rig + 1
                    Loop

                    Ridimensiona()
                    Calcola_Totale()

                End If


                If (eventArgs.Control And eventArgs.KeyCode = Keys.X) Then


                    If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
                    C_rig = 0

                    ' Mirror of the Ctrl+Z loop, setting seleziona to 0 for every row shown.
                    Do Until C_rig = DataGrid1.Rows.Count

                        sql = "update partitadoppia set seleziona=0 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                        EseguiSqlComm(sql)

                        C_rig = C_rig + 1
                    Loop


                    Ridimensiona()
                    Calcola_Totale()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selecting all the text means typing replaces the date instead of inserting into it.
    ''' </summary>
    Private Sub DataInizio_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter, an empty box only calls Ridimensiona. Otherwise Formatta_data normalises the text.
    ''' Only when it reports Ok is the text replaced, Ricalcolo set and focus moved to DataFine; an
    ''' invalid date leaves both text and focus unchanged.
    ''' </summary>
    Private Sub DataInizio_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Ok As Boolean
        If KeyAscii = 13 Then
            If IsNt(DataInizio.Text) Then
                Ridimensiona()
            Else

                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, Ok)
                If Ok Then
                    DataInizio.Text = Val_Data
                    Ricalcolo = True
                    DataFine.Focus()
                End If

            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted

        ' SelectedValue is Nothing when no item was committed, so C_Valuta keeps its previous
        ' value.
        If DCValute.SelectedValue Is Nothing Then Exit Sub


        C_Valuta = DCValute.SelectedValue


        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        Ridimensiona()
    End Sub


    Private Sub DCValute_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCValute.Enter
        On Error Resume Next
        ' Entering the combo shows the description that belongs to the current C_Valuta, whatever
        ' text was typed before.
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DCValute
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCValute_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            On Error Resume Next
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            Ridimensiona()
        End If

    End Sub

    Private Sub DCValute_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DCValute.KeyUp
        ' Delete without Shift clears the currency filter by putting C_Valuta back to 0.
        If eventArgs.Shift = 0 And eventArgs.KeyCode = Keys.Delete Then

            C_Valuta = 0
            Ridimensiona()

        End If
    End Sub

    Private Sub Europrelievi_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter the amount is rewritten with two decimals, and non-numeric text becomes 0 with
        ' two decimals, before Ridimensiona runs.
        If KeyAscii = 13 Then


            If IsNumeric(Europrelievi.Text) Then
                Dim Testo As String = Europrelievi.Text
                ControllaVirgola(Testo)
                Europrelievi.Text = FormatNumber(Testo, 2)
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If
            Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Movimenti_contoImport_Resize(eventSender As Object, eventArgs As EventArgs) Handles Me.Resize
        On Error Resume Next
        With Me
            ' The grid keeps a 19-pixel margin in width. Its height fills the form minus 55
            ' pixels, e.g. a form height of 600 with the grid top at 100 gives 445. Height is left
            ' out of Label21's BoundsSpecified, so only its position and width change.
            DataGrid1.Width = .Width - 19
            Label21.Width = Me.Width
            Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        End With
        DataGrid1.Height = Me.Height - DataGrid1.Top - 55
    End Sub

    ''' <summary>
    ''' Opens Mastri.xlsx from the temp folder and focuses sheet Mastri. The whole sheet is set to
    ''' Times New Roman size 8. Column names go in row 2 and data starts at row 3.
    ''' </summary>
    Private Sub EsportaInExcel()
        Dim Riga, K1, C_c As Integer
        Dim m As String

        m = NomeFolderTemp & "\Mastri.xlsx"
        GetExcel(m)

        MyXl.Application.Visible = True
        m = "Mastri"
        FocusSheet(m)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"



            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"

            .Size = 8

            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        If DataGrid1.Rows.Count > 0 Then DataGrid1.Rows(0).Selected = True

        Riga = 2
        For C_c = 0 To DataGrid1.Columns.Count - 1


            ' A column is exported when visible, or when it is datatransazione even if hidden.
            ' Like without wildcards is an exact match on the lowercased name. K1 counts only
            ' exported columns, so hidden ones leave no gap: grid columns visible, hidden, visible
            ' land in Excel columns 1 and 2.
            If DataGrid1.Columns(C_c).Visible = True Or LCase(DataGrid1.Columns(C_c).Name) Like "datatransazione" Then
                K1 = K1 + 1

                MyXl.Application.Cells(Riga, K1).Value = DataGrid1.Columns(C_c).Name
            End If

        Next C_c



        C_rig = 0


        ' C_rig is reset to 0 above, and the loop writes one worksheet row per grid row, with K1
        ' restarting at 0 for each row.
        Do Until C_rig = DataGrid1.Rows.Count
            DataGrid1.Rows(C_rig).Selected = True

            C_c = 0
            K1 = 0
            Riga = Riga + 1

            For C_c = 0 To DataGrid1.Columns.Count - 1


                If DataGrid1.Columns(C_c).Visible = True Or LCase(DataGrid1.Columns(C_c).Name) Like "datatransazione" Then
                    K1 = K1 + 1
                    MyXl.Application.Cells(Riga, K1).Value = DataGrid1.Rows(C_rig).Cells(C_c).Value
                End If
            Next C_c

            DataGrid1.Rows(C_rig).Selected = True
            C_rig = C_rig + 1
        Loop
        MyXl.Application.Visible = False


        Salva()

    End Sub
    ''' <summary>
    ''' The workbook is hidden and saved through SalvaXls under the form's name.
    ''' </summary>
    Private Sub Salva()
        Dim s As String
        MyXl.Application.Visible = False

        s = Me.Name
        SalvaXls(s)
    End Sub

    ''' <summary>
    ''' The start date and end date are copied from Gestione_BudgetReportAndSALExtra, with its
    ''' DCInterim used as the end date.
    ''' </summary>
    Private Sub Movimenti_contoImport_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        On Error Resume Next

        DataFine.Text = Gestione_BudgetReportAndSALExtra.DCInterim.Text
        DataInizio.Text = Gestione_BudgetReportAndSALExtra.DataInizio.Text

        C_Valuta = 0


        Dim k_Conto As New Recordset

        k_Conto.Open("select * from conti where idconto=" & CStr(Id_conto), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Id_Valuta = 0

        C_Valuta = 0

        Ricalcolo = True

        ' A missing account closes the recordset and leaves the load here. The currency combo,
        ' translation, Ridimensiona and Quota setup below are then skipped.
        If k_Conto.EOF Then

            k_Conto.Close()
            Exit Sub

        End If

        On Error Resume Next

        Idconto.Text = k_Conto("idconto").Value
        Descrizione.Text = k_Conto("nomeconto").Value
        Numero.Text = k_Conto("numeroconto").Value
        figlio.Text = k_Conto("ContoReport").Value

        k_Conto.Close()


        ' Grouping on currency lists each currency used by this account once, sorted by
        ' description. The left join keeps movements whose currency has no row in valute. The
        ' project condition is added only when Id_ProgettoImport is set.
        sql = " SELECT  P.IdValuta as idValuta ,"
        sql = sql + vbCrLf + " valute.Descrizione as descrizione"
        sql = sql + vbCrLf + " FROM  partitadoppia as p  left JOIN"
        sql = sql + vbCrLf + " valute ON valute.Id = P.IdValuta"
        sql = sql + vbCrLf + " where P.idconto=" & CStr(Id_conto)
        If IsNt(Id_ProgettoImport) = False Then
            sql = sql + vbCrLf + " and "
            sql = sql + vbCrLf + " idprogettorendiconto = "
            sql = sql + CStr(Id_ProgettoImport)
        End If
        sql = sql + vbCrLf + " GROUP BY P.IdValuta, "
        sql = sql + vbCrLf + " valute.Descrizione"
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " valute.Descrizione"

        CaricaCB(DCValute, sql, "Descrizione", "IdValuta")


        On Error Resume Next
        CaricaDcBitem()

        On Error Resume Next

        C_progettorendiconto_old = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value


        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormMovimenti_contoImport()
        DataCombo2.Enabled = True
        Ridimensiona()
        DataGrid1.Focus()
        On Error Resume Next
        DataCombo2.Text = CaricaValore("Conti", "nomeconto", "idconto", C_Conto)


        ' An invalid date only shows a warning; the form still finishes loading.
        If Not IsDate(Gestione_BudgetReportAndSALExtra.DataInizio.Text) Then
            MsgBox(S_WrongDate)
        End If

        If Not IsDate(Gestione_BudgetReportAndSALExtra.DCInterim.Text) Then
            MsgBox(S_WrongDate)
        End If

        ' The percentage starts at 100, shown with two decimals.
        Quota = 100
        Perc.Text = FormatNumber(Quota, 2)
    End Sub

End Class
