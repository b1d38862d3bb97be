' Validates the report filters, picks the ledger table and builds a financial-flows report in
' Excel. The table is PN_loco when Escluso is True, otherwise Partitadoppia. The table is first
' opened and closed to confirm it exists. GetExcel must open Flows.xlsx before CreaFlussiBilancio
' fills it and the Flows sheet is formatted and exported. NomeContabilità is shared state and is
' set back to Partitadoppia on both the success and the error path.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.Office.Interop.Excel
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    'È la pagina di avvio per il report amministrativi approvati solo dall'amministrazione , e non pure da una altra grana presente ad esempio in Motore
    Private Sub Command83_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command83.Click
        ' Currency is required; focus moves to its selector so the user can fill it in.
        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DCValute.Focus()
            Exit Sub
        End If
        ' With And, this fails only when state, project and site are all empty, so any one of them
        ' is enough.
        If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then
            MsgBox(S_NonCompleto)
            DCStato.Focus()
            Exit Sub
        End If
        ' Both dates must be present and parse as dates.
        If IsNothing.IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            MsgBox(S_SelPeriodo)
            DataFine.Focus()
            Exit Sub
        End If
        ' The flags are reset on each click so a previous run's choices don't carry over; the
        ' checkboxes then switch on detail by field and by project.
        DetField = False
        ConField = False
        DetProj = False
        ConField = False
        If Escluso = True Then
            NomeContabilità = "PN_loco"

        Else
            NomeContabilità = "Partitadoppia"

        End If
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then DetField = True
        If Check6.CheckState = System.Windows.Forms.CheckState.Checked Then DetProj = True
        ' The workbook must be open before the report is built, since later steps write into and
        ' format its sheets.
        Call GetExcel(NomeFolderTemp & "\Flows.xlsx")
        If Escluso = True Then
            NomeContabilità = "PN_loco"
        Else
            NomeContabilità = "Partitadoppia"
        End If
        'torno a fare lo stesso controllo dato che si possono aver cancellato contabilità
        On Error GoTo L0
' When Open raises an error, execution goes to L0 and the report stops.
        rrcd1.Open(NomeContabilità, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' From here to the end of the method, runtime errors stop the export and are reported.
        On Error GoTo L0
        ' The recordset is opened only to prove the table can be opened, so it is closed at once.
        rrcd1.Close()
        BCurr = True
        ' The label stays visible during the report build and is hidden again after it, including
        ' at L0.
        Label5.Visible = True
        CreaFlussiBilancio(DataInizio.Text, DataFine.Text, BCurr, ConField, DetField, DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)
        Label5.Visible = False
        Call FocusSheet("Flows")
        ' Selecting every cell makes the font settings below apply to the whole Flows sheet.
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
        ExportaFlussi()

        ' Excel stays hidden unless the user asks for the detail export.
        MyXl.Application.Visible = False
        If MsgBox(S_AskExpDet, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            MyXl.Application.Visible = True
            ExportDetOneri()
        End If
        ExportRiep()
        xlBook.Application.Visible = False
        ' Each non-empty filter text is appended in order: state, site, project, area. For
        ' example, state "A" and project "B" give "FinFlowsAB".
        NomeFile = "FinFlows"
        If Not IsNothing.IsNt(DCStato.Text) Then NomeFile = NomeFile & DCStato.Text
        If Not IsNothing.IsNt(DataSede.Text) Then NomeFile = NomeFile & DataSede.Text
        If Not IsNothing.IsNt(DataProgetto.Text) Then NomeFile = NomeFile & DataProgetto.Text
        If Not IsNothing.IsNt(DcAreaBil.Text) Then NomeFile = NomeFile & DcAreaBil.Text
        Call SalvaXls(NomeFile)
        Call Close_rrcd()
        ' Restores the default ledger so other code sees Partitadoppia after this report.
        NomeContabilità = "Partitadoppia"
        Exit Sub
' Error path: nothing is saved, and the error text is shown to the user.
L0:
        Label5.Visible = False
        NomeContabilità = "Partitadoppia"
        MsgBox(Err.Description)

    End Sub

End Class
