' Edits the per-project exchange rates stored in the cambidiretti table. The project and currency
' combos set C_Progetto and C_Valuta, the date boxes and the rate box fill a record, and leaving
' the rate box saves it through Salvataggio and then clears the fields through Azzera.
' Ridimensiona reloads the grid for the current project and marks rows that share project,
' currency and start date. Double-clicking a row loads it back through Visualizza and sets
' C_cambio, which decides whether the next save updates that row or inserts a new one. Command2
' recomputes and applies rates through NuovaApplCambi, and the per-machine tables named with
' NomePc are dropped afterwards and again when the form closes.
Imports System.Data.SqlClient
Imports ADODB
Friend Class CambiDiretti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Id of the cambidiretti row being edited. Visualizza and Command3 set it from the grid's idr
    ''' column, and picking a project resets it to 0. Salvataggio inserts when IsNt holds for it and
    ''' updates otherwise.
    ''' </summary>
    Dim C_cambio As Double
    Dim C_Valuta As Double
    Dim C_Sede As Double
    Dim Command As New SqlCommand
    Dim C_Progetto As Double
    ''' <summary>
    ''' Scratch copy of the rate text: it goes to ControllaVirgolaSei and is then formatted to six
    ''' decimals before it goes back into Tasso.
    ''' </summary>
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' Shared by Inizio_Leave and Fine_Leave: Formatta_data receives the typed date in Val_Data and
    ''' reports through valida whether it is a date.
    ''' </summary>
    Dim valida As Boolean
    Dim Val_Data As String
    ''' <summary>
    ''' Keeps the SQL text of the last grid load made by Ridimensiona.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim Salvataggio_dati As Boolean
    ''' <summary>
    ''' Failure flag for Salvataggio: Tasso_Leave clears it before the call and reads it afterwards
    ''' to decide whether to clear the fields.
    ''' </summary>
    Dim Errore As Boolean

    ''' <summary>
    ''' Scroll position and selected row, taken only by Command3 before a delete, so that every
    ''' later Ridimensiona can bring the grid back to that spot.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Fills the project combo from progetti ordered by short title, using id as the value, then
    ''' shows the title of C_Progetto.
    ''' </summary>
    Private Sub CaricaDcProgettiL()
        If IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        sql = "Select id,titolobreve from progetti order by titolobreve"
        CaricaValoriControlli.CaricaCB(DcProgettoL2, sql, "TitoloBreve", "id")
        DcProgettoL2.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
    End Sub

    ''' <summary>
    ''' Shows the title of the stored project again, so uncommitted typing is replaced, then selects
    ''' all of it so new typing overwrites it.
    ''' </summary>
    Private Sub DcProgettoL2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL2.Enter
        If IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        DcProgettoL2.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        With DcProgettoL2
            .Select(0, Len(DcProgettoL2.Text))
        End With
    End Sub

    ''' <summary>
    ''' Ignores a commit that carries no value. Otherwise it stores the project id and resets
    ''' C_cambio, so a later save inserts rather than overwriting the row loaded for the previous
    ''' project, and it reloads the grid.
    ''' </summary>
    Private Sub DcProgettoL2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgettoL2.SelectionChangeCommitted
        If DcProgettoL2.SelectedValue Is Nothing Then
            Return
        End If
        C_Progetto = DcProgettoL2.SelectedValue
        DcProgettoL2.Text = DcProgettoL2.GetItemText(DcProgettoL2.SelectedItem)
        C_cambio = 0
        Ridimensiona()
    End Sub
    Private Sub DcProgettoL2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL2.KeyPress
        ' Enter always moves to the currency combo. Tab does so only once a project is set, and
        ' otherwise keeps its default handling.
        If Asc(e.KeyChar) = 13 Or (Asc(e.KeyChar) = 9 And Not IsNt(C_Progetto)) Then
            e.Handled = True
            DCValute.Focus()
        End If
    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        ' Saved before the delete so that the reload at the end brings back the same scroll
        ' position and row.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' If the current row has no idr, C_cambio keeps whatever value it already held.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idr").Value) Then

            C_cambio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idr").Value
        End If
        If IsNt(C_cambio) Then Exit Sub


        ' Only a Yes answer goes on to the delete. Any other answer leaves the table unchanged.
        If MsgBox(S_Delete, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = vbYes Then
        Else
            Exit Sub
        End If
        TblInput = "delete from cambidiretti  where id =" & C_cambio
        EseguiSqlComm(TblInput)
        Close_rrcd()

        On Error Resume Next
        Ridimensiona()
    End Sub
    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

        Me.Close()
    End Sub
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click

        Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "TmpCambi", 2)
        Cursor = Cursors.Default
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        ' Nothing runs unless a project is chosen and the first question is answered Yes.
        If IsNt(C_Progetto) Then Exit Sub
        Dim NewData As Boolean = False
        If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo) = vbNo Then Exit Sub
        ProgressBar1.Visible = True
        Cursor = Cursors.AppStarting

        AggiornaDataFattura(C_Progetto)
        ' "Use Report Date" (Option51) makes NewData True, and that value goes to the rate
        ' calculation below.
        If Option51.Checked = True Then
            NewData = True
        End If
        ' Only on Yes are the interim periods reloaded and the direct rates recalculated. The two
        ' Applica steps further down run whichever answer is given.
        If MsgBox(S_AskReplDatiEsistono, MsgBoxStyle.YesNo) = vbYes Then
            NuovaApplCambi.CaricaPeriodiInterimInCambiDiretti(C_Progetto)
            NuovaApplCambi.CalcolaCambiDirettiDiretti(C_Progetto, NewData)
        End If
        ' Reloads the grid after the recalculation and again after the rates are applied, so the
        ' recalculated values show at each stage.
        Ridimensiona()
        NuovaApplCambi.Applica_NewTassiEuro(C_Progetto, 0, 4, "", "", False, False, False)
        NuovaApplCambi.Applica_NewTassiReport(C_Progetto, "", "", 4, "Euro", 1001)
        Ridimensiona()
        ProgressBar1.Visible = False

        ' The per-machine tables may not exist, so any error from the DROP statements is ignored.
        ' Each name ends with NomePc, which gives each machine its own pair.
        On Error Resume Next
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)


        Cursor = Cursors.Default
        MsgBox("Done !!!!")
    End Sub
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        ' Copies the clicked row into the edit fields and puts the caret in the start date, ready
        ' for changes.
        Visualizza()
        Inizio.Focus()
    End Sub

    Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter

        With Fine
            .Select(0, Len(Fine.Text))
        End With
    End Sub
    Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Tasso.Focus()
        End If
    End Sub
    Private Sub Fine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Leave

        ' If Formatta_data rejects text that is not empty, focus stays in Fine with the text
        ' selected. An accepted date is written back in the form Formatta_data left in Val_Data.
        ' An empty box is left as it is.
        Val_Data = Fine.Text
        Formatta_data(Val_Data, valida)
        If Not valida And Not IsNt(Val_Data) Then
            With Fine
                .Select(0, Len(Fine.Text))
            End With
            Fine.Focus()
        Else
            If valida = True Then
                Fine.Text = Val_Data

            End If
        End If
    End Sub
    ''' <summary>
    ''' Translates the labels, takes the project from Id_Progetto (0 if unset), fills both combos
    ''' and loads the grid.
    ''' </summary>
    Private Sub CambiDiretti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormcambidiretti()
        On Error Resume Next
        If Not IsNt(Id_Progetto) Then
            C_Progetto = Id_Progetto
        Else
            C_Progetto = 0
        End If

        CaricaDcValute()
        CaricaDcProgettiL()
        On Error Resume Next
        ' These updates touch every project, not only the current one: null calculated rates
        ' become 0 and used rates of 0 become 1.
        TblInput3 = "update cambidiretti set tassocalcolato = 0 where tassocalcolato is null"
        EseguiSqlComm(TblInput3)
        TblInput3 = "update cambidiretti set tasso = 1 where tasso =0"
        EseguiSqlComm(TblInput3)

        DcProgettoL2.Focus()
        Close_rrcd()
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Drops the per-machine tables, ignoring any error, then calls Back_Form.
    ''' </summary>
    Private Sub CambiDiretti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)
        Back_Form()
    End Sub

    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter

        With Inizio
            .Select(0, Len(Inizio.Text))
        End With
    End Sub
    Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Fine.Focus()
        End If
    End Sub
    Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave

        Val_Data = Inizio.Text
        Formatta_data(Val_Data, valida)
        If Not valida And Not IsNt(Val_Data) Then

            With Inizio
                .Select(0, Len(Inizio.Text))
            End With
            Inizio.Focus()
        Else
            If valida = True Then
                Inizio.Text = Val_Data
            End If
        End If
    End Sub


    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click

        ' Only checking the box calls E_UpdateDataFattura. Unchecking it does nothing.
        If Check2.CheckState = CheckState.Checked Then

            E_UpdateDataFattura()
        End If

    End Sub


    Private Sub Tasso_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tasso.Enter

        On Error Resume Next
        ' FormatNumber fails on text that is not numeric, and On Error then leaves such text
        ' unchanged.
        Tasso.Text = FormatNumber(Tasso.Text, 6)
        With Tasso
            .Select(0, Len(Tasso.Text))
        End With
    End Sub

    Private Sub Tasso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Tasso.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab normalises the rate to six decimals and moves focus to the currency combo,
        ' and that move fires Tasso_Leave, which saves the record.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(Tasso.Text) Then
                ImportoConVirgola = Tasso.Text
                ControllaVirgolaSei(ImportoConVirgola)
                Tasso.Text = FormatNumber(ImportoConVirgola, 6)
            End If
            DCValute.Focus()
        End If
    End Sub

    Private Sub Tasso_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tasso.Leave
        ' Any way of leaving the box saves. Text that is not numeric keeps the focus here. After a
        ' save without errors the fields are cleared and entry starts again at the currency combo.
        If Not IsNumeric(Tasso.Text) Then
            With Tasso
                .Select(0, Len(Tasso.Text))
            End With
            Tasso.Focus()
        Else
            Errore = False
            Salvataggio()
            If Errore = False Then
                Salvataggio_dati = True
                Azzera()
                DCValute.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the current grid row into the edit fields. An empty project or currency cell becomes
    ''' id 0. Empty dates or rates leave the earlier text in their boxes, and an empty idr keeps the
    ''' earlier C_cambio, so the next save updates that row.
    ''' </summary>
    Private Sub Visualizza()

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idr").Value) Then
            C_cambio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idr").Value
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value) Then
            C_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
        Else
            C_Progetto = 0
        End If
        DcProgettoL2.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value) Then
            C_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
        Else
            C_Valuta = 0
        End If
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value) Then
            Inizio.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value) Then
            Fine.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value) Then
            Tasso.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value, 6)
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("TassoCalcolato").Value) Then
            TassoCalcolato.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("TassoCalcolato").Value, 6)
        End If

    End Sub
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then
            Return
        End If
        ' The description is looked up again from the stored id so the combo shows the name from
        ' the valute table. Focus then moves to the start date.
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        If Not IsNt(C_Valuta) Then
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            Inizio.Focus()
        End If
    End Sub
    Private Sub CaricaDcValute()

        ' When no currency is chosen, id 1001 is used as the default, both here and in
        ' DCValute_Enter.
        If IsNt(C_Valuta) Then
            C_Valuta = 1001
        End If
        sql = "select ID, descrizione from valute order by descrizione"
        CaricaValoriControlli.CaricaCB(DCValute, sql, "Descrizione", "ID")
        On Error Resume Next
        ' On Error covers a lookup that fails, leaving the combo text as it was.
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
    End Sub
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        ' Azzera leaves C_Valuta at 0 and then focuses this combo, so on entry the default 1001
        ' comes back whenever IsNt holds for 0.
        If IsNt(C_Valuta) Then
            C_Valuta = 1001
        End If

        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DCValute
            .Select(0, Len(DCValute.Text))
        End With
    End Sub
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        ' Only Enter is handled here. Tab is not intercepted, unlike in the project combo.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If Not IsNt(C_Valuta) Then

                DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                Inizio.Focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reloads the grid for the chosen project. If the project has no rows, they are generated
    ''' through NuovaApplCambi with DataRep as the date flag, and the grid is reloaded.
    ''' </summary>
    Private Sub DcProgettoL2_Leave(sender As Object, e As EventArgs) Handles DcProgettoL2.Leave
        If IsNt(C_Progetto) Then
            Exit Sub
        End If
        Cursor = Cursors.AppStarting
        Ridimensiona()

        Cursor = Cursors.Default
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        If IsNt(DataGrid1.Rows.Count) Then
            NuovaApplCambi.CaricaPeriodiInterimInCambiDiretti(C_Progetto)
            NuovaApplCambi.CalcolaCambiDirettiDiretti(C_Progetto, DataRep)
            Ridimensiona()

        End If
    End Sub

    ''' <summary>
    ''' Clears the edit fields and every id except the project, which stays chosen in the combo.
    ''' With C_cambio at zero, the next Salvataggio inserts a
    ''' new row.
    ''' </summary>
    Private Sub Azzera()

        DCValute.Text = ""

        C_cambio = 0
        C_Sede = 0
        ' C_Sede and C_Valuta go back to 0 along with C_cambio. The project id is not reset.
        C_Valuta = 0
        Inizio.Text = ""
        Fine.Text = ""
        Tasso.Text = ""
        TassoCalcolato.Text = ""
        On Error Resume Next
    End Sub
    Private Sub Salvataggio()

        ' Both dates must parse before anything is opened. A failure sets Errore and returns with
        ' no record opened.
        If Not IsDate(Inizio.Text) Then
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If Not IsDate(Fine.Text) Then
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        ' A rate that is not numeric is replaced by the literal "0,00", written with a comma as
        ' the decimal mark.
        If Not IsNumeric(Tasso.Text) Then
            Tasso.Text = "0,00"
        End If
        If Not IsNumeric(TassoCalcolato.Text) Then
            TassoCalcolato.Text = "0,000000"
        End If
        ' The keyset cursor with pessimistic locking lets the row be edited in place. An empty
        ' C_cambio always adds a new row.
        If IsNt(C_cambio) Then
            TblInput = "select * from cambidiretti  "
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()

        Else
            TblInput = "select * from cambidiretti  where id=" & C_cambio
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' An id that no longer exists, for example one deleted in the meantime, adds a new row
            ' instead of failing.
            If rrcd1.EOF Then

                rrcd1.AddNew()
            End If

        End If
        ' From here on a failing field assignment or Update sets Errore and shows the message, so
        ' the fields are kept.
        On Error GoTo ErroreSalvataggio
        rrcd1("IdValuta").Value = C_Valuta
        rrcd1("Inizio").Value = Inizio.Text
        rrcd1("Fine").Value = Fine.Text
        rrcd1("Tasso").Value = Tasso.Text
        If Not IsNt(TassoCalcolato.Text) Then
            rrcd1("TassoCalcolato").Value = TassoCalcolato.Text
        Else
            rrcd1("TassoCalcolato").Value = 0
        End If
        rrcd1("idprogetto").Value = C_Progetto
        ' The sede is not edited on the form; Sede_progetto derives it from the project each time
        ' the row is saved.
        rrcd1("idsede").Value = Sede_progetto(C_Progetto)
        rrcd1.Update()
        Close_rrcd()
        Ridimensiona()
        Exit Sub
