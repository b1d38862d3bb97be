' Drives a supplier payment form whose grid rows come from the fornitoripagamenti table. Lowering
' an ImportoPagamento cell rewrites that row with the smaller amount, sets its Seleziona flag to 1
' and inserts a new instalment row holding the remainder. The Seleziona flag is the state all
' handlers share: CalcolaTotale sums only flagged rows, while the Shown handler and Command1_Click
' reset it to 0 on every row. Module-level values such as SalvaValore, PosDgv1, N_riga, C_IdConto
' and the recordsets rrcd0 and rrcd1 carry state between handlers, so each recordset must be
' closed before another method reopens it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.OleDb
Partial Friend Class ScadenziariRegistrazionePagamenti
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

#End Region

    ' ****** Variabili

    Private Sub DataGrid1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        ' Only edits in the ImportoPagamento column go past the column check below; colname keeps
        ' that column name for the later cell reads and writes.
        Dim colname As String

        Dim importoPagamento As Decimal
        Dim NuovoImportoPagato As Decimal
        Dim NuovoImportoPagatoVal As Decimal
        Dim ImportoSvincolatoVal As Decimal
        Dim TassocEuro As Decimal
        Dim Importoapagare As Decimal
        Dim ImportoDebito As Decimal
        Dim ImportoAperto As Decimal

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        If IsNothing.IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If

        ' A row with no ID has no record to split, so the edit is undone by putting back the value
        ' held in SalvaValore.
        If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value) = True Then
            DataGrid1.Rows(PosDgv1).Cells("ImportoPagamento").Value = SalvaValore
            SalvaValore = ""
            SalvaValoreVal = ""
        Else
            ' ID debito
            N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value
            ' posizione in cui mi sono
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

            PosDgv1 = DataGrid1.CurrentRow.Index

            colname = DataGrid1.Columns(e.ColumnIndex).Name
            Dim ColumnIndex = e.ColumnIndex
            ' Edits in any other column only record the scroll and row position and clear
            ' SalvaValore, and nothing is written to the database.
            If colname = "ImportoPagamento" Then
            Else
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                SalvaValore = ""
                Exit Sub

            End If

            ' An emptied cell is treated as a cancelled edit and gets the previous amount back.
            If IsNothing.IsNt(DataGrid1.Rows(PosDgv1).Cells(colname).Value) Then
                DataGrid1.Rows(PosDgv1).Cells(colname).Value = SalvaValore
                SalvaValore = ""
                SalvaValoreVal = ""
            Else
                ' importoPagamento is the amount before the edit, taken from SalvaValore, and
                ' ImportoAperto below is the new amount typed into the cell; CDec raises an error
                ' if SalvaValore is not numeric, and this handler has no error trap.
                importoPagamento = CDec(SalvaValore)


                If IsNothing.IsNt(importoPagamento) Then
                    ' già abbiamo pagato tutto il debito per cui va sostituito il dato
                    DataGrid1.Rows(PosDgv1).Cells(colname).Value = SalvaValore
                    SalvaValore = ""
                    SalvaValoreVal = ""
                    Exit Sub
                End If


                ImportoAperto = CDec(DataGrid1.Rows(PosDgv1).Cells(colname).Value)
                ImportoSvincolatoVal = CDec(DataGrid1.Rows(PosDgv1).Cells("ImportoPagamentoVal").Value)

                ' The ratio between the currency amount and the amount converts the new amount.
                ' Example: old 1000, currency 1100 gives a ratio of 1.1; typing 400 gives a
                ' currency part of 440, a remainder of 600 and a currency remainder of 1100 - 440
                ' = 660.
                TassocEuro = ImportoSvincolatoVal / importoPagamento

                NuovoImportoPagatoVal = Math.Round(ImportoAperto * TassocEuro, 2)

                Importoapagare = Math.Round(importoPagamento - ImportoAperto, 2)

                ' A new amount larger than the old one gives a negative remainder, and the edit is
                ' rejected by restoring the old amount, so a row can only be split downwards.
                If Importoapagare < 0 Then
                    DataGrid1.Rows(PosDgv1).Cells(colname).Value = SalvaValore
                    SalvaValore = ""
                    SalvaValoreVal = ""
                    Exit Sub
                End If

                ' The currency remainder is found by subtraction, not by multiplying the remainder
                ' by the ratio, so after rounding the two currency parts still add up exactly to
                ' the original currency amount.
                NuovoImportoPagato = Math.Round(ImportoSvincolatoVal - NuovoImportoPagatoVal, 2)

                ' Opened as keyset cursor with optimistic locking; the edited row keeps the new
                ' amounts and gets Seleziona = 1, so CalcolaTotale counts it.
                rrcd1.Open(" SELECT * FROM fornitoripagamenti   where id = " & N_riga, cn, 1, 3)

                If rrcd1.EOF = False Then
                    rrcd1.MoveFirst()
                    rrcd1.Fields("ImportoPagamento").Value = ImportoAperto
                    rrcd1.Fields("ImportoPagamentoVal").Value = NuovoImportoPagatoVal
                    rrcd1.Fields("Seleziona").Value = 1
                    rrcd1.Update()
                End If

                rrcd1.Close()

                ' No new row is inserted when IsNothing.IsNt is true for the remainder.
                If Not IsNothing.IsNt(Importoapagare) Then

                    sql = "select * from  fornitoripagamenti   where id=" & N_riga
                    ' rrcd0 re-reads the row just updated and acts as the source for the new row's
                    ' copied fields; lock type 2 is pessimistic.
                    rrcd0.Open(sql, cn, 1, 2)

                    ' rrcd1 is opened on id=0 and serves as the target of AddNew.
                    rrcd1.Open("select * from  fornitoripagamenti   where id=0", cn, 1, 2)


                    If rrcd0.EOF = False Then
                        ' The new instalment copies debt, currency, rate, supplier, dates and
                        ' references from the source row, keeps RataNr and adds 1 to NrRate;
                        ' pagato is False, and Riba, presentata and Seleziona are 0, so the
                        ' remainder stays open and is not in the total.
                        rrcd1.AddNew()

                        rrcd1.Fields("ImportoPagamento").Value = Importoapagare
                        rrcd1.Fields("ImportoPagamentoVal").Value = NuovoImportoPagato
                        rrcd1.Fields("idDebito").Value = rrcd0.Fields("idDebito").Value
                        rrcd1.Fields("idValuta").Value = rrcd0.Fields("idValuta").Value
                        rrcd1.Fields("Tassoc").Value = rrcd0.Fields("Tassoc").Value
                        rrcd1.Fields("idFornitore").Value = rrcd0.Fields("idFornitore").Value
                        rrcd1.Fields("NrRate").Value = rrcd0.Fields("NrRate").Value + 1
                        rrcd1.Fields("RataNr").Value = rrcd0.Fields("RataNr").Value
                        rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value
                        rrcd1.Fields("DataPagamento").Value = rrcd0.Fields("DataPagamento").Value
                        rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                        rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                        rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
                        rrcd1.Fields("pagato").Value = False
                        rrcd1.Fields("DataPagato").Value = rrcd0.Fields("DataPagato").Value
                        rrcd1.Fields("ImportoPagato").Value = rrcd0.Fields("ImportoPagato").Value
                        rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                        rrcd1.Fields("idtransazione").Value = rrcd0.Fields("idtransazione").Value
                        rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                        rrcd1.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFattura").Value
                        rrcd1.Fields("Bloccata").Value = rrcd0.Fields("Bloccata").Value
                        rrcd1.Fields("Riba").Value = 0
                        rrcd1.Fields("presentata").Value = 0
                        rrcd1.Fields("Seleziona").Value = 0
                        rrcd1.Update()
                    End If

                    rrcd1.Close()
                    rrcd0.Close()

                End If
                ' CalcolaTotale reopens rrcd1, so it can only run here after rrcd1 has been closed
                ' above.
                SalvaValore = ""
                SalvaValoreVal = ""
                N_riga = 0
                Ridimensiona()
                CalcolaTotale()
            End If
        End If

    End Sub
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' C_IdConto is the chosen account; Command1_Click refuses to register while it is empty,
        ' and DCBItem_Enter uses it to show the account name.
        C_IdConto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        Ref_Nr.Focus()

    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        If IsNothing.IsNt(C_IdConto) = False Then
            ' On entering the combo the name of the current account is looked up in conti and the
            ' whole text is selected, so typing replaces it.
            DCBItem.Text = CaricaValore("conti", "NomeConto", "idconto", C_IdConto)
        Else
            DCBItem.Text = ""
        End If
        DCBItem.Select(0, Len(DCBItem.Text))
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13, 9
                Ref_Nr.Focus()
        End Select
    End Sub

    Private Sub DCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp

        ' KeyValue 46 is the Delete key; it clears both the stored account and the shown text.
        If e.KeyValue = 46 Then
            C_IdConto = 0
            DCBItem.Text = ""
            Exit Sub
        End If


        ' F8 without Shift reloads the list with only accounts whose NomeConto or ContoReport
        ' contains the typed text, passed through Controlla_Likestringa before it goes into the
        ' LIKE pattern; the group and mastro filter is the same as for F9 and the Shown handler.
        If e.KeyCode = System.Windows.Forms.Keys.F8 And e.Shift = 0 Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " IdConto "
            sql = sql & vbCrLf & ", NomeConto "
            sql = sql & vbCrLf & ", IdMastro "
            sql = sql & vbCrLf & ", IdGruppi "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " (NomeConto like '%" & Controlla_Likestringa(DCBItem.Text) & "%' "
            sql = sql & vbCrLf & " or ContoReport like '%" & Controlla_Likestringa(DCBItem.Text) & "%') "

            sql = sql & vbCrLf & " AND "

            sql = sql & vbCrLf & " ((IdGruppi like 'C.IV.%' and Idmastro = 3)"
            sql = sql & vbCrLf & " OR"
            sql = sql & vbCrLf & " (idgruppi like 'B.IV%'  and Idmastro = 2))"

            sql = sql & vbCrLf & " ORDER BY IdGruppi,IdMastro Desc, NomeConto "

            CaricaCB2(DCBItem, sql, "nomeConto", "idconto")

            ' After the list is reloaded the text is set back to the name of C_IdConto, and On
            ' Error Resume Next lets a failed lookup pass.
            On Error Resume Next
            DCBItem.Text = CaricaValore("conti", "nomeconto", "idconto", C_IdConto)

        End If

        ' F9 without Shift reloads the full list of accounts in groups C.IV. with mastro 3 or B.IV
        ' with mastro 2, with no text filter.
        If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " IdConto "
            sql = sql & vbCrLf & ", NomeConto "
            sql = sql & vbCrLf & ", IdMastro "
            sql = sql & vbCrLf & ", IdGruppi "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " (IdGruppi like 'C.IV.%' and Idmastro = 3)"

            sql = sql & vbCrLf & " OR"
            sql = sql & vbCrLf & " (idgruppi like 'B.IV%'  and Idmastro = 2)"

            sql = sql & vbCrLf & " ORDER BY IdGruppi,IdMastro Desc, NomeConto "

            CaricaCB2(DCBItem, sql, "nomeConto", "idconto")

            On Error Resume Next
            DCBItem.Text = CaricaValore("conti", "nomeconto", "idconto", C_IdConto)

        End If



    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' With On Error Resume Next active for the whole handler, any step that raises an error is
        ' skipped and the following steps still run.
        On Error Resume Next

        ' posizione di partenza della grid
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index



        ' Checks run in order: both dates must parse, Iddata must pass DataDefinitivaLeggi, an
        ' account must be chosen, then ControllaDate must accept the span from Iddata to
        ' Data_report and Iddata alone; any failure shows a message and exits before anything is
        ' registered.
        If Not IsDate(Iddata.Text) Then
            MsgBox(S_EnterDate)
            Iddata.Focus()

            Exit Sub
        End If

        If Not IsDate(Data_report.Text) Then
            MsgBox(S_EnterDate)
            Data_report.Focus()
            Exit Sub
        End If

        If DataDefinitivaLeggi(CDate(Iddata.Text)) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            Iddata.Focus()
            Exit Sub
        End If

        ' Il conto é obbligatorio
        If IsNothing.IsNt(C_IdConto) Then
            MsgBox(S_MancaConto, MsgBoxStyle.Exclamation)
            DCBItem.Focus()
            Exit Sub
        End If

        If ControllaDate(CDate(Iddata.Text), CDate(Data_report.Text), 10000001, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If ControllaDate(CDate(Iddata.Text), CDate(Iddata.Text), 10000001, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If



        On Error Resume Next
        DataGrid1.Rows(0).Selected = True

        Cursor = System.Windows.Forms.Cursors.AppStarting


        Registra_PrimaNota2023()

        Close_rrcd()
        ' NrIni and NrEnd are read after Registra_PrimaNota2023 returns; they are shown as the
        ' registered range and then passed to P_AggiornaLocoSerie.
        MsgBox("Reg. dal " & CStr(FormatNumber(NrIni, 0)) & " al " & CStr(FormatNumber(NrEnd, 0)))

        P_AggiornaLocoSerie(NrIni, NrEnd, Id_SedeGlobale)

        ' Clearing Seleziona on every row empties the selection, so the CalcolaTotale call after
        ' it shows 0,00.
        EseguiSqlComm("update fornitoripagamenti set seleziona =0")
        Ridimensiona()
        CalcolaTotale()
        Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False

    End Sub


    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        ' Partitario is closed only when IsLd reports it loaded; C_SedeCompetenza is reset and the
        ' recordsets are closed before the form itself closes.
        If IsLd("Partitario") Then
            Partitario.Close()
        End If
        C_SedeCompetenza = 0
        Close_rrcd()
        Me.Close()
    End Sub

    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        ' Data_report cannot be filled before Iddata holds a valid date, so focus is sent back to
        ' Iddata.
        If Not IsDate(Iddata.Text) Then
            Iddata.Focus()
            Exit Sub
        End If

        With Data_report
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim ControlPositivo As Boolean
        Dim TestoData As String

        Select Case Asc(eventArgs.KeyChar)
            Case 13, 9
                TestoData = Data_report.Text
                ' Formatta_data sets ControlPositivo; when it is False the text is selected for
                ' retyping and focus stays here, otherwise TestoData replaces the text and focus
                ' moves on to the account combo.
                Formatta_data(TestoData, ControlPositivo)
                If ControlPositivo = False Then

                    Data_report.SelectionStart = 0
                    Data_report.SelectionLength = Len(Data_report.Text)
                    Data_report.Focus()
                    Exit Select

                Else
                    Data_report.Text = TestoData
                    DCBItem.Enabled = True
                    DCBItem.Visible = True
                    DCBItem.TabStop = True
                    DCBItem.Focus()
                    Exit Select
                End If

                DCBItem.Enabled = True
                DCBItem.Visible = True
                DCBItem.TabStop = True
                DCBItem.Focus()
        End Select
        eventArgs.KeyChar = Chr(Asc(eventArgs.KeyChar))
        If Asc(eventArgs.KeyChar) = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub ScadenziariRegistrazionePagamenti_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next

        ' The grid width follows the form with a 29-pixel margin, and Label21 is stretched across
        ' the full width at the top.
        DataGrid1.Width = Me.Width - 29


        Label21.Width = Me.Width

        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub

    Private Sub ScadenziariRegistrazionePagamenti_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TraduciFormScadenziariRegistrazionePagamenti()
        ' Seleziona is cleared on all rows when the form opens, so the total starts from an empty
        ' selection.
        EseguiSqlComm("update fornitoripagamenti set seleziona =0")
        On Error Resume Next
        Valore = ".0"

        valore_1 = StringaIdGruppoCogeBanca("Conti")

        sql = "SELECT  "

        sql += vbCrLf & " IdConto "
        sql += vbCrLf & ", NomeConto "
        sql += vbCrLf & ", IdMastro "
        sql += vbCrLf & ", IdGruppi "
        sql += vbCrLf & " From conti "
        sql += vbCrLf & " where "

        sql += vbCrLf & " (IdGruppi like 'C.IV.%' and Idmastro = 3)"

        sql += vbCrLf & " OR"
        sql += vbCrLf & " (idgruppi like 'B.IV%'  and Idmastro = 2)"

        sql += vbCrLf & " ORDER BY IdGruppi,IdMastro Desc, NomeConto "

        ' The initial account list uses the same group and mastro filter as F9.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        On Error Resume Next

        ' From here an error jumps to ErrorRoutine, skipping the rest of the refresh, but
        ' DataScadenza still gets the focus.
        On Error GoTo ErrorRoutine

        Ridimensiona()
        CalcolaTotale()
ErrorRoutine:
        DataScadenza.Focus()

    End Sub

    Private Sub CalcolaTotale()
        Dim rr As ADODB.Recordset

        On Error Resume Next
        ' "0,00" stays shown when no row is flagged, because SUM then returns a single row whose
        ' Totale is NULL.
        TotalePagamento.Text = "0,00"

        ' rr is rrcd1 under another name, so rrcd1 must already be closed when CalcolaTotale runs;
        ' rows with any non-zero Seleziona value are counted.
        rr = rrcd1
        rr.Open(" SELECT sum(Importopagamento) as Totale FROM fornitoripagamenti   where not seleziona =0", cn, 1, 3)

        If rr.EOF = False Then
            If IsDBNull(rr.Fields("Totale").Value) = False Then
                TotalePagamento.Text = FormatNumber(rr.Fields("Totale").Value, 2)
            End If
            rr.Close()
        End If
        rr = Nothing

        ' RidimensionaDG2 runs after the total is updated, even when the query failed under On
        ' Error Resume Next.
        RidimensionaDG2()

    End Sub

End Class
