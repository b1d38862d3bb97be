' Two button handlers on the Avvia_Bilanci form build a financial flows workbook in Excel for a
' chosen period and save it. Each handler checks for a currency, for at least one of state,
' project or site, and for two valid dates. It then sets shared flags (DetField, DetProj,
' ConField, BCurr), which are passed unchanged to the flow routines. The steps run in a fixed
' order: GetExcel opens Flows.xlsx from the temp folder, rrcd1 is opened and closed once,
' ExportFlowDonor runs, and the Flows sheet is reformatted. CreaFlussiBilancio and ExportaFlussi
' follow, then an optional detail export, ExportRiep, and finally SalvaXls with a name built from
' the selections. Button6 works in the selected currency, while Button5 forces currency 1001
' labelled Euro.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the export in the currency the user picked (BCurr True), takes the detail flags from
    ''' Check5 and Check6, and leaves ConField False.
    ''' </summary>
    Private Sub Button6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button6.Click

        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DCValute.Focus()
            Exit Sub
        End If

        'COMPLETA DATI
        If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then

            ' The check above uses And, so this message appears only when state, project and site
            ' are all empty; for example, an empty state and project with a site set lets the run
            ' continue.
            MsgBox(S_NonCompleto)
            DCStato.Focus()
            Exit Sub

        End If


        'ATTENZIONE AL PERIODO
        If IsNothing.IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            ' Or does not short-circuit, so both IsDate tests run even on empty text; a missing or
            ' unparsable date at either end stops the run before any Excel work.
            MsgBox(S_SelPeriodo)
            DataFine.Focus()
            Exit Sub
        End If

        ' The flags are reset on every click so the previous run's choices do not carry over; the
        ' checkboxes below can only turn them on.
        DetField = False
        ConField = False
        DetProj = False

        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            DetField = True
        End If

        If Check6.CheckState = System.Windows.Forms.CheckState.Checked Then
            DetProj = True
        End If

        BCurr = True

        'Apre file GestioneFile
        GetExcel(NomeFolderTemp & "\Flows.xlsx")

        ' If rrcd1.Open fails, control goes back to the Inizio label and the open of
        ' NomeContabilità is attempted again before the recordset is closed.
        On Error GoTo Inizio
