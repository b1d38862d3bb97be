' Shows every line of one accounting transaction, the rows of the ledger table named by
' NomeContabilità that match N_transizione and Sede_Passaggio, and lets the user change the dates,
' invoice data, exchange rate and MAE flag stored on them. The Load handler reads the header
' values from the first line, fills the captions, loads the grid through Ridimensiona and the
' totals through Calcola_balance, then clears the edit fields with Azzera. Double-clicking a grid
' row runs Visualizza, which copies that row into the edit controls and records its id in N_riga.
' Command1 and Command2 run Aggiorna, which writes the report date and invoice data back to every
' line and adds or removes the matching row in the companion "mae" table. The shared recordsets
' rrcd0, rrcd1 and rrcd4 are opened and closed inside single methods, so a method must close its
' recordset before another method that opens the same one runs.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Partial Friend Class Sm_Conti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Administrative site id: read from the first transaction line at load, or from the row shown
    ''' by Visualizza, and falling back to the competence site when absent.
    ''' </summary>
    Dim C_SedeAmm As Double
    Dim Command As New SqlCommand
    ''' <summary>
    ''' Scroll offset and selected row index saved on double-click, so that Ridimensiona can restore
    ''' the same view after it reloads the grid.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    ''' <summary>
    ''' Keeps the text of the last query used to fill DataGrid1.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Scratch buffer for Eurodepositi_Leave, passed to ControllaVirgola before the amount is
    ''' formatted.
    ''' </summary>
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' True only while DataGrid1_DoubleClick is running Visualizza.
    ''' </summary>
    Dim Visualizzazione As Boolean
    ''' <summary>
    ''' Local-currency balance (Dare minus Avere) computed by Calcola_balance; Totale_e below holds
    ''' the euro balance.
    ''' </summary>
    Dim Totale As Double
    Dim Totale_euro As Double
    Dim C_Idmacro As Double
    Dim Totale_e As Decimal
    Dim Uscite_e As Decimal
    Dim Entrate_e As Decimal
    Dim Stringa_sql As String
    Dim sql As String
    ''' <summary>
    ''' idtransazione of the ledger row loaded by Visualizza; Salvataggio writes to this row and
    ''' resets it to 0 afterwards, and Prepara_inserimento also sets it to 0.
    ''' </summary>
    Dim N_riga As Double

    ''' <summary>
    ''' Project used for the date checks; at load it becomes the highest idprogettorendiconto found
    ''' among the transaction's lines.
    ''' </summary>
    Dim C_ProgettoRendiconto As Double
    ''' <summary>
    ''' Project id of the row last shown by Visualizza, reset to 0 before each read so a null field
    ''' does not leave the previous row's value.
    ''' </summary>
    Dim C_progettorendiconto_old As Double
    Dim C_IdGruppo As Double
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim C_Progetto As Double
    Dim C_Valuta As Double
    Dim C_SedeCompLocale As Double
    Dim tuttibi As Integer
    ''' <summary>
    ''' Description committed with Enter or Tab in Description_KeyPress; Ref_Nr_Enter and
    ''' Salvataggio both check it rather than the text box.
    ''' </summary>
    Dim C_descrizione As String
    Dim Correzione As Boolean
    Dim Modifica_progettorendiconto As Boolean
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Fills DataCombo2 with only the contacts that have a BudgetsCoFinanziati row for the selected
    ''' account; the GROUP BY leaves one entry per contact even when it has several budget rows for
    ''' that account.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()
        If IsNothing.IsNt(C_Conto) Then Exit Sub
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_Conto
        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql = sql & vbCrLf & "ORDER BY NomeSocietà"
        CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        ' From here, a failed lookup of the current contact's name leaves the combo text unchanged
        ' instead of raising an error.
        On Error Resume Next
        If Not IsNothing.IsNt(C_Contatto) Then
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Sets idValuta on every line of the transaction; for currency id 1001 it then zeroes both
    ''' local-currency amount columns, so the currency update always runs first.
    ''' </summary>
    Private Sub Correggi_Valuta()
        Dim cn As ADODB.Connection
        cn = New ADODB.Connection
        cn.Open()
        sql = "update " & NomeContabilità & " set idValuta=" & C_Valuta & " where NumeroTransazione=" & N_transizione & " and idsede=" & Sede_Passaggio
        EseguiSqlComm(sql)
        If C_Valuta = 1001 Then
            sql = "update " & NomeContabilità & " set importodepositi=0 where NumeroTransazione=" & N_transizione & " and idsede=" & Sede_Passaggio
            EseguiSqlComm(sql)
            sql = "update " & NomeContabilità & " set importoprelievi=0 where NumeroTransazione=" & N_transizione & " and idsede=" & Sede_Passaggio
            EseguiSqlComm(sql)
        End If
        cn.Close()
    End Sub

    ''' <summary>
    ''' Validates the transaction date and then derives the report date from it, with a different
    ''' rule depending on the MAE check box.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        If IsNothing.IsNt(Data.Text) Then
            MsgBox(S_WrongDate)
            Return
        End If
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If
        ' Without a project there is no definitive date to compare against, so the report date is
        ' left as it is.
        If IsNothing.IsNt(C_ProgettoRendiconto) Then Return
        If Check1.CheckState = CheckState.Unchecked Then
            ' Unchecked: a transaction date earlier than the project's definitive date leaves the
            ' report date unchanged; otherwise the report date becomes the transaction date.
            If CDate(Data.Text) < LaDataDefProgetto(C_ProgettoRendiconto) Then Return
            Data_report.Text = Data.Text
        Else
            ' Checked: the date returned by F_DataInterimPrima for the transaction date is the
            ' cap. If the cap is before the project's definitive date nothing changes; if the
            ' current report date is later than the cap it is pulled back to the cap, otherwise it
            ' becomes the transaction date. Example: with a cap of C and a report date later than
            ' C, the report date becomes C.
            If F_DataInterimPrima(CDate(Data.Text), C_ProgettoRendiconto) < LaDataDefProgetto(C_ProgettoRendiconto) Then Return
            If CDate(Data_report.Text) > F_DataInterimPrima(CDate(Data.Text), C_ProgettoRendiconto) Then
                Data_report.Text = F_DataInterimPrima(CDate(Data.Text), C_ProgettoRendiconto)
            Else
                Data_report.Text = Data.Text
            End If
        End If
        Command2.Focus()
    End Sub


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Errors are resumed past, but the form stays open when Aggiorna fails part way.
        On Error Resume Next
        ' With an empty grid there are no lines to update, so the form simply closes.
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then
            Me.Close()
            Exit Sub
        End If

        ' Clearing first means Err.Number afterwards reflects only a failure inside Aggiorna.
        Err.Clear()
        Aggiorna()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            ' Discards pending edits on rrcd4 and closes it, so the next call to Aggiorna can
            ' reopen it.
            If rrcd4.State = ObjectStateEnum.adStateOpen Then rrcd4.CancelUpdate() : rrcd4.Close()
            Exit Sub
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' Same save path as Command1, except that with an empty grid the form stays open, and the busy
    ''' cursor is shown while Aggiorna runs.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If saldoeuro.Text = 0 Then

        ElseIf saldo.Text = 0 Then

        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Err.Clear()
        Aggiorna()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            If rrcd4.State = ObjectStateEnum.adStateOpen Then rrcd4.CancelUpdate() : rrcd4.Close()
            Exit Sub
        End If
        Me.Close()

    End Sub

    Private Sub Command4_Click()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' The three patterns accept three spellings of the double-entry ledger name; that ledger
        ' is corrected in place through Correggi_Contabilità.
        If (NomeContabilità) Like "PartitaDoppia" Or (NomeContabilità) Like "Partitadoppia" Or (NomeContabilità) Like "partitadoppia" Then

            Correggi_Contabilità()
            If Errore Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
            ' Ripeti makes Sm_Conti_Activated reload the grid when this form is shown again after
            ' the correction.
            Ripeti = True
            Me.Hide()

        ElseIf NomeContabilità Like "Partita*Extra" Then
            TreatForms.LoadForm("M_Partitadoppia_Extra", True)
            Me.Hide()
            Ripeti = True


        End If

    End Sub


    ''' <summary>
    ''' Blocks entry to the report date while DataDefinitivaLeggi rejects the transaction date,
    ''' sending focus back to Data.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next
        If Not DataDefinitivaLeggi(CDate(Data.Text)) Then
            Data.Focus()
            Exit Sub
        End If

        ' Prefills an empty report date with the transaction date, then selects the whole text so
        ' typing replaces it.
        If Not IsNothing.IsNt(Data.Text) And IsNothing.IsNt(Data_report.Text) Then Data_report.Text = Data.Text
        With Data_report
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub Data_report_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Data_report.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        Dim dataok As Boolean

        ' Enter (13) or Tab (9) triggers validation. Formatta_data works on a copy, and the text
        ' is written back and focus moves on only when dataok comes back true; otherwise the text
        ' is reselected for retyping.
        If KeyCode = 13 Or KeyCode = 9 Then
            Dim testoData As String = Data_report.Text
            Formatta_data(testoData, dataok)
            If dataok = False Then

                Data_report.SelectionStart = 0
                Data_report.SelectionLength = Len(Data_report.Text)
                Data_report.Focus()
            Else
                Data_report.Text = testoData
                NumeroFattura.Focus()
            End If

        End If
    End Sub


    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter

        With Description
            .Select(0, Len(Description.Text))

        End With
    End Sub

    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab commits the text to C_descrizione; an empty description keeps focus here.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            C_descrizione = Description.Text
            If IsNothing.IsNt(C_descrizione) Then Exit Sub
            Ref_Nr.Focus()

        End If
    End Sub

    Private Sub Description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave

        If IsNothing.IsNt(C_descrizione) Then
        Else
            ' Truncates the committed description to 60 characters, e.g. a 75-character entry
            ' keeps its first 60; the text box itself is not shortened.
            If Len(C_descrizione) > 60 Then C_descrizione = Mid(C_descrizione, 1, 60)
        End If


    End Sub


    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        With DataFattura
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim dataok As Boolean

        ' Only Enter validates. An invalid date is reselected only when an invoice number is
        ' present; with no number, the invalid text is left as typed.
        If KeyAscii = 13 Then
            Dim testoData As String = DataFattura.Text
            Formatta_data(testoData, dataok)
            If dataok = False And Not IsNothing.IsNt(NumeroFattura.Text) Then
                DataFattura.Focus()
                DataFattura.SelectionStart = 0
                DataFattura.SelectionLength = Len(DataFattura.Text)
            ElseIf dataok = True Then
                DataFattura.Text = testoData
            End If
        End If
        ' Writes the key back unchanged and marks the event handled only for a character code of
        ' 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        On Error Resume Next
        If IsNothing.IsNt((DataGrid1.Rows.Count)) Then
            Exit Sub

        End If


        ' Both positions are kept in fields so that Ridimensiona, after any reload, can scroll
        ' back and reselect this row.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex ' posizione della prima riga visibile nel data grid
        PosDgv1 = DataGrid1.CurrentRow.Index ' posizione della dove ho fatto doppio click



        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Visualizzazione = True
        Visualizza()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Description.Focus()
        Visualizzazione = False
    End Sub


    ''' <summary>
    ''' Clears the edit area. It reloads DataCombo2 with all contacts, which undoes the filter
    ''' applied by Carica_CoFinanziatore, and resets the account, contact and group ids.
    ''' </summary>
    Private Sub Azzera()

        Combo1.Text = "Seleziona"

        On Error Resume Next
        sql = "SELECT  IdContatto, NomeSocietà From contatti"
        sql = sql & vbCrLf & "ORDER BY NomeSocietà"
        CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        Description.Text = ""
        DataCombo2.Text = ""
        Combo4.Text = "Seleziona"
        Ref_Nr.Text = ""
        ' The amount fields are reset with a comma decimal separator.
        Importodepositi.Text = "0,00"
        Importoprelievi.Text = "0,00"
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"

        C_Conto = 0
        C_descrizione = ""
        C_Contatto = 0
        C_IdGruppo = 0


    End Sub

    Private Sub Eurodepositi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Leave
        On Error Resume Next
        ' A non-numeric entry becomes 0 formatted with two decimals; a numeric one goes through
        ' ControllaVirgola and is then formatted with two decimals.
        If IsNumeric(Eurodepositi.Text) Then
            ImportoConVirgola = Eurodepositi.Text
            ControllaVirgola(ImportoConVirgola)
            Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
        Else
            Eurodepositi.Text = FormatNumber(0, 2)
        End If


    End Sub

    Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
        With NumeroFattura
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then DataFattura.Focus()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub Ref_Nr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_Nr.Enter
        ' Without a committed description, focus jumps straight to Command2.
        If IsNothing.IsNt(C_descrizione) Then Command2.Focus()
        With Ref_Nr
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Combo4 is enabled only when the user leaves Ref_Nr with Enter or Tab.
            Combo4.Enabled = True
            Combo4.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Resets the form for a new entry: clears the controls, forgets the loaded row and account
    ''' ids, and puts focus on the account combo.
    ''' </summary>
    Private Sub Prepara_inserimento()

        Azzera()
        N_riga = 0
        C_Conto = 0
        C_IdGruppo = 0
        tuttibi = 0
        Combo1.Focus()

    End Sub


    ''' <summary>
    ''' Writes the form's header values back to every line of the transaction and syncs the "mae"
    ''' table with Check1. Nothing is written when the report date is on or before the project's
    ''' definitive date.
    ''' </summary>
    Sub Aggiorna()
        If CDate(Data_report.Text) <= LaDataDefProgetto(C_ProgettoRendiconto) Then Exit Sub

        ' Selects every line of the transaction at the current site; the keyset cursor with
        ' pessimistic locking allows in-place updates.
        tblinput1 = "SELECT * FROM " & NomeContabilità & " WHERE " & NomeContabilità & ".NumeroTransazione = "
        tblinput1 &= N_transizione
        tblinput1 &= " and idsede = "
        tblinput1 &= Sede_Passaggio

        rrcd4.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd4.EOF Then
            rrcd4.MoveFirst()
            While Not rrcd4.EOF
                If rrcd4.Fields("numerotransazione").Value <> N_transizione Then
                Else
                    rrcd4.Fields("DataReport").Value = Data_report.Text
                    ' Invoice date and number are written only when filled, so blank fields never
                    ' clear values that are already stored.
                    If Not IsNothing.IsNt(DataFattura.Text) Then
                        rrcd4.Fields("DataFattura").Value = DataFattura.Text
                    End If
                    If Not IsNothing.IsNt(NumeroFattura.Text) Then
                        rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
                    End If
                    ' The exchange rate is filled only when it is missing. It defaults to 1 and,
                    ' when the euro amounts are present, becomes the local total divided by the
                    ' euro total, rounded to 6 decimals. Example: a 1500 deposit against 1000 euro
                    ' gives 1.5.
                    If IsNothing.IsNt(rrcd4.Fields("TassoCambio").Value) Then
                        rrcd4.Fields("TassoCambio").Value = 1
                        If Not IsNothing.IsNt(rrcd4.Fields("eurodepositi").Value + rrcd4.Fields("europrelievi").Value) Then
                            rrcd4.Fields("TassoCambio").Value = Math.Round((rrcd4.Fields("importodepositi").Value + rrcd4.Fields("importoprelievi").Value) / (rrcd4.Fields("eurodepositi").Value + rrcd4.Fields("europrelievi").Value), 6)
                        End If
                    End If

                    ' Commits this line's changes before the MAE table is touched.
                    Cn_rcd1Update(rrcd4)
                End If
                ' The MAE row is kept in a table whose name is the ledger name plus "mae", e.g.
                ' PartitaDoppiamae. Checked means one row per line with residuoimpegnato = 1;
                ' unchecked deletes it.
                If Check1.CheckState = CheckState.Checked Then
                    sql = " select * from " & NomeContabilità & "mae where idtransazione = " & rrcd4.Fields("idtransazione").Value

                    With rrcd1
                        .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        ' A row is added only when none exists; otherwise the existing row is
                        ' updated.
                        If .EOF Then

                            .AddNew()
                        End If
                        .Fields("idtransazione").Value = rrcd4.Fields("idtransazione").Value
                        .Fields("residuoimpegnato").Value = 1
                        .Update()
                        .Close()
                    End With
                Else
                    sql = " delete  from " & NomeContabilità & "mae where idtransazione = " & rrcd4.Fields("idtransazione").Value

                    EseguiSqlComm(sql)

                End If
                rrcd4.MoveNext()

            End While
        End If
        ' rrcd4 must end up closed, because Command1 and Command2 check its state and Aggiorna
        ' reopens it on the next call.
        rrcd4.Close()
    End Sub

    Private Sub Sm_Conti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        TraduciFormSm_Conti()
        ' Saves the current ScadenziarioYN before forcing it to True while this form is open.
        ScadenziarioTemp = ScadenziarioYN
        ScadenziarioYN = True

        Modifica_progettorendiconto = False
        Nrmov.Text = N_transizione
        On Error Resume Next
        ' Falls back to the double-entry ledger when no ledger name was passed in.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "PartitaDoppia"
        End If

        ' The administrative-site combo and its label are shown only when Funzioni.UsaSedeAmm is
        ' set.
        If Funzioni.UsaSedeAmm Then
            ComboSedeAmm.Visible = True
            Label26.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label26.Visible = False

        End If
        Correzione = False

        tblinput1 = "SELECT * FROM " & NomeContabilità & " WHERE NumeroTransazione = "
        tblinput1 &= N_transizione
        tblinput1 &= " and idsede = "
        tblinput1 &= Sede_Passaggio

        rrcd4.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim sommadepositi As Decimal
        sommadepositi = 0
        Dim sommaprelievi As Decimal
        sommaprelievi = 0
        Dim sommaeurodepositi As Decimal
        sommaeurodepositi = 0
        Dim sommaeuroprelievi As Decimal
        sommaeuroprelievi = 0
        ' The first line of the transaction supplies the project, sites, dates, currency and
        ' invoice data shown in the header.
        If Not rrcd4.EOF Then
            C_ProgettoRendiconto = rrcd4.Fields("idprogettorendiconto").Value
            C_SedeCompLocale = rrcd4.Fields("idsedecompetenza").Value
            C_SedeAmm = rrcd4.Fields("idsedeamm").Value

            Data.Text = rrcd4.Fields("dataTransazione").Value
            Data_report.Text = rrcd4.Fields("DataReport").Value

            C_Valuta = rrcd4.Fields("IdValuta").Value
            If IsNothing.IsNt(C_ProgettoRendiconto) Then
                C_ProgettoRendiconto = rrcd4.Fields("idprogettorendiconto").Value
            End If
            Data.Text = rrcd4.Fields("dataTransazione").Value
            Data_report.Text = rrcd4.Fields("DataReport").Value


            DataFattura.Text = rrcd4.Fields("datafattura").Value
            NumeroFattura.Text = rrcd4.Fields("NumeroFattura").Value
        End If
        ' The loop restarts at that first line and raises C_ProgettoRendiconto to the largest
        ' project id on any line, e.g. ids 0, 7 and 7 give 7, while adding up the four amount
        ' columns.
        While Not rrcd4.EOF
            If rrcd4.Fields("idprogettorendiconto").Value > C_ProgettoRendiconto Then C_ProgettoRendiconto = rrcd4.Fields("idprogettorendiconto").Value
            sommadepositi += rrcd4.Fields("importodepositi").Value
            sommaprelievi += rrcd4.Fields("importoprelievi").Value
            sommaeurodepositi += rrcd4.Fields("eurodepositi").Value
            sommaeuroprelievi += rrcd4.Fields("europrelievi").Value
            rrcd4.MoveNext()
        End While
        rrcd4.Close()
        ' When the line has a competence site but no administrative site, the administrative site
        ' takes the competence site's value.
        If Not IsNothing.IsNt(C_SedeCompLocale) Then
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeCompLocale) Then C_SedeAmm = C_SedeCompLocale
        End If

        ' Turns the stored ids into display text for the currency, site and project captions.
        Combo4.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)

        ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompLocale)
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        sede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Sede_Passaggio)


        Combo2.Text = CaricaValoriControlli.CaricaValore("Progetti", "titolobreve", "id", C_ProgettoRendiconto)
        Nrmov.Text = N_transizione
        Variabile_passaggio = Sede_Passaggio

        On Error Resume Next
        CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà From contatti ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
        On Error Resume Next


        Ridimensiona()

        ' With no lines loaded, saving through Command2 is disabled.
        If IsNothing.IsNt((DataGrid1.Rows.Count)) Then
            Command2.Enabled = False
            Azzera()


        End If
        On Error Resume Next
        ' Totals are computed from the database, then Azzera clears the edit fields so no row
        ' starts out as being edited.
        Calcola_balance()
        Azzera()

    End Sub

    ''' <summary>
    ''' Fills the four total boxes and both balances from one aggregate query over the transaction's
    ''' lines.
    ''' </summary>
    Private Sub Calcola_balance()

        sql = "SELECT Sum(" & NomeContabilità & ".importoDepositi) AS SommaDiDepositi"
        sql &= vbCrLf & ", Sum(" & NomeContabilità & ".importoPrelievi) AS SommaDiPrelievi"
        sql &= vbCrLf & ",Sum(" & NomeContabilità & ".euroDepositi) AS SommaDieuroDepositi"
        sql &= vbCrLf & ", Sum(" & NomeContabilità & ".euroPrelievi) AS SommaDieuroPrelievi "
        sql &= vbCrLf & "FROM " & NomeContabilità & " "
        sql &= vbCrLf & "where " & NomeContabilità & ".NumeroTransazione=" & N_transizione & ""
        sql &= vbCrLf & " and " & NomeContabilità & ".idsede=" & Sede_Passaggio
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' A transaction with no lines gives null sums, which are shown as "0,00".
        If Not IsNothing.IsNt(rrcd0.Fields(0).Value) Then
            Dare.Text = FormatNumber(rrcd0.Fields(0).Value, 2)
        Else
            Dare.Text = "0,00"
        End If

        Dim _sum As Double
        Dim _sum2 As Double

        ' The total is read back from the formatted text, so CDbl must parse what FormatNumber
        ' produced in the same culture.
        _sum = CDbl(Dare.Text) + 0
        If Not IsNothing.IsNt(rrcd0.Fields(1).Value) Then

            avere.Text = FormatNumber(rrcd0.Fields(1).Value, 2)
        Else
            avere.Text = "0,00"
        End If

        _sum2 = CDbl(avere.Text) + 0
        ' Balance is debit minus credit, e.g. 1200,00 Dare and 200,00 Avere give 1000,00.
        Totale = _sum - _sum2
        saldo.Text = FormatNumber(Totale, 2)
        If Not IsNothing.IsNt(rrcd0.Fields(2).Value) Then
            Eurodare.Text = FormatNumber(rrcd0.Fields(2).Value, 2)
        Else
            Eurodare.Text = "0,00"
        End If

        Dim _sume As Double
        Dim _sume2 As Double

        _sume = CDbl(Eurodare.Text) + 0
        If Not IsNothing.IsNt(rrcd0.Fields(3).Value) Then

            Euroavere.Text = FormatNumber(rrcd0.Fields(3).Value, 2)
        Else
            Euroavere.Text = "0,00"
        End If
        rrcd0.Close()
        _sume2 = CDbl(Euroavere.Text) + 0
        ' The euro balance uses the same rule on the euro columns.
        Totale_e = _sume - _sume2
        saldoeuro.Text = FormatNumber(Totale_e, 2)
    End Sub


    ''' <summary>
    ''' Sets verofalso to True when the account or group id is missing, or when the group's IdMacro
    ''' differs from the account's Idmastro; in that second case a warning is shown. A matching pair
    ''' sets it to False.
    ''' </summary>
    Private Sub ControllaQuadriBilancio()


        verofalso = False

        On Error Resume Next


        Dim rs_conto As New ADODB.Recordset
        Dim rs_gruppo As New ADODB.Recordset
        Dim rs_Financelink As New ADODB.Recordset

        If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo) Then

            With rs_conto
                .Open("select * from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then .MoveFirst()
            End With

            With rs_gruppo
                .Open("select * from gruppicoge where idgruppo = " & C_IdGruppo, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then .MoveFirst()
            End With
        Else
            ' Errors raised by closing recordsets that were never opened are passed over by On
            ' Error Resume Next.
            rs_conto.Close()
            rs_gruppo.Close()
            verofalso = True
            Exit Sub

        End If

        If rs_gruppo.Fields("IdMacro").Value <> rs_conto.Fields("Idmastro").Value Then
            MsgBox(S_WarnNonCompatibile())
            verofalso = True
        Else
            verofalso = False
        End If

        rs_conto.Close()
        rs_gruppo.Close()
    End Sub


    ''' <summary>
    ''' Saves the row loaded by Visualizza. Each failed check shows a message and sets Errore; a
    ''' missing row id exits without setting Errore.
    ''' </summary>
    Private Sub Salvataggio()

        If Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate)
            Errore = True
            Exit Sub
        End If

        If IsNothing.IsNt(C_descrizione) Then
            MsgBox(S_NonCompleto)
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(C_Conto) Then
            MsgBox(S_MancaConto)
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(C_Valuta) Then
            MsgBox(S_SelCurr)
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(N_riga) Then Exit Sub

        ' N_riga is the idtransazione read from the hidden first grid column.
        TblInput = "Select * from " & NomeContabilità & " where idtransazione=" & N_riga

        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.MoveFirst()

        If Not IsNothing.IsNt(DataFattura.Text) Then
            rrcd1.Fields("DataFattura").Value = DataFattura.Text
        End If
        If Not IsNothing.IsNt(NumeroFattura.Text) Then
            rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
        End If
        rrcd1.Fields("Description").Value = C_descrizione
        rrcd1.Fields("Ref_Nr").Value = Ref_Nr.Text
        rrcd1.Fields("DataReport").Value = Data_report.Text
        ' Unlike Aggiorna, the exchange rate here is always recomputed: it starts at 1 and becomes
        ' the local total divided by the euro total, rounded to 6 decimals, when the euro total is
        ' present.
        rrcd1.Fields("TassoCambio").Value = 1
        If Not IsNothing.IsNt(rrcd1.Fields("eurodepositi").Value + rrcd1.Fields("europrelievi").Value) Then
            rrcd1.Fields("TassoCambio").Value = Math.Round((rrcd1.Fields("importodepositi").Value + rrcd1.Fields("importoprelievi").Value) / (rrcd1.Fields("eurodepositi").Value + rrcd1.Fields("europrelievi").Value), 6)
        End If
        rrcd1.Update()
        Close_rrcd()

        ' After the single row is saved, Aggiorna spreads the report date and invoice data to
        ' every line; the totals and the grid are then reloaded.
        Aggiorna()
        Calcola_balance()
        On Error Resume Next
        Ridimensiona()
        N_riga = 0

    End Sub

    Private Sub Sm_Conti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next

        Back_Form()
    End Sub

    ''' <summary>
    ''' Reloads DataGrid1 with the transaction's lines and fixes column captions, widths and formats
    ''' by position.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        Stringa_sql = "SELECT "
        Stringa_sql &= " " & NomeContabilità & ".idtransazione, "

        Stringa_sql &= " gruppicoge.BudgetItem , "
        Stringa_sql &= " conti.NomeConto, "

        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".Description, "
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".Ref_Nr, "
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".importoDepositi,"
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".importoPrelievi, "
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".euroDepositi,"
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".euroPrelievi,"
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".DataReport, "
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".idsede, "
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".idprogetto, "

        ' Casting spunta to Bit lets the grid show it as a check box.
        Stringa_sql &= " cast((" & NomeContabilità & ".spunta) as Bit) as Spunta"
        Stringa_sql = Stringa_sql & " FROM "
        ' The LEFT JOINs keep lines that have no account or group; those cells come back null.
        Stringa_sql = Stringa_sql & " (" & NomeContabilità & " LEFT JOIN "
        Stringa_sql = Stringa_sql & " Conti ON " & NomeContabilità & ".IDConto = Conti.IdConto) "
        Stringa_sql = Stringa_sql & " left JOIN gruppicoge ON " & NomeContabilità & ".idGruppo =  "
        Stringa_sql = Stringa_sql & " gruppicoge.IDGruppo    "
        Stringa_sql = Stringa_sql & " where "
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".NumeroTransazione=" & N_transizione & ""
        Stringa_sql = Stringa_sql & " and "
        Stringa_sql = Stringa_sql & " " & NomeContabilità & ".idsede=" & Sede_Passaggio
        ' The lower-cased ledger name must equal "partitadoppiaextra" exactly; only that ledger is
        ' also filtered by Id_Progetto.
        If LCase(NomeContabilità) Like "partitadoppiaextra" Then
            Stringa_sql = Stringa_sql & " AND " & NomeContabilità & ".idprogettorendiconto = " & Id_Progetto
        End If

        Apri_Cs()
        Elenco = New System.Data.DataTable
        Command = cs.CreateCommand
        Command.CommandText = Stringa_sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bsElenco As New System.Windows.Forms.BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bsElenco

        If (Not DataGrid1.DataSource Is Nothing) Then
            For Each dgcol As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter header cell, and every column gets
                ' a 10.2-pixel font.
                dgcol.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgcol.HeaderCell)
                dgcol.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next
        End If

        DataGrid1.RowTemplate.Height = 19 'h riga
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        ' The columns are indexed in the order of the SELECT: 0 idtransazione, 1 BudgetItem, 2
        ' NomeConto, 3 Description, 4 Ref_Nr, 5-8 the four amounts, 9 DataReport, 10 idsede, 11
        ' idprogetto, 12 Spunta. Changing the SELECT order breaks these indexes.
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Column 0 is hidden but is still read by Visualizza as the row id.
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).HeaderText = "Budget Item"
        DataGrid1.Columns(1).Width = 90

        DataGrid1.Columns(2).HeaderText = "Conto"
        DataGrid1.Columns(2).Width = 200

        DataGrid1.Columns(3).HeaderText = "Descrizione"
        DataGrid1.Columns(3).Width = 220
        DataGrid1.Columns(4).HeaderText = "Ref_Nr"
        DataGrid1.Columns(4).Width = 110
        DataGrid1.Columns(5).HeaderText = "DARE"
        DataGrid1.Columns(5).HeaderText = "DARE"
        DataGrid1.Columns(6).HeaderText = "AVERE"
        DataGrid1.Columns(7).HeaderText = "€ DARE"
        DataGrid1.Columns(8).HeaderText = "€ AVERE"
        DataGrid1.Columns(6).Visible = True
        DataGrid1.Columns(9).Visible = False
        DataGrid1.Columns(10).Visible = False
        DataGrid1.Columns(11).Visible = False
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Columns 5 to 8 hold amounts, so they get thousands separators, two decimals and right
        ' alignment.
        For i = 5 To 8

            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 85

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i
        On Error Resume Next
        ' Restores the scroll offset and selection saved by DataGrid1_DoubleClick; an out-of-range
        ' index is passed over by On Error Resume Next.
        DataGrid1.Rows(0).Selected = False
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1 'first displayed line
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If
        ' Column captions are translated last, overwriting the Italian captions set above.
        TraduciFormDataGrid_Sm_Conti()
    End Sub


    Private Sub Visualizza()
        ' Reads the current row's idtransazione from the hidden column 0 and loads that ledger row
        ' into the edit controls.
        If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then Exit Sub

        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        If IsNothing.IsNt(N_riga) Then Exit Sub
        sql = "Select * from " & NomeContabilità & " where idtransazione=" & N_riga
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only non-null fields are copied, so a null field leaves that control with the text it
        ' already had.
        If Not IsNothing.IsNt(rrcd0.Fields("idGruppo").Value) Then
            C_IdGruppo = rrcd0.Fields("idgruppo").Value

        End If
        If Not IsNothing.IsNt(rrcd0.Fields("idconto").Value) Then
            C_Conto = rrcd0.Fields("idconto").Value
            ' The account caption is the account name and ContoReport joined by a space.
            Combo1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto +' ' +ContoReport", "idconto", C_Conto)
        End If


        If Not IsNothing.IsNt(rrcd0.Fields("idContatto").Value) Then
            C_Contatto = rrcd0.Fields("idContatto").Value
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        If Not IsNothing.IsNt(rrcd0.Fields("idsedeamm").Value) Then
            C_SedeAmm = rrcd0.Fields("idsedeamm").Value
            If Not IsNothing.IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
        End If
        If Not IsNothing.IsNt(rrcd0.Fields("IdValuta").Value) Then
            C_Valuta = rrcd0.Fields("IdValuta").Value
            Combo4.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
        End If
        If Not IsNothing.IsNt(rrcd0.Fields("DataFattura").Value) Then DataFattura.Text = rrcd0.Fields("DataFattura").Value
        If Not IsNothing.IsNt(rrcd0.Fields("NumeroFattura").Value) Then NumeroFattura.Text = rrcd0.Fields("NumeroFattura").Value
        If IsNumeric(rrcd0.Fields("importodepositi").Value) Then Importodepositi.Text = FormatNumber(rrcd0.Fields("importodepositi").Value, 2)
        If IsNumeric(rrcd0.Fields("importoprelievi").Value) Then Importoprelievi.Text = FormatNumber(rrcd0.Fields("importoprelievi").Value, 2)

        If IsNumeric(rrcd0.Fields("eurodepositi").Value) Then Eurodepositi.Text = FormatNumber(rrcd0.Fields("eurodepositi").Value, 2)
        If IsNumeric(rrcd0.Fields("europrelievi").Value) Then Europrelievi.Text = FormatNumber(rrcd0.Fields("europrelievi").Value, 2)
        If Not IsNothing.IsNt(rrcd0.Fields("Description").Value) Then
            C_descrizione = rrcd0.Fields("Description").Value
            Description.Text = rrcd0.Fields("Description").Value

        End If

        If Not IsNothing.IsNt(rrcd0.Fields("Ref_Nr").Value) Then Ref_Nr.Text = rrcd0.Fields("Ref_Nr").Value
        If Not IsNothing.IsNt(rrcd0.Fields("idprogetto").Value) Then C_Progetto = rrcd0.Fields("idprogetto").Value


        C_progettorendiconto_old = 0
        If Not IsNothing.IsNt(rrcd0.Fields("idprogettorendiconto").Value) Then C_progettorendiconto_old = rrcd0.Fields("idprogettorendiconto").Value

        rrcd0.Close()
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub


        ' l'F12 RIPRISTINA L'ALTEZZA RIGA iniziale

        Select Case eventArgs.KeyCode
            ' F12 sets the row template back to 19 pixels; rows created afterwards, such as on the
            ' next Ridimensiona, take that height.
            Case Keys.F12 ' RIPRISTINA ALTEZZA RIGA ORIGINARIA
                DataGrid1.RowTemplate.Height = 19 'h riga
        End Select

    End Sub

    Private Sub Sm_Conti_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Ripeti is set by Command3 before the form is hidden for a correction. On return the form
        ' closes when there is no transaction number, and otherwise the grid is reloaded.
        If Ripeti Then
            If IsNothing.IsNt(N_transizione) Then

                Me.Close()
            End If

            Ridimensiona()
        End If


    End Sub

    ''' <summary>
    ''' Sets the control captions for Id_LinguaClient; the grid column headers are handled
    ''' separately by TraduciFormDataGrid_Sm_Conti.
    ''' </summary>
    Private Sub TraduciFormSm_Conti()
        On Error Resume Next

        ' Codes EN, ES, PO and FR have their own captions; any other code, including none, gets
        ' the Italian ones.
        Select Case Id_LinguaClient
            Case "EN"


                Command3.Text = "Edit"
                Frame3.Text = "Total"
                Label1.Text = "Branch"
                Label10.Text = "View Bookkeeping"
                Label11.Text = "Description"
                Label12.Text = "Doc. Date"
                Label13.Text = "€ DEBIT"
                Label14.Text = "€ CREDIT"
                Label16.Text = "Credit"
                Label17.Text = "Debit"
                Label18.Text = "€ Balance"
                Label19.Text = "€ CREDIT"
                Label2.Text = "Report Date"
                Label20.Text = "€ DEBIT"
                Label23.Text = "Project"
                Label24.Text = "Currency"
                Label25.Text = "Ref. Nr"
                Label26.Text = "Field"
                Label3.Text = "Record Nr"
                Label4.Text = "Debit"
                Label5.Text = "REMAINING ENGAGED MAE"
                Label6.Text = "Credit"
                Label7.Text = "Doc. Number"
                Label8.Text = "Balance"
                Label9.Text = "Date"

            Case "ES"


                Command3.Text = "Enmendar"
                Frame3.Text = "Totales"
                Label1.Text = "Rama Principal"
                Label10.Text = "Ver movimiento Contabel"
                Label11.Text = "Descripción"
                Label12.Text = "Fecha Doc."
                Label13.Text = "€ DEBE"
                Label14.Text = "€ HABER"
                Label16.Text = "Haber"
                Label17.Text = "Débito"
                Label18.Text = "€ Saldo"
                Label19.Text = "€ HABER"
                Label2.Text = "Informe Fecha"
                Label20.Text = "€ DEBE"
                Label23.Text = "Proyecto"
                Label24.Text = "Moneda"
                Label25.Text = "Ref. Nº"
                Label26.Text = "Rama Adm."
                Label3.Text = "Nr. Registro"
                Label4.Text = "Débito"
                Label5.Text = "Residual Ocupado MAE"
                Label6.Text = "Haber"
                Label7.Text = "Doc. Número"
                Label8.Text = "Saldos"
                Label9.Text = "Fecha"

            Case "PO"


                Command3.Text = "Fixar"
                Frame3.Text = "Totais"
                Label1.Text = "Filial Comp."
                Label10.Text = "Ver movimento"
                Label11.Text = "Descrição"
                Label12.Text = "Data Doc."
                Label13.Text = "€ DARE"
                Label14.Text = "HAVE €"
                Label16.Text = "Have"
                Label17.Text = "Débito"
                Label18.Text = "€ Balanço"
                Label19.Text = "HAVE €"
                Label2.Text = "Data do relatório"
                Label20.Text = "€ DARE"
                Label23.Text = "Projeto"
                Label24.Text = "Moeda"
                Label25.Text = "Ref. Nº"
                Label26.Text = "Filial debitado"
                Label3.Text = "Nr. Inscrição"
                Label4.Text = "Débito"
                Label5.Text = "Residual Ocupado MAE"
                Label6.Text = "Have"
                Label7.Text = "Número Doc."
                Label8.Text = "Saldos"
                Label9.Text = "Data"


            Case "FR"


                Command3.Text = "Fixer"
                Frame3.Text = "Totaux"
                Label1.Text = "Branche Compétence"
                Label10.Text = "Voir mouvement"
                Label11.Text = "Description"
                Label12.Text = "Date de Doc."
                Label13.Text = "€ DARE"
                Label14.Text = "HAVE €"
                Label16.Text = "Crédit"
                Label17.Text = "Donner"
                Label18.Text = "€ Solde"
                Label19.Text = "HAVE €"
                Label2.Text = "Date du rapport"
                Label20.Text = "€ DARE"
                Label23.Text = "Projet"
                Label24.Text = "Devise"
                Label25.Text = "Réf. N°"
                Label26.Text = "Branche Adm"
                Label3.Text = "Nr inscription"
                Label4.Text = "Donner"
                Label5.Text = "En restant engagés MAE"
                Label6.Text = "Crédit"
                Label7.Text = "Nombre Doc."
                Label8.Text = "Soldes"
                Label9.Text = "Date"


            Case Else


                Command3.Text = "Correggi"
                Frame3.Text = "Totali"
                Label1.Text = "Sede Competenza"
                Label10.Text = "Visualizza Contabilità"
                Label11.Text = "Descrizione"
                Label12.Text = "Data Doc."
                Label13.Text = "€ DARE"
                Label14.Text = "€ AVERE"
                Label16.Text = "Avere"
                Label17.Text = "Dare"
                Label18.Text = "€ Saldo"
                Label19.Text = "€ AVERE"
                Label2.Text = "Data report"
                Label20.Text = "€ DARE"
                Label23.Text = "Progetto"
                Label24.Text = "Valuta"
                Label25.Text = "Ref. Nr"
                Label26.Text = "Sede Amministrativa"
                Label3.Text = "Nr.Registrazione"
                Label4.Text = "Dare"
                Label5.Text = "RESIDUO IMPEGNATO MAE"
                Label6.Text = "Avere"
                Label7.Text = "Numero Doc."
                Label8.Text = "Saldo"
                Label9.Text = "Data"

        End Select




    End Sub


End Class
