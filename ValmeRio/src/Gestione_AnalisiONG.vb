' Drives a form that takes a date range and an optional branch, then either reapplies exchange
' rates to ledger rows or builds a cost analysis workbook in Excel. The date boxes, the branch
' combo and the check boxes fill state that the actions read later: C_sede, DataRep, DataFat and
' the start and end dates. Command39 calls CreaVista to recreate two SQL views suffixed with
' NomePc, the second reading the first. It then exports both views to the ONG and PROGETTI sheets
' of a template workbook, adds subtotals and saves it. Closing the form drops the first view and
' resets shared globals.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Friend Class Gestione_AnalisiONG
    Inherits System.Windows.Forms.Form

    Dim ImportoConVirgola As String
    Dim Command02 As New SqlCommand
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim StringaExportDataGrid2 As String
    Dim i, iii As Integer
    ''' <summary>
    ''' Val_Data and valida are passed to Formatta_data by both date KeyPress handlers, which then
    ''' copy Val_Data back into the box and stop when valida is False.
    ''' </summary>
    Dim Val_Data As String
    Dim valida As Boolean
    Dim Passo_attuale, Passi, posizione_datagrid1 As Double
    ''' <summary>
    ''' Selected branch id, taken from DCSede's selected value. It stays 0 until a branch is chosen
    ''' and goes back to 0 on Delete; CreaVista and the rate options add branch filters only when
    ''' IsNt(C_sede) is False.
    ''' </summary>
    Dim C_sede As Double
    Dim NomeFile As String
    Dim TempNum As Integer
    Dim tempIdSede As Integer
    Dim Nr As Integer
    Dim FoglioNr As Integer
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click


        If Check2.CheckState = 0 Then
            DataFat = False
        Else
            DataFat = True
        End If
    End Sub

    ''' <summary>
    ''' Resets the shared Id_Progetto before closing; the FormClosed handler then drops the view and
    ''' restores the other globals.
    ''' </summary>
    Private Sub CommandClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandClose.Click
        Id_Progetto = 0
        Me.Close()

    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        ' An empty or non-date start date falls back to F_DataEsercizio, so the end-date default
        ' below can take its year from it.
        If IsNt(DataInizio.Text) Then DataInizio.Text = F_DataEsercizio

        If IsDate(DataInizio.Text) = False Then DataInizio.Text = F_DataEsercizio
        With DataFine
            ' When empty or not a date, defaults the end date to 31 December of the start year,
            ' then selects it so that typing replaces it.
            If IsNt(.Text) OrElse IsDate(.Text) = False Then .Text = DateSerial(Year(CDate(DataInizio.Text)), 12, 31)
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter is marked Handled so it inserts nothing; an empty box is left alone.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(DataFine.Text) = False Then
                Val_Data = DataFine.Text
                Formatta_data(Val_Data, valida)
                ' An entry Formatta_data cannot format stops here, leaving the text as typed and
                ' focus in the box.
                If valida = False Then GoTo exit_
                DataFine.Text = Val_Data

                ' The range must stay inside one year: an end date in a different year from the
                ' start is replaced by 31 December of the start year, so a range crossing the year
                ' end is cut there.
                If Year(DataFine.Text) <> Year(DataInizio.Text) Then
                    DataFine.Text = DateSerial(Year(CDate(DataInizio.Text)), 12, 31)
                End If

                ' Moves on to the branch combo, the next field in the entry order.
                DCSede.Focus()
            End If
        End If
exit_:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
        End If
    End Sub

    Private Sub Gestione_AnalisiONG_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.AppStarting

        ' Errors in the setup below are skipped so that the form still opens.
        On Error Resume Next

        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormGestione_AnalisiONG()
        On Error Resume Next
        DataRep = False
        ' Start date and balance date come from shared globals; the end date stays empty until
        ' DataFine is entered, when its Enter handler fills it in.
        DataInizio.Text = Id_DataEsercizio
        DataDef = Id_DataBilancio
        ' Both branches leave DataFat False, but Check2 shows checked only when V_vellalor is
        ' True.
        DataFat = 0
        Check2.CheckState = 0
        If V_vellalor = True Then
            DataFat = False
            Check2.CheckState = 1
        End If
        ' NomeContabilità names the ledger table that the rate options put into their SQL; it is
        ' set to partitadoppia here, in each option and on close.
        NomeContabilità = "Partitadoppia"
        On Error Resume Next


        Me.Cursor = Cursors.Default
        DataInizio.Focus()


        Exit Sub

exit_:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub Gestione_AnalisiONG_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        ' Drops the view built by CreaVista for this NomePc; Resume Next lets the close go on when
        ' no analysis was run and the view does not exist.
        sql = "DROP VIEW " & "EstraiCostiONG" & NomePc
        cn.Execute(sql)

        ' Restores shared globals to their defaults before Back_Form is called.
        S_Unione = False
        Stringa_Unione = ""
        Id_Valuta = 0
        NomeContabilità = "Partitadoppia"

        Back_Form()
    End Sub

    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        ' The radio button works as a one-shot trigger: work runs only when it becomes checked,
        ' and it is unchecked at the end of a run so the same option can be chosen again.
        If eventSender.Checked Then

            ' A branch is required; without one the option is cleared at once.
            If IsNt(C_sede) Then
                Option1.Checked = False
                Exit Sub
            End If

            If IsNt(DataFine.Text) Then Exit Sub
            If IsDate(DataFine.Text) = False Then Exit Sub
            If IsNt(DataInizio.Text) Then Exit Sub
            If IsDate(DataInizio.Text) = False Then Exit Sub

            ' The user confirms before any rate is changed; answering No clears the option.
            If MsgBox("InforEuro - " & S_ApplicoCambio, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                Option1.Checked = False
                Exit Sub
            End If


            NomeContabilità = "Partitadoppia"

            ProgressBar1.Visible = True

            ' Called with 10000001 before the rate pass, the same idprogettorendiconto value
            ' CreaVista selects on.
            AggiornaDataFattura(10000001)
            sql = " Update " & NomeContabilità & " set tassocambio=0"

            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  ((Definito =0 or Definito is null) "
            sql = sql & vbCrLf & "  and "

            sql = sql & vbCrLf & "  (SezIva =0 or SezIva is null)) "
            sql = sql & vbCrLf & "   and ( "

            If DataRep = False Then
                sql = sql & vbCrLf & "  datatransazione "
            Else
                sql = sql & vbCrLf & "  DataReport "
            End If

            sql = sql & vbCrLf & "  between " & StringaData(CDate(DataInizio.Text)) & "  AND " & StringaData(CDate(DataFine.Text)) & " ) "

            sql = sql & vbCrLf & "  and  (  datatransazione  >  " & Id_DataBilancio & " )"

            If IsNt(C_sede) = False Then sql = sql & vbCrLf & "  and ( IdSedeCompetenza = " & C_sede & " OR idsedeamm = " & C_sede & ")"
            ' Rates are applied through Applica_NewTassiEuro with the branch, the value 1 and the
            ' date range. Option4 passes 2 in the third argument, the only difference between the
            ' two calls.
            Applica_NewTassiEuro(0, C_sede, 1, CDate(DataInizio.Text), CDate(DataFine.Text), False, False, False)

            ' Follows the rate pass over the same range and passes DataRep, so it uses the same
            ' date column choice as the SQL above.
            ControllaArrotondamentoSoloDare_Avere(CDate(DataInizio.Text), CDate(DataFine.Text), 0, DataRep)

            Option1.Checked = False


            Me.Cursor = Cursors.Default
            ProgressBar1.Visible = False
            ProgressBar2.Visible = False

        End If
    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
        If eventSender.Checked Then

            If IsNt(C_sede) Then
                Option4.Checked = False
                Exit Sub
            End If

            If IsNt(DataFine.Text) Then Exit Sub
            If IsDate(DataFine.Text) = False Then Exit Sub
            If IsNt(DataInizio.Text) Then Exit Sub
            If IsDate(DataInizio.Text) = False Then Exit Sub

            ' Same flow as Option1, but the prompt has no InforEuro prefix and there is no
            ' AggiornaDataFattura step.
            If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                Option4.Checked = False
                Exit Sub
            End If

            Me.Cursor = Cursors.Default

            NomeContabilità = "Partitadoppia"

            ProgressBar1.Visible = True
            sql = " Update " & NomeContabilità & " set tassocambio=0"

            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  ((Definito =0 or Definito is null) "
            sql = sql & vbCrLf & "  and "

            sql = sql & vbCrLf & "  (SezIva =0 or SezIva is null)) "
            sql = sql & vbCrLf & "   and ( "

            If DataRep = False Then
                sql = sql & vbCrLf & "  datatransazione "
            Else
                sql = sql & vbCrLf & "  DataReport "
            End If

            sql = sql & vbCrLf & "  between " & StringaData(CDate(DataInizio.Text)) & "  AND " & StringaData(CDate(DataFine.Text)) & " ) "

            sql = sql & vbCrLf & "  and  (  datatransazione  >  " & Id_DataBilancio & " )"

            If IsNt(C_sede) = False Then sql = sql & vbCrLf & "  and ( IdSedeCompetenza = " & C_sede & " OR idsedeamm = " & C_sede & ")"

            ' Passes 2 where Option1 passes 1; Close_rrcd is then called, a step Option1 does not
            ' take.
            Applica_NewTassiEuro(0, C_sede, 2, CDate(DataInizio.Text), CDate(DataFine.Text), False, False, False)
            ControllaArrotondamentoSoloDare_Avere(CDate(DataInizio.Text), CDate(DataFine.Text), 0, DataRep)
            Close_rrcd()

            Me.Cursor = Cursors.Default

            Option4.Checked = False

            ProgressBar1.Visible = False
            ProgressBar2.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Hides the Excel application, saves the workbook through SalvaXls under NomeFile and restores
    ''' the cursor.
    ''' </summary>
    Private Sub Salva()

        MyXl.Application.Visible = False

        SalvaXls(NomeFile)

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub DCSede_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.Enter

        If V_vellalor = True Then

            ' Both queries return IdSede and Città, grouped so each branch appears once even
            ' though it has many ledger rows.
            sql = "SELECT P.IdSede, Città "

            sql = sql & vbCrLf & " From ElencoSedi ES inner join partitadoppia P on Es.idsede = P.idsede"

            sql = sql & vbCrLf & " Group By P.IdSede, Città ORDER BY Città"
        Else

            sql = "SELECT P.idsedecompetenza as IdSede, Città "

            sql = sql & vbCrLf & " From ElencoSedi ES inner join partitadoppia P on Es.idsede = P.idsedecompetenza"

            sql = sql & vbCrLf & " Group By P.idsedecompetenza, Città ORDER BY Città"
        End If
        ' The list is reloaded on every Enter. It holds only branches that have entries in
        ' partitadoppia: by IdSede when V_vellalor, otherwise by idsedecompetenza.
        CaricaCB(DCSede, sql, "Città", "idSede")
        ' C_sede may be 0 or match no branch; lookup errors are ignored.
        On Error Resume Next
        ' Shows the name of the branch already held in C_sede, so reloading the list on Enter
        ' keeps the choice; the text is then selected for overtyping.
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_sede)
        With DCSede
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted

        ' With no committed item there is nothing to store, and C_sede keeps its previous value.
        If DCSede.SelectedValue Is Nothing Then

            Exit Sub
        Else

            ' SelectedValue comes from the idSede column of the loaded rows; it becomes C_sede,
            ' the branch filter for the views and the rate options.
            C_sede = CDbl(DCSede.SelectedValue)
            DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
            DataInizio.Focus()
        End If

    End Sub

    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        ' Enter (13) or Tab (9) leaves the combo only once a branch is set; otherwise focus stays
        ' here.
        If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then
            If IsNt(C_sede) Then
                DCSede.Focus()
                Exit Sub
            End If

            If Not IsNt(C_sede) Then
                DataInizio.Focus()
            End If
            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub Command39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command39.Click
        On Error GoTo exit_

        ' Each check exits silently, so an empty or invalid date makes the button do nothing.
        If IsNt(DataInizio.Text) Then Exit Sub
        If IsNt(DataFine.Text) Then Exit Sub
        If IsDate(DataInizio.Text) = False Then Exit Sub
        If IsDate(DataFine.Text) = False Then Exit Sub

        Dim LastYear As Integer = Year(DataFine.Text)

        ' The views must exist before the exports below. They are rebuilt on every run because the
        ' current dates and branch are written into the view SQL.
        CreaVista()

        Dim stringa As String
        Dim curCell As Double
        Dim CurCol As Integer

        ' The workbook is opened from AnalisiCostiONG.xlsx in NomeFolderTemp; its ONG and PROGETTI
        ' sheets receive the two exports.
        stringa = NomeFolderTemp & "\AnalisiCostiONG.xlsx"
        GetExcel(stringa)
        MyXl.Application.Visible = True
        stringa = "ONG"
        FocusSheet(stringa)
        stringa = "Check Expentitures FROM " & DataInizio.Text & " TO " & DataFine.Text

        ' Selecting all cells and then activating A1 places the cursor on the sheet's first cell
        ' before writing.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        CurCol = 1
        curCell = 1
        ' Row 1 holds the title with the date range and row 2 the branch when one is shown; the
        ' data starts at A4.
        MyXl.Application.Cells(curCell, CurCol).Value = stringa
        If IsNt(DCSede.Text) = False Then
            stringa = "Branch " & DCSede.Text
            CurCol = 1
            curCell = 2
            MyXl.Application.Cells(curCell, CurCol).Value = stringa
        End If
        sql = "SELECT       "
        sql = sql & vbCrLf & " Titolo"
        sql = sql & vbCrLf & " , BudgetItem"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , NomeConto"
        sql = sql & vbCrLf & " , Oneri"
        sql = sql & vbCrLf & " , Storni  AS Storni"
        sql = sql & vbCrLf & " , Oneri-Storni AS OneriTot"
        sql = sql & vbCrLf & " , Progetti AS Progetti"
        sql = sql & vbCrLf & " , (Oneri-Storni - Progetti) as Saldo"
        ' Perc is the share of net charges not covered by projects,
        ' (Oneri-Storni-Progetti)/(Oneri-Storni), set to 0 when the net is 0 to avoid dividing by
        ' zero. Example: Oneri 1000, Storni 200 and Progetti 300 give OneriTot 800, Saldo 500 and
        ' Perc 0.625.
        sql = sql & vbCrLf & " , CASE WHEN  (Oneri-Storni) = 0 THEN 0 ELSE (Oneri-Storni - Progetti) / (Oneri-Storni) END AS Perc"

        sql = sql & vbCrLf & " FROM       EstraiCostiONG" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Titolo"
        sql = sql & vbCrLf & " , BudgetItem"
        sql = sql & vbCrLf & " , ContoReport"


        ' Taken in SELECT order, the columns are Titolo A, BudgetItem B, ContoReport C, NomeConto
        ' D, Oneri E, Storni F, OneriTot G, Progetti H, Saldo I, Perc J.
        ExportRsetInXls("A4", sql)

        ' Subtotal column positions within A3:J: 5 to 9 are Oneri through Saldo, so Perc is not
        ' summed.
        Dim myResults() As Integer = {5, 6, 7, 8, 9}


        ' N_RigheRset holds the row count of the last export; subtotals are added only when it is
        ' set.
        If IsNt(N_RigheRset) = False Then

            ' The range reaches ten rows past the exported count, so 50 exported rows give A3:J60.
            Dim RigheEs As Long = (N_RigheRset + 10)
            ApriDbSede.Stringa = "A3:J" & RigheEs
            MyXl.Application.Visible = True
            MyXl.Application.Cells(2, 1).select
            MyXl.Application.Range(ApriDbSede.Stringa).Select()
            With MyXl.Application.Selection

                ' Groups on column 1, Titolo, and adds a summed row under each title group;
                ' Replace:=True removes any earlier subtotals in the range first.
                .Subtotal(GroupBy:=1, [Function]:=XlConsolidationFunction.xlSum, TotalList:=myResults, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

            End With

        End If

        stringa = "PROGETTI"
        FocusSheet(stringa)
        stringa = "Check Expentitures FROM " & DataInizio.Text & " TO " & DataFine.Text

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()


        CurCol = 1
        curCell = 1
        MyXl.Application.Cells(curCell, CurCol).Value = stringa
        If IsNt(DCSede.Text) = False Then
            stringa = "Branch " & DCSede.Text
            CurCol = 1
            curCell = 2
            MyXl.Application.Cells(curCell, CurCol).Value = stringa
        End If

        ' Taken in SELECT order, the columns are BudgetItem A, Titolo B, ContoReport C, NomeConto
        ' D, TitoloBreve E, category F, Gruppi G, BLine H, Sottogruppi I, Oneri-Storni J,
        ' DettProgetti K.
        sql = "SELECT "
        sql = sql & vbCrLf & "  BudgetItem"
        sql = sql & vbCrLf & "      ,Titolo"
        sql = sql & vbCrLf & "      ,ContoReport"
        sql = sql & vbCrLf & "      ,NomeConto"
        sql = sql & vbCrLf & "      ,TitoloBreve"
        sql = sql & vbCrLf & "      ,category"
        sql = sql & vbCrLf & "      ,Gruppi"
        sql = sql & vbCrLf & "      ,BLine"
        sql = sql & vbCrLf & "      ,Sottogruppi"
        sql = sql & vbCrLf & "      ,Oneri-Storni"
        sql = sql & vbCrLf & "      ,DettProgetti"
        sql = sql & vbCrLf & " FROM EstraiDetRecuperiONG" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "    BudgetItem"
        sql = sql & vbCrLf & "      ,TitoloBreve"
        sql = sql & vbCrLf & "      ,Titolo"
        sql = sql & vbCrLf & "      ,ContoReport"
        sql = sql & vbCrLf & "      ,NomeConto"

        ExportRsetInXls("A4", sql)

        ' Positions 10 and 11 are columns J and K, the net charges and DettProgetti.
        Dim myResults2() As Integer = {10, 11}

        If IsNt(N_RigheRset) = False Then

            Dim RigheEs As Long = (N_RigheRset + 10)
            ApriDbSede.Stringa = "A3:K" & RigheEs
            MyXl.Application.Visible = True
            MyXl.Application.Cells(2, 1).select
            MyXl.Application.Range(ApriDbSede.Stringa).Select()
            With MyXl.Application.Selection

                ' The first pass groups by BudgetItem, column 1, and replaces any existing
                ' subtotals.
                .Subtotal(GroupBy:=1, [Function]:=XlConsolidationFunction.xlSum, TotalList:=myResults2, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

            End With

            Dim RigheEs2 As Long = (N_RigheRset + 10)
            ApriDbSede.Stringa = "A3:K" & RigheEs2
            MyXl.Application.Visible = True
            MyXl.Application.Cells(2, 1).select
            MyXl.Application.Range(ApriDbSede.Stringa).Select()
            With MyXl.Application.Selection

                ' The second pass groups by TitoloBreve, column 5, with Replace:=False, so its
                ' subtotals nest inside the BudgetItem groups instead of removing them.
                .Subtotal(GroupBy:=5, [Function]:=XlConsolidationFunction.xlSum, TotalList:=myResults2, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

            End With

        End If

        ' The name is built from the branch text and the year of the end date; an empty branch
        ' leaves two underscores side by side.
        Dim FileExcel As String = "CheckNGOsOwnCosts_" & DCSede.Text & "_" & Year(DataFine.Text)

        MyXl.Application.Visible = False

        SalvaXls(FileExcel)

        Exit Sub

' Any error shows its message, and Resume Next carries on at the next statement, so one failed
' step does not stop the rest.
exit_:
        MsgBox(Err.Description)
        Resume Next

    End Sub


    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ' CheckBox1 and CheckBox2 act as a pair: checking one unchecks the other and sets DataRep,
        ' here True so the rate options filter on DataReport. Unchecking leaves DataRep as it was.
        If CheckBox2.CheckState = 1 Then
            CheckBox1.CheckState = 0
            DataRep = True
        Else
        End If
    End Sub

    Private Sub CheckBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        ' Checking this box sets DataRep to False, so the rate options filter on datatransazione.
        If CheckBox1.CheckState = 1 Then
            CheckBox2.CheckState = 0
            DataRep = False
        Else
        End If

    End Sub

    Private Sub DCSede_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
        ' KeyValue 46 is the Delete key. It clears the branch and returns C_sede to its starting
        ' value of 0.
        If e.KeyValue = 46 Then
            C_sede = 0
            DCSede.Text = ""
        End If


    End Sub

    Private Sub Button37_Click(sender As Object, e As EventArgs) Handles Button37.Click

        ' Each of the two gates blocks the other form on its own: a global branch id above 1, or
        ' AB_Inserisci being False.
        If Id_SedeGlobale > 1 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        ' This form is hidden rather than closed, so its state survives while the other form is
        ' open.
        LoadForm("ContiSpesoItalia", True)
        Me.Hide()

    End Sub

    Private Sub DataInizio_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataInizio.Enter

        ' Falls back to F_DataEsercizio for empty or non-date text, then selects the whole text
        ' for overtyping.
        If IsNt(DataInizio.Text) Then DataInizio.Text = F_DataEsercizio
        If IsDate(DataInizio.Text) = False Then DataInizio.Text = F_DataEsercizio

        With DataInizio
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Unlike in DataFine, Enter is not marked Handled here; a valid date is reformatted and
        ' focus moves to DataFine.
        If KeyAscii = 13 Then
            If IsNt(DataInizio.Text) = False Then
                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, valida)
                ' Invalid text is left as typed and focus stays in the box.
                If valida = False Then GoTo exit_
                DataInizio.Text = Val_Data
                If IsNt(DataInizio.Text) Then DataInizio.Text = F_DataEsercizio
                DataFine.Focus()
            End If
        End If

exit_:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub CreaVista()
        ' Dropping first lets CREATE VIEW succeed on a rerun; the drop fails when the view is
        ' absent, so errors are skipped.
        On Error Resume Next
        sql = "DROP VIEW " & "EstraiCostiONG" & NomePc
        cn.Execute(sql)

        ' From here on, errors jump to exit_, which shows the message and passes the failed
        ' statement text to SalvaInTxtComando.
        On Error GoTo exit_

        ' Builds one row per account in conti, joined to its contiTitoli title. Oneri sums
        ' EuroDepositi and Storni sums EuroPrelievi, and CASE turns an empty sum into 0.
        sql = "CREATE VIEW " & "EstraiCostiONG" & NomePc & " AS ( "
        sql = sql & vbCrLf & "Select "
        sql = sql & vbCrLf & "  contiTitoli.BudgetItem"
        sql = sql & vbCrLf & ", contiTitoli.Titolo"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.NomeConto"
        sql = sql & vbCrLf & ", CASE WHEN SUM(partitadoppia.EuroDepositi) IS NULL THEN 0 Else SUM(partitadoppia.EuroDepositi) END AS Oneri"
        sql = sql & vbCrLf & ", CASE WHEN SUM(partitadoppia.EuroPrelievi) IS NULL THEN 0 Else SUM(partitadoppia.EuroPrelievi) END AS Storni"

        ' For each account, Progetti sums EuroPrelievi on rows with idprogettorendiconto above
        ' 10000001 in the date range. When a branch is chosen, this subquery applies the same
        ' IdSedeCompetenza filter as the outer rows.
        sql = sql & vbCrLf & ", (SELECT CASE WHEN SUM( EuroPrelievi) IS NULL THEN 0 Else SUM( EuroPrelievi) END  AS Saldo"
        sql = sql & vbCrLf & "                FROM            partitadoppia AS P"
        sql = sql & vbCrLf & "                WHERE        (IDConto = partitadoppia.IDConto) "
        sql = sql & vbCrLf & "                AND (DataTransazione BETWEEN " & StringaData(DataInizio.Text) & "  AND " & StringaData(DataFine.Text) & ") "
        sql = sql & vbCrLf & "                AND (p.idprogettorendiconto > 10000001)"
        If IsNt(C_sede) = False Then sql = sql & vbCrLf & "                AND (P.IdSedeCompetenza =" & C_sede & ")"
        sql = sql & vbCrLf & "                  AND "
        sql = sql & vbCrLf & "                      (NOT EXISTS "
        sql = sql & vbCrLf & "                          ( SELECT idconto FROM  partitadoppia AS B  "
        sql = sql & vbCrLf & "                           WHERE"
        sql = sql & vbCrLf & "                          (B.NumeroTransazione =P.NumeroTransazione"
        sql = sql & vbCrLf & "                          and B.idsede = p.idsede)"
        ' NOT EXISTS leaves out any transaction (same NumeroTransazione and idsede) that has a
        ' line on the account returned by Id_contoChiusuraE().
        sql = sql & vbCrLf & "                       and ( B.Idconto = " & Id_contoChiusuraE() & ")))) AS Progetti"
        sql = sql & vbCrLf & ",  partitadoppia.IDConto"

        sql = sql & vbCrLf & "FROM            conti "
        sql = sql & vbCrLf & "INNER JOIN  contiTitoli ON conti.IdTitolo = contiTitoli.IdTitolo "
        ' The WHERE below tests partitadoppia columns, so accounts with no matching rows do not
        ' appear even though the join is LEFT.
        sql = sql & vbCrLf & "LEFT JOIN  partitadoppia ON conti.IdConto = partitadoppia.IDConto"
        sql = sql & vbCrLf & "WHERE        (DataTransazione BETWEEN " & StringaData(DataInizio.Text) & "  AND " & StringaData(DataFine.Text) & ") "
        ' The outer rows are only those with idprogettorendiconto equal to 10000001, while
        ' Progetti counts rows above that value.
        sql = sql & vbCrLf & "AND (partitadoppia.idprogettorendiconto = 10000001)"
        sql = sql & vbCrLf & "AND "
        sql = sql & vbCrLf & " ((NOT EXISTS "
        sql = sql & vbCrLf & "      ( SELECT idconto FROM  partitadoppia AS B  "
        sql = sql & vbCrLf & "              WHERE"
        sql = sql & vbCrLf & "              (B.NumeroTransazione =partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & "              and B.idsede = partitadoppia.idsede)"
        sql = sql & vbCrLf & "              and (  B.Idconto = " & Id_contoChiusuraE() & " ))))  "
        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "AND (partitadoppia.IdSedeCompetenza =" & C_sede & ")"
        End If
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "contiTitoli.BudgetItem"
        sql = sql & vbCrLf & ", contiTitoli.Titolo"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.NomeConto"
        ' IDConto is selected and grouped so the second view can join back to ledger rows through
        ' it.
        sql = sql & vbCrLf & ", partitadoppia.IDConto"

        If V_vellalor = True Then

            ' With V_vellalor, accounts are limited by ContoReport, compared as text between the
            ' two bounds (the % is a plain character here, not a wildcard), minus the nine codes
            ' listed.
            sql = sql & vbCrLf & "HAVING        "
            sql = sql & vbCrLf & "(conti.ContoReport BETWEEN N'V99.01.%' AND N'Z99.01.9999') "
            sql = sql & vbCrLf & "AND (NOT (conti.ContoReport = N'V99.05.0006' "
            sql = sql & vbCrLf & "OR  conti.ContoReport = N'V99.05.0005' "
            sql = sql & vbCrLf & "OR  conti.ContoReport = N'V99.05.0003' "
            sql = sql & vbCrLf & "OR  conti.ContoReport = N'V99.05.0004' "
            sql = sql & vbCrLf & "OR  conti.ContoReport = N'Z99.01.0003' "

            sql = sql & vbCrLf & "OR  conti.ContoReport = N'V99.04.0018' "
            sql = sql & vbCrLf & "OR  conti.ContoReport = N'V99.01.0002' "
            sql = sql & vbCrLf & "OR  conti.ContoReport = N'V99.02.0002' "
            sql = sql & vbCrLf & "OR  conti.ContoReport = N'V99.06.0001'))"

        End If

        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        On Error Resume Next
        sql = "DROP VIEW " & "EstraiDetRecuperiONG" & NomePc
        cn.Execute(sql)

        On Error GoTo exit_

        ' This view reads EstraiCostiONG, so it must be created after it. It breaks each account's
        ' figures down by project and group.
        sql = "CREATE VIEW " & "EstraiDetRecuperiONG" & NomePc & " AS ( "

        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & "TOP (100) PERCENT "
        sql = sql & vbCrLf & "  EstraiCostiONG" & NomePc & ".BudgetItem"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".Titolo"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".ContoReport"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".NomeConto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", gruppicoge.category"
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem as BLine"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi"
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".Oneri"

        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".Storni"
        ' DettProgetti nets deposits minus withdrawals over the P2 lines.
        sql = sql & vbCrLf & ", SUM(P2.EuroDepositi - P2.EuroPrelievi) AS DettProgetti"

        sql = sql & vbCrLf & "FROM            EstraiCostiONG" & NomePc & " "
        ' P1 are the account's withdrawal lines. P2 are all lines of the same transaction at the
        ' same IdSede, P1 included, and supply the project and the group.
        sql = sql & vbCrLf & "INNER JOIN  partitadoppia AS P1 ON EstraiCostiONG" & NomePc & ".IDConto = P1.IDConto AND P1.EuroPrelievi > 0 "
        sql = sql & vbCrLf & "INNER JOIN  partitadoppia AS P2 ON P2.NumeroTransazione = P1.NumeroTransazione AND P2.IdSede = P1.IdSede "
        sql = sql & vbCrLf & "INNER JOIN  gruppicoge ON P2.idgruppo = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & "INNER JOIN  progetti ON P2.idprogettorendiconto = progetti.ID"
        sql = sql & vbCrLf & "WHERE        "
        sql = sql & vbCrLf & "              (NOT EXISTS"
        sql = sql & vbCrLf & "                             (SELECT        IDConto"
        sql = sql & vbCrLf & "                               FROM            partitadoppia AS B"
        sql = sql & vbCrLf & "                               WHERE        (NumeroTransazione = P1.NumeroTransazione) "
        sql = sql & vbCrLf & "                               AND (IdSede = P1.IdSede) "
        sql = sql & vbCrLf & "                              and (  B.Idconto = " & Id_contoChiusuraE() & " )))  "
        sql = sql & vbCrLf & "AND  (P1.DataTransazione BETWEEN " & StringaData(DataInizio.Text) & "  AND " & StringaData(DataFine.Text) & ") "
        ' The project filter here uses P2.IdProgetto, while the first view filters on
        ' idprogettorendiconto; groups are limited to IDMacro 1 or 4.
        sql = sql & vbCrLf & "AND (P2.IdProgetto > 10000001) "
        sql = sql & vbCrLf & "AND (gruppicoge.IDMacro = 1 OR  gruppicoge.IDMacro = 4)"

        ' The branch filter applies to P1's IdSedeCompetenza.
        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "AND (P1.IdSedeCompetenza =" & C_sede & ")"
        End If

        ' Oneri and Storni are grouped on as well, so the same values repeat on every project row
        ' of an account.
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "  EstraiCostiONG" & NomePc & ".BudgetItem"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".Titolo"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".ContoReport"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".NomeConto"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi"
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", gruppicoge.category"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".Storni"
        sql = sql & vbCrLf & ", EstraiCostiONG" & NomePc & ".Oneri"
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


        Exit Sub


exit_:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
    End Sub

    Private Sub TraduciFormGestione_AnalisiONG()

        On Error Resume Next

        ' Captions follow Id_LinguaClient: EN, ES, PO and FR have their own texts, and any other
        ' value gets the Italian set. Resume Next skips any failing assignment.
        Select Case Id_LinguaClient
            Case "EN"
                _SSTab1_TabPage0.Text = "Apply Exchange Rates"
                Button37.Text = "OWN Expenditures"
                Command39.Text = "Analysis"
                Label29.Text = "Use Doc. Date"
                Label32.Text = "Book-Keeping between"
                Label36.Text = "NGO Expenditures and Recoveries"
                Label40.Text = "Branch"


                Lable1.Text = "Use Summary Date"
                Lable11.Text = "Use Report Date"
                Option1.Text = "InforEuro"
                Option4.Text = "Apply OER"

            Case "ES"
                _SSTab1_TabPage0.Text = "Aplicar tipos de cambio"
                Button37.Text = "Gastos PROPIOS"
                Command39.Text = "Análisis"
                Label29.Text = "Utilice Documento Fecha"
                Label32.Text = "Contabilidad entre"
                Label36.Text = "Gastos y recuperaciones de ONG"
                Label40.Text = " Filial"

                Lable1.Text = "Uso Fecha Balance"
                Lable11.Text = "Usar Fecha de informe"
                Option1.Text = "InforEuro"
                Option4.Text = "Aplica TCO"


            Case "PO"
                _SSTab1_TabPage0.Text = "Aplicar taxas de câmbio"
                Button37.Text = "PRÓPRIAS Despesas"
                Command39.Text = "Análise"
                Label29.Text = "Use Document Data"
                Label32.Text = "Libros C. entre"
                Label36.Text = "Despesas e recuperações de ONGs"
                Label40.Text = "Rama"

                Lable1.Text = "Use Data Balanço"

                Lable11.Text = "Use data relatório"

                Option1.Text = "InforEuro"
                Option4.Text = "Aplicar TCO"

            Case "FR"
                _SSTab1_TabPage0.Text = "Appliquer les taux de change"
                Button37.Text = "PROPRES dépenses"
                Command39.Text = "Analyse"

                Label29.Text = "Utilisez Document Date"
                Label32.Text = "Comptabilité entre"
                Label36.Text = "Dépenses et recouvrements des ONG"
                Label40.Text = "Oficine"

                Lable1.Text = "Utiliser la date Bilan"
                Lable11.Text = "Utilisation date de Rapport"
                Option1.Text = "InforEuro"
                Option4.Text = "Appliquer TCO"
            Case Else
                _SSTab1_TabPage0.Text = "Applica Tassi di Cambio"
                Button37.Text = "Oneri ONG"
                Command39.Text = "Aanalisi Dati"
                Label29.Text = "Usa Data Documento"
                Label32.Text = "Contabilità tra"
                Label36.Text = "Oneri ONG e Recuperi"
                Label40.Text = "Sede"

                Lable1.Text = "Usa Data Bilancio"
                Lable11.Text = "Usa Data Report"
                Option1.Text = "InforEuro"
                Option4.Text = "BdI"


        End Select


    End Sub


End Class