Inizio:
        'apre il database
        rrcd1.Open(NomeContabilità, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' On Error Resume Next covers only the close below; later failing Excel or export calls
        ' raise their error.
        On Error Resume Next
        'chiude il database
        rrcd1.Close()
        On Error GoTo 0

        ' Label5 is shown only while ExportFlowDonor runs.
        Label5.Visible = True

        'Create flos
        ExportFlowDonor(CDate(DataInizio.Text), CDate(DataFine.Text), BCurr, ConField, DetField, DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)

        Label5.Visible = False

        'Formato testo
        FocusSheet("Flows")

        'Formato testo
        MyXl.Application.Cells.Select()

        ' Cells.Select acts on the active sheet of MyXl, so the font settings below reach every
        ' cell of that sheet, which ends as Times New Roman at size 8.
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' ExportFlowDonor received the current C_Donor; clearing it here means CreaFlussiBilancio
        ' and any later call get an empty donor code.
        C_Donor = ""
        'CREA FLUSSI
        CreaFlussiBilancio(CDate(DataInizio.Text), CDate(DataFine.Text), BCurr, ConField, DetField, DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)

        'EXPORT FLUSSI IN EXCEL
        ExportaFlussi()

        ' Excel is hidden during the export and made visible only if the user accepts the detailed
        ' charges export; it is hidden again after ExportRiep.
        xlBook.Application.Visible = False

        MyXl.Application.Visible = False

        If MsgBox(S_AskExpDet, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            MyXl.Application.Visible = True
            ExportDetOneri()

        End If

        'Export Riepilogo
        ExportRiep()

        xlBook.Application.Visible = False

        ' The name is FinFlows plus the text of each non-empty selection; state IT, an empty site
        ' and project P1 give FinFlowsITP1, and then the four-digit year of DataFine is appended.
        NomeFile = "FinFlows"
        If Not IsNothing.IsNt(DCStato.Text) Then
            NomeFile &= DCStato.Text
        End If

        If Not IsNothing.IsNt(DataSede.Text) Then
            NomeFile &= DataSede.Text
        End If

        If Not IsNothing.IsNt(DataProgetto.Text) Then
            NomeFile &= DataProgetto.Text
        End If

        If Not IsNothing.IsNt(DcAreaBil.Text) Then
        End If

        NomeFile &= CStr(Year(CDate(DataFine.Text)))

        'Salva Export xls
        SalvaXls(NomeFile)

        ' Resets ConField and restores NomeContabilità to Partitadoppia, the source that
        ' rrcd1.Open uses on the next click.
        ConField = False
        NomeContabilità = "Partitadoppia"

    End Sub

    ''' <summary>
    ''' Variant that always works in currency 1001, labelled Euro, with BCurr False; DetField and
    ''' DetProj stay False, and ConField comes from a Yes/No prompt.
    ''' </summary>
    Private Sub Button5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button5.Click


        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DCValute.Focus()
            Exit Sub
        End If

        'COMPLETA DATI
        If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then

            MsgBox(S_NonCompleto)
            DCStato.Focus()
            Exit Sub

        End If


        'ATTENZIONE AL PERIODO
        If IsNothing.IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            MsgBox(S_SelPeriodo)
            DataFine.Focus()
            Exit Sub
        End If

        DetField = False
        DetProj = False
        ConField = False
        ' This overwrites the currency the user chose, so the Id_Valuta check above only requires
        ' that some currency was selected.
        Id_Valuta = 1001
        DCValute.Text = "Euro"
        DetProj = False

        If MsgBox("Vuoi usare il field?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ConField = True
        End If

        BCurr = False

        'Apre file GestioneFile
        GetExcel(NomeFolderTemp & "\Flows.xlsx")

        On Error GoTo Inizio
Inizio:
        'apre il database
        rrcd1.Open(NomeContabilità, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        'chiude il database
        rrcd1.Close()
        On Error GoTo 0

        ' Here Label5 stays visible through CreaFlussiBilancio and ExportaFlussi, not only through
        ' ExportFlowDonor.
        Label5.Visible = True

        'Create flos
        ExportFlowDonor(CDate(DataInizio.Text), CDate(DataFine.Text), BCurr, ConField, DetField, DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)

        'Formato testo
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
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        C_Donor = ""
        'CREA FLUSSI
        CreaFlussiBilancio(CDate(DataInizio.Text), CDate(DataFine.Text), BCurr, ConField, DetField, DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)

        'EXPORT FLUSSI IN EXCEL
        ExportaFlussi()

        Label5.Visible = False

        xlBook.Application.Visible = False

        ' Only the Euro detail routine is used here; Excel is shown before ExportRiep whatever the
        ' answer and stays visible after saving.
        If MsgBox(S_AskExpDet, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            MyXl.Application.Visible = True
            ExportDetOneriEuro()
        End If

        MyXl.Application.Visible = True

        'Export Riepilogo
        ExportRiep()

        ' Unlike Button6, the name includes the DcAreaBil text but no year, so runs for different
        ' years with the same selections produce the same name.
        NomeFile = "FinFlows"
        If Not IsNothing.IsNt(DCStato.Text) Then
            NomeFile &= DCStato.Text
        End If

        If Not IsNothing.IsNt(DataSede.Text) Then
            NomeFile &= DataSede.Text
        End If

        If Not IsNothing.IsNt(DataProgetto.Text) Then
            NomeFile &= DataProgetto.Text
        End If

        If Not IsNothing.IsNt(DcAreaBil.Text) Then
            NomeFile &= DcAreaBil.Text
        End If

        'Salva Export xls
        SalvaXls(NomeFile)

        ConField = False
        ' Close_rrcd runs after saving, and NomeContabilità is not reset here.
        Close_rrcd()
        ConField = False

    End Sub

End Class