ErroreSalvataggio:
        Errore = True
        Risposta = MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' CancelUpdate runs only while an AddNew or an edit is pending, so that Close_rrcd gets a
        ' recordset with no half-written row.
        If rrcd1.EditMode <> EditModeEnum.adEditNone Then
            rrcd1.CancelUpdate()
        End If
        Close_rrcd()
    End Sub

    Private Sub Ridimensiona()

        On Error Resume Next
        ' Builds the grid query. Any error anywhere in this method is skipped, so a failed load
        ' leaves the earlier grid on screen.
        sql = "SELECT  "
        sql = sql & vbCrLf & " valute.ID,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " cambidiretti.Inizio, "
        sql = sql & vbCrLf & " cambidiretti.Fine, "
        sql = sql & vbCrLf & " cambidiretti.Tasso, "
        sql = sql & vbCrLf & " cambidiretti.TassoCalcolato, "
        ' ERR is 1 when more than one cambidiretti row has the same currency, project and start
        ' date as this row. For example, two EUR rows for one project that both start on the same
        ' day are both flagged.
        sql = sql & vbCrLf & " CAST( CASE WHEN "
        sql = sql & vbCrLf & "          (SELECT Count(Inizio) "
        sql = sql & vbCrLf & "              FROM cambidiretti CF"
        sql = sql & vbCrLf & "              WHERE IDValuta= cambidiretti.IdValuta"
        sql = sql & vbCrLf & "              AND IdProgetto = cambidiretti.IdProgetto"
        sql = sql & vbCrLf & "              AND Inizio= cambidiretti.Inizio)"
        sql = sql & vbCrLf & " > 1 THEN 1 ELSE 0 END AS BIT) AS ERR ,"
        sql = sql & vbCrLf & " cambidiretti.IdProgetto, "
        sql = sql & vbCrLf & " cambidiretti.IdValuta, "
        sql = sql & vbCrLf & " cambidiretti.id AS Idr"
        sql = sql & vbCrLf & " FROM  (cambidiretti "
        sql = sql & vbCrLf & " INNER JOIN progetti ON cambidiretti.IdProgetto = progetti.ID)"
        sql = sql & vbCrLf & " INNER JOIN valute ON cambidiretti.IdValuta = valute.Id "
        ' With no project chosen, the grid lists the rows of every project.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " where idprogetto = " & C_Progetto
        End If
        ' The GROUP BY lists every selected column, including the row id, so no two rows are
        ' merged. It only repeats the selected columns.
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " valute.ID,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve,"
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " cambidiretti.Inizio, "
        sql = sql & vbCrLf & " cambidiretti.Fine, "
        sql = sql & vbCrLf & " cambidiretti.Tasso, "
        sql = sql & vbCrLf & " cambidiretti.TassoCalcolato, "
        sql = sql & vbCrLf & " cambidiretti.IdProgetto, "
        sql = sql & vbCrLf & " cambidiretti.IdValuta, "
        sql = sql & vbCrLf & " cambidiretti.id "
        sql = sql & vbCrLf & " ORDER BY Progetti.TitoloBreve, valute.Descrizione, cambidiretti.Inizio"
        Apri_Cs()
        Dim mydatatable As New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        mydatatable.Clear()
        mydatatable.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim source As New BindingSource(mydatatable, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = source
        If Not DataGrid1.DataSource Is Nothing Then
            For Each cl As DataGridViewColumn In DataGrid1.Columns
                ' Each header gets an auto-filter cell, so the user can filter the grid by any
                ' column.
                cl.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(cl.HeaderCell)
                cl.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        On Error Resume Next


        ' The indexes follow the SELECT order: 0 currency id (hidden), 1 project, 2 currency, 3
        ' start, 4 end, 5 used rate, 6 calculated rate, 7 ERR, and 8 to 10 IdProgetto, IdValuta
        ' and Idr (hidden). Any change to the SELECT must renumber these lines.
        DataGrid1.Columns(0).Visible = False

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        DataGrid1.Columns(1).HeaderText = "Project"
        DataGrid1.Columns(1).Width = 200
        DataGrid1.Columns(2).HeaderText = "Currency"
        DataGrid1.Columns(2).Width = 50

        DataGrid1.Columns(3).HeaderText = " FROM "
        DataGrid1.Columns(3).Width = 100
        DataGrid1.Columns(4).Width = 100
        DataGrid1.Columns(4).HeaderText = "Up to"
        DataGrid1.Columns(5).Width = 110
        DataGrid1.Columns(5).HeaderText = "Exchange rate to be used"
        DataGrid1.Columns(6).Width = 110
        DataGrid1.Columns(6).HeaderText = "Exchange rate calculated"
        DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.000000"
        DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.000000"
        For i = 3 To 6
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 7 To 7
            DataGrid1.Columns(i).Width = 50
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next
        DataGrid1.Columns(8).Visible = False
        DataGrid1.Columns(9).Visible = False
        DataGrid1.Columns(10).Visible = False
        ' The column headers are translated here, after the English headers set above, so the
        ' translation wins.
        TraduciPFormsCondDG_14.TraduciFormDataGrid_cambidiretti()

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False

        ' Brings back the position saved by Command3. If that index no longer exists, for example
        ' after deleting the last row, On Error skips the step quietly.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        End If

    End Sub

    Private Sub TraduciFormcambidiretti()

        On Error Resume Next

        ' Sets label text from Id_LinguaClient: EN, ES, PO and FR each have their own text, and
        ' any other code gets the Italian text. The grid headers are translated separately, inside
        ' Ridimensiona.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Project"
                Label2.Text = "Currency"
                Label23.Text = "Use Doc. Date"

                Label25.Text = "Exchange Rates - FiFo Averaged"

                Label3.Text = "From"
                Label4.Text = "To"
                Label5.Text = "Used Rate"
                Label6.Text = "Fifo Rate"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"

            Case "ES"
                Label1.Text = "Proyecto"
                Label2.Text = "Moneda"
                Label23.Text = "Utilice Documento Fecha"

                Label25.Text = "Cambio - FiFo AVG"

                Label3.Text = "Del"
                Label4.Text = "A"
                Label5.Text = "Tasa de usar"
                Label6.Text = "Tasa Fifo"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"

            Case "PO"
                Label1.Text = "Projeto"
                Label2.Text = "Moeda"
                Label23.Text = "Use Document Data"

                Label25.Text = "Taxas de câmbio – FiFo AVG"

                Label3.Text = "De"
                Label4.Text = "A"
                Label5.Text = "Taxa de usar"
                Label6.Text = "Taxa Fifo"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"

            Case "FR"
                Label1.Text = "Projet"
                Label2.Text = "Devise"
                Label23.Text = "Utilisez Document Date"

                Label25.Text = "Taux de change - FiFo AVG"

                Label3.Text = "De"
                Label4.Text = "Un"
                Label5.Text = "Taux d'utiliser"
                Label6.Text = "TauxFifo"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"
            Case Else
                Label1.Text = "Progetto"
                Label2.Text = "Valuta"
                Label23.Text = "Usa Data Documento"

                Label25.Text = "Tasso di Cambio M.P."

                Label3.Text = "Dal"
                Label4.Text = "Al"
                Label5.Text = "Tasso da usare"
                Label6.Text = "Tasso Fifo"
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"
        End Select

    End Sub
End Class
