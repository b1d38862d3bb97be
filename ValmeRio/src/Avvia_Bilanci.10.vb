' Builds balance reports and a financial-flows export from a date range and the current project,
' sede, state, area and currency selections. The button handlers check the dates and selections,
' call shared routines that fill balance data, and then open named reports through AccessReport,
' write an Excel workbook, or pass the dates and check boxes to a preparaMastri form. C_Progetto,
' C_Sede, C_Stato, Id_Area and Id_Valuta are shared state. The combo and key handlers set them and
' the buttons read them, and empty ones are often replaced by 0 before use. The date boxes
' reformat their text when Enter is pressed, and a formatted start date also rebuilds several
' views.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports ADODB


Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prints the balance without currency conversion, always in Euro, choosing among a project
    ''' branch and three local branches, with a report name picked by the area, sede and CheckBox1
    ''' settings.
    ''' </summary>
    Private Sub Command84_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command84.Click
        ' When either date fails the IsNothing.IsNt check, the user is warned and focus returns to
        ' the start date, so nothing is computed.
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        ' An invalid date returns focus to the faulty box with no message.
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        ' Project branch: used whenever C_Progetto is set, whatever the sede or area.
        If Not IsNothing.IsNt(C_Progetto) Then
            If Not IsNothing.IsNt(Id_Area) Then

                ' With an area selected, the project's own area is looked up in AreaBilProgetti.
                ' If it differs from Id_Area, the handler stops silently after restoring the
                ' cursor, so no report is printed for a project outside the chosen area.
                Dim AreaPr As Double = CaricaValore("AreaBilProgetti", "IdAreaBil", "idprogetto", C_Progetto)
                If Id_Area <> AreaPr Then
                    Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
            StampaBilancioProgettoValuta(DataInizio.Text, DataFine.Text, C_Progetto, "Euro", False, True)
            StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
            Label12.Visible = False
            ' CheckBox1 is shown only once a project is chosen. When checked, the
            ' chart-of-accounts variant is filled, and its Hq report is used when a sede is also
            ' set.
            If CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked Then
                StampaBilancioBisValutaProgetto(DataInizio.Text, DataFine.Text, C_Progetto, C_Sede, "Euro", False, True)
                If Not IsNothing.IsNt(C_Sede) Then

                    AccessReport(Percorso_db, "BilancioNoValPdcProgettoHq", 2)
                Else
                    AccessReport(Percorso_db, "BilancioNoValPdcProgetto", 2)
                End If
            Else
                ' Without CheckBox1, the area takes priority over the sede. Area-only and
                ' neither-set both print BilancioPrNoVal, and only sede-without-area prints the Hq
                ' report.
                If Not IsNothing.IsNt(Id_Area) Then
                    AccessReport(Percorso_db, "BilancioPrNoVal", 2)
                ElseIf Not IsNothing.IsNt(C_Sede) Then
                    AccessReport(Percorso_db, "BilancioPrNoValHq", 2)

                Else
                    AccessReport(Percorso_db, "BilancioPrNoVal", 2)

                End If
            End If
        Else
            'Bilancio LoCo
            If Not IsNothing.IsNt(Id_Area) Then
                StampaBilancioBisValuta(DataInizio.Text, DataFine.Text, C_Sede, "Euro", False, True)
                StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
                AccessReport(Percorso_db, "BilancioIaNoval", 2)
            ElseIf Not IsNothing.IsNt(C_Sede) Then
                StampaBilancioBisValuta(DataInizio.Text, DataFine.Text, C_Sede, "Euro", False, True)
                StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
                AccessReport(Percorso_db, "BilancioHqNoval", 2)
            Else
                ' With no project, area or sede, the balance table is recreated and filled with
                ' every filter and the Check3 and Check7 flags, and links are refreshed before the
                ' report opens.
                CreaTabellaBilanci()
                CaricaValoriBilanci("Euro", DataInizio.Text, DataFine.Text, False, CBool(Check3.CheckState), CBool(Check7.CheckState), C_Stato, C_Progetto, C_Sede, C_Donor, C_Coord, True)
                RefreshLinks()
                AccessReport(Percorso_db, "BilancioNoval", 2)
            End If
        End If
        Cursor = Cursors.Default
        Exit Sub

    End Sub
    ''' <summary>
    ''' Prints the Bilancio2018PdCProgetti report for one project; a project is required in addition
    ''' to both dates.
    ''' </summary>
    Private Sub Command85_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command85.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Or IsNothing.IsNt(C_Progetto) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        ' An empty sede becomes 0 so StampaBilancioBL always receives a number.
        If IsNothing.IsNt(C_Sede) Then C_Sede = 0
        If IsNothing.IsNt(C_Progetto) Then Exit Sub
        ' CheckState is Unchecked (0), Checked (1) or Indeterminate (2). Forcing anything but
        ' Checked to Unchecked makes CInt(Check3.CheckState) 0 or 1; for example, Indeterminate
        ' (2) is passed as 0.
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        Cursor = Cursors.WaitCursor
        StampaBilancioBL(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, "Euro", C_Sede,
                         CInt(Check3.CheckState), C_Stato, C_Donor, CInt(Check1.CheckState), -1, CInt(Check7.CheckState))
        RefreshLinks()
        AccessReport(Percorso_db, "Bilancio2018PdCProgetti", 2)
        Cursor = Cursors.Default
        Exit Sub
    End Sub
    ''' <summary>
    ''' Prepares the per-currency detail and then opens the preparaMastri_AccesCurr form with this
    ''' form's dates and check boxes.
    ''' </summary>
    Private Sub Command89_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command89.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        ' At least one of state, project or sede must be chosen, and a currency must also be set.
        If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        ' Empty selections are set to 0 before being copied into Id_sede, Id_Stato and
        ' Id_Progetto, which the called routines can read.
        If IsNothing.IsNt(C_Sede) Then C_Sede = 0
        If IsNothing.IsNt(C_Stato) Then C_Stato = 0
        If IsNothing.IsNt(C_Progetto) Then C_Progetto = 0

        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' Escluso decides whether the accounting table name is PN_loco or Partitadoppia.
        If Escluso = True Then
            NomeContabilità = "PN_loco"
        Else
            NomeContabilità = "Partitadoppia"
        End If

        Id_sede = C_Sede
        Id_Stato = C_Stato
        Id_Progetto = C_Progetto

        StampaDettaglioStampaInValuta(DataInizio.Text, DataFine.Text, C_Sede, DCValute.Text)

        StampaDettaglioSedeInValuta(DataInizio.Text, DataFine.Text, C_Sede, DCValute.Text)
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' The start date goes into both DataInizio0 and DataInizio1 of the loaded form. This form
        ' is then hidden, not closed, so its values remain available.
        TreatForms.LoadForm("preparaMastri_AccesCurr", True)
        PreparaMastri_AccesCurr.DataInizio0.Text = DataInizio.Text
        PreparaMastri_AccesCurr.DataInizio1.Text = DataInizio.Text
        PreparaMastri_AccesCurr.DataFine.Text = DataFine.Text
        PreparaMastri_AccesCurr.Check1.CheckState = Check1.CheckState
        PreparaMastri_AccesCurr.Check7.CheckState = Check7.CheckState
        PreparaMastri_AccesCurr.Check3.CheckState = Check3.CheckState
        Me.Hide()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Clears Id_Valuta before opening preparaMastri_Acces, so that form starts without a currency
    ''' selection.
    ''' </summary>
    Private Sub Command90_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command90.Click
        Id_Valuta = 0
        TreatForms.LoadForm("preparaMastri_Acces", True)
        Me.Hide()
    End Sub
    Private Sub Command91_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command91.Click
        Id_Valuta = 0
        TreatForms.LoadForm("preparaMastri_Acces", True)
        Me.Hide()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds the financial-flows workbook in Euro, formats it, exports the flow, optional detail
    ''' and summary sheets, and saves it under a name made from the current selections.
    ''' </summary>
    Private Sub Command95_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command95.Click
        ' Any empty or invalid date stops the export with a period message.
        If IsNothing.IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            MsgBox(S_SelPeriodo)
            DataFine.Focus()
            Exit Sub
        End If


        ' The detail flags are reset on every run and then set only from Check5 and Check6, so
        ' earlier runs leave no trace.
        DetField = False
        DetProj = False

        ConField = False
        ConField = False
        Cursor = Cursors.Hand
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then DetField = True

        If Check6.CheckState = System.Windows.Forms.CheckState.Checked Then DetProj = True

        ' The currency is fixed to Euro and BCurr to False here, whatever the user picked in
        ' DCValute.
        BCurr = False
        Id_Valuta = 1001
        DCValute.Text = "Euro"
        GetExcel(NomeFolderTemp & "\Flows.xlsx")

        ' A failure opening the Partitadoppia recordset is passed over by jumping to L0. If the
        ' recordset did open, it is closed again below.
        On Error GoTo L0
        NomeContabilità = "Partitadoppia"
        rrcd1.Open(NomeContabilità, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
L0:
        ' From here to the end of the method, any error in the export, formatting or saving steps
        ' stops the export and is reported to the user.
        On Error GoTo -1
        On Error GoTo ErrFlussi
        If rrcd1.State = ObjectStateEnum.adStateOpen Then rrcd1.Close()


        Label5.Visible = True

        CreaFlussiBilancio(DataInizio.Text, DataFine.Text, BCurr, ConField, DetField, DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)
        Label5.Visible = False
        ' After the flows are filled, the whole Flows sheet is selected so the font settings below
        ' apply to every cell.
        FocusSheet("Flows")
        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"

            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' The second font block also sets size 8 for all cells.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"

            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone

        End With


        ExportaFlussi()

        xlBook.Application.Visible = False


        ' The detailed charges export runs only when the user answers Yes; the summary export
        ' always runs.
        If MsgBox(S_AskExpDet, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then ExportDetOneriEuro()


        ExportRiep()
        xlBook.Application.Visible = False

        ' The file name is FinFlows followed by each non-empty selection text in order: state,
        ' sede, project and area. For example, a state "A" and project "B" give FinFlowsAB.
        NomeFile = "FinFlows"
        If Not IsNothing.IsNt(DCStato.Text) Then NomeFile += DCStato.Text
        If Not IsNothing.IsNt(DataSede.Text) Then NomeFile += DataSede.Text
        If Not IsNothing.IsNt(DataProgetto.Text) Then NomeFile += DataProgetto.Text
        If Not IsNothing.IsNt(DcAreaBil.Text) Then NomeFile += DcAreaBil.Text

        Cursor = Cursors.Default
        SalvaXls(NomeFile)
        Close_rrcd()
        DetField = False
        DetProj = False
        ConField = False
        Exit Sub
' Any error after L0 lands here: the progress label is hidden, the cursor is restored and the
' error text is shown. The flags are then not reset and Close_rrcd is not called.
ErrFlussi:
        Label5.Visible = False
        Cursor = Cursors.Default
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Selects the whole end date on entry so typing replaces it.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .SelectionStart = 0
            .SelectionLength = Len(DataFine.Text)
        End With
    End Sub

    ''' <summary>
    ''' Enter (code 13) is consumed. The box takes the text from Val_Data only when valida is true
    ''' after Formatta_data, and then moves focus to the project combo.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNothing.IsNt(DataFine.Text) Then Exit Sub
            Val_Data = DataFine.Text
            Formatta_data(Val_Data, valida)
            If Not valida Then Exit Sub
            DataFine.Text = Val_Data
            DataProgetto.Focus()
        End If
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        ' An empty box is prefilled with the calendar year after F_DataBilancio's year. If that
        ' year is Y, the start becomes 1 January Y+1, and an empty end becomes 31 December Y+1.
        If IsNothing.IsNt(DataInizio.Text) Then DataInizio.Text = DateSerial(Year(F_DataBilancio()) + 1, 1, 1)
        If IsNothing.IsNt(DataFine.Text) Then DataFine.Text = DateSerial(Year(F_DataBilancio()) + 1, 12, 31)
        With DataInizio
            .SelectionStart = 0
            .SelectionLength = Len(DataInizio.Text)
        End With

    End Sub

    ''' <summary>
    ''' Enter formats the start date the same way as the end date, rebuilds the local views when it
    ''' can, and always moves focus to the end date once the date is valid.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
            Val_Data = DataInizio.Text
            Formatta_data(Val_Data, valida)
            If Not valida Then Exit Sub
            DataInizio.Text = Val_Data

            ' The views are rebuilt only when both dates are filled and the end date is valid,
            ' using the start date just formatted.
            If Not IsNothing.IsNt(DataFine.Text) And IsDate(DataFine.Text) And Not IsNothing.IsNt(DataInizio.Text) Then
                VediSpesoLoco(CDate(DataInizio.Text), CDate(DataFine.Text))
                VediOneriPagatiLoco(CDate(DataInizio.Text), CDate(DataFine.Text))
                VediFornitoriPagatiLoco(CDate(DataInizio.Text), CDate(DataFine.Text))
                CreaVistaContEl(DataInizio.Text, DataFine.Text)
                CreaVistaContForfait(DataInizio.Text, DataFine.Text)
            End If

            DataFine.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A committed selection stores its value in C_Progetto, reloads the sedi, and shows the sede
    ''' box together with Label12 and CheckBox1, which Command84 relies on. An empty selection
    ''' changes nothing.
    ''' </summary>
    Private Sub DataProgetto_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DataProgetto.SelectionChangeCommitted
        If DataProgetto.SelectedValue Is Nothing Then

        Else
            C_Progetto = DataProgetto.SelectedValue
            DataProgetto.Text = DataProgetto.GetItemText(DataProgetto.SelectedItem)

            If Not IsNothing.IsNt(C_Progetto) Then
                CaricaSedi()
                ' The combo text is replaced by the project's titolobreve looked up by id, and the
                ' sede box shows the city of the current C_Sede.
                DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
                DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                Label12.Visible = True
                CheckBox1.Visible = True
                DataSede.Enabled = True
                DataSede.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the project combo, showing titolobreve sorted by title with id as the value. The empty
    ''' project and sede selections become 0 first so the lookups receive numbers.
    ''' </summary>
    Private Sub CaricaDcProgetti()
        If IsNothing.IsNt(C_Sede) Then
            C_Sede = 0
        End If
        If IsNothing.IsNt(C_Progetto) Then
            C_Progetto = 0
        End If

        sql = "Select id,titolobreve from progetti order by titolobreve"

        CaricaCB(DataProgetto, sql, "TitoloBreve", "id")

        ' Lookup errors are skipped, leaving the texts as they were.
        On Error Resume Next
        DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

    End Sub
    ''' <summary>
    ''' On entry, the combo shows the title of the current C_Progetto, or the lookup for 0 when none
    ''' is set, and the title is selected.
    ''' </summary>
    Private Sub DataProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataProgetto.Enter

        If IsNothing.IsNt(C_Progetto) Then C_Progetto = 0
        If IsNothing.IsNt(C_Sede) Then C_Sede = 0
        DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        With DataProgetto
            .SelectionStart = 0
            .SelectionLength = Len(DataProgetto.Text)
        End With

    End Sub

    ''' <summary>
    ''' Enter hides Label12 and CheckBox1 and shows them again only when a project is set. Without a
    ''' project, CheckBox1 cannot be used, so Command84's chart-of-accounts variant stays
    ''' unreachable.
    ''' </summary>
    Private Sub DataProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            e.Handled = True


            Label12.Visible = False
            CheckBox1.Visible = False
            If Not IsNothing.IsNt(C_Progetto) Then
                Label12.Visible = True
                CheckBox1.Visible = True
                DataSede.Enabled = True
                DataSede.Focus()
            End If
        End If

    End Sub

End Class
