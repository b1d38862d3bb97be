' Edits the lines of one accounting transaction: the partitadoppia rows that share the
' NumeroTransazione in N_transizione and the idsede in Sede_Passaggio. Load reads those rows,
' refuses to open if any row carries the Correzione flag, fills the grid through Ridimensiona and
' the totals through Calcola_balance. Double-clicking a grid row copies that row into the edit
' controls and the C_ module fields through Visualizza. Both closing buttons run Aggiorna, which
' writes the report date, invoice data and exchange rate back to every row and keeps
' partitadoppiamae in step with Check1. The methods share the module fields and the global
' recordsets rrcd0 and rrcd1, the connection cn and the query strings TblInput and sql, so a
' recordset has to be closed before another method reopens it.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices


Partial Friend Class M_MovimentiMae
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Administrative branch id. Visualizza takes it from the row's idsedeamm. When it is still
    ''' empty at Load, it defaults to the competence branch.
    ''' </summary>
    Dim C_SedeAmm As Double
    Dim Command As New SqlCommand
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Grid scroll position and selected row index, saved on double-click. Ridimensiona reapplies
    ''' them after it rebinds the grid, so the view does not jump back to the top.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double

    Dim ImportoConVirgola As String

    Dim Visualizzazione As Boolean

    ''' <summary>
    ''' Balances set by Calcola_balance. Totale is the original-currency debit minus credit, and
    ''' Totale_e is the same difference in euro.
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
    ''' idtransazione of the row currently loaded into the edit fields, taken from grid column 0.
    ''' Zero means no row is loaded, and Salvataggio then does nothing.
    ''' </summary>
    Dim N_riga As Double

    Dim C_ProgettoRendiconto As Double
    ''' <summary>
    ''' Project id read from the loaded row by Visualizza, kept alongside the form-level
    ''' C_ProgettoRendiconto taken from the first row at Load.
    ''' </summary>
    Dim C_progettorendiconto_old As Double
    Dim C_IdGruppo As Double
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim C_Progetto As Double
    Dim C_Valuta As Double
    Dim C_Sede As Integer

    Dim tuttibi As Integer
    Dim C_descrizione As String
    ''' <summary>
    ''' Set at Load when any row of the transaction has Correzione = True. The form then shows
    ''' S_RcdLocked and closes without showing data.
    ''' </summary>
    Dim Correzione As Boolean
    Dim Modifica_progettorendiconto As Boolean
    ''' <summary>
    ''' Fills DataCombo2 with only the contacts linked to the current account through
    ''' BudgetsCoFinanziati. The GROUP BY returns each contact once even when it has several budget
    ''' rows for that account. The combo then preselects C_Contatto when one is set.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()
        If IsNothing.IsNt(C_Conto) Then Exit Sub
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_Conto
        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        ' From here on, errors are ignored, so a failed lookup of the contact name leaves the
        ' combo text unchanged instead of stopping the form.
        On Error Resume Next
        If Not IsNothing.IsNt(C_Contatto) Then
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Builds the account list for Combo1 from conti joined to gruppicoge. Stringa drops accounts
    ''' whose IdChiave ends in ".0" or ".00": for example "12.00" is excluded and "12.05" is kept.
    ''' The accounts of project 10000001 are always offered. Those of C_ProgettoRendiconto are added
    ''' when that field is set. Accounts with idmastro 5 are left out in both cases.
    ''' </summary>
    Private Sub CaricaConti()
        Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto,"
        TblInput = TblInput & " contoreport,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE (conti.idprogetto = 10000001 "
        TblInput = TblInput & Stringa & ")"
        TblInput = TblInput & " and  not conti.idmastro=5"

        ' The extra branch is appended without outer parentheses. SQL applies AND before OR, so
        ' the result reads (first project AND NOT mastro 5) OR (this project AND NOT mastro 5).
        ' Each branch therefore carries its own mastro filter.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
            TblInput = TblInput & " or (conti.idprogetto = " & C_ProgettoRendiconto & Stringa & ")"
            TblInput = TblInput & " and  not conti.idmastro=5"
        End If

        TblInput = TblInput & " ORDER BY  NomeConto, contoreport "

        CaricaValoriControlli.CaricaCB(Combo1, TblInput, "nomeconto", "idconto")

        If Not IsNothing.IsNt(C_Conto) Then
            With Combo1
                ' The list displays nomeconto only, but the preselected text is nomeconto followed
                ' by contoreport, the same form Visualizza uses.
                .Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Shows the currency. When C_Valuta is already set it is displayed directly. Otherwise the
    ''' currency is read from the transaction's rows; when they have none, C_Valuta becomes 0 and
    ''' the combo shows "Seleziona", which Salvataggio later rejects.
    ''' </summary>
    Private Sub Visualizza_Valuta()

        If Not IsNothing.IsNt(C_Valuta) Then
            With Combo4
                .Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
            End With
        Else
            ' GROUP BY yields one row per distinct non-null idValuta. When the rows use more than
            ' one currency, only the first row returned is taken.
            TblInput = "Select idValuta from partitadoppia where not idValuta is null and NumeroTransazione = " & N_transizione & " and idsede = " & Sede_Passaggio & "  group by idValuta"

            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            On Error Resume Next
            If Not rrcd0.EOF Then
                C_Valuta = rrcd0.Fields("IdValuta").Value
                Combo4.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
            Else
                C_Valuta = 0
                Combo4.Text = "Seleziona"
            End If
            rrcd0.Close()
        End If
    End Sub

    ''' <summary>
    ''' Copies the idsede of project C_ProgettoRendiconto into Text1, then shows the currency name
    ''' for C_Valuta when it is set. Only the first project row is read.
    ''' </summary>
    Private Sub Carica_Valuta()
        If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
            TblInput = "select * from progetti where id ="
            TblInput = TblInput & C_ProgettoRendiconto
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            rrcd0.MoveFirst()
            Text1.Text = rrcd0.Fields("idsede").Value
            rrcd0.Close()
        End If

        If Not IsNothing.IsNt(C_Valuta) Then
            With Combo4
                .Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Applies C_Valuta to every row of the transaction in this branch. When the currency is 1001,
    ''' the original-currency deposit and withdrawal amounts of all those rows are also set to 0,
    ''' leaving only the euro columns.
    ''' </summary>
    Private Sub Correggi_Valuta()
        Dim db_Locale As ADODB.Connection
        db_Locale = New ADODB.Connection
        db_Locale.Open()
        sql = "update partitadoppia set idValuta=" & C_Valuta & " where NumeroTransazione=" & N_transizione & " and idsede=" & Sede_Passaggio
        EseguiSqlComm(sql)

        If C_Valuta = 1001 Then
            sql = "update partitadoppia set importodepositi=0 where NumeroTransazione=" & N_transizione & " and idsede=" & Sede_Passaggio
            EseguiSqlComm(sql)
            sql = "update partitadoppia set importoprelievi=0 where NumeroTransazione=" & N_transizione & " and idsede=" & Sede_Passaggio
            EseguiSqlComm(sql)
        End If
        db_Locale.Close()
    End Sub

    ''' <summary>
    ''' Recomputes the report date from the transaction date. Nothing changes when the date is empty
    ''' or invalid, when no project is set, or when the relevant date falls before the project's
    ''' definitive date from LaDataDefProgetto.
    ''' </summary>
    Private Sub Check1_Click(eventSender As Object, eventArgs As EventArgs) Handles Check1.Click

        If IsNothing.IsNt(Data.Text) Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If

        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If


        If IsNothing.IsNt(C_ProgettoRendiconto) Then Exit Sub

        ' Unchecked: the report date simply follows Data. Checked: it is capped at the interim
        ' date that F_DataInterimPrima returns for Data. For example, a report date of 30/06
        ' against an interim date of 31/03 becomes 31/03; otherwise it becomes Data.
        If Check1.CheckState = CheckState.Unchecked Then
            If CDate(Data.Text) < LaDataDefProgetto(C_ProgettoRendiconto) Then Exit Sub
            Data_report.Text = Data.Text
        Else
            If F_DataInterimPrima(CDate(Data.Text), C_ProgettoRendiconto) < LaDataDefProgetto(C_ProgettoRendiconto) Then Exit Sub
            If CDate(Data_report.Text) > F_DataInterimPrima(CDate(Data.Text), C_ProgettoRendiconto) Then
                Data_report.Text = F_DataInterimPrima(CDate(Data.Text), C_ProgettoRendiconto)
            Else
                Data_report.Text = Data.Text
            End If
        End If
        ' Moves focus to the save-and-close button once the report date is settled.
        Command2.Focus()
    End Sub

    ''' <summary>
    ''' Closes the form. When IsNothing.IsNt holds for the grid row count, it closes without
    ''' writing. Otherwise Aggiorna first saves the header data to all rows.
    ''' </summary>
    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then
            Me.Close()
            Exit Sub
        End If
        Aggiorna()
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves through Aggiorna and closes, with the busy cursor shown while it runs. When
    ''' IsNothing.IsNt holds for the row count, it does nothing and the form stays open.
    ''' </summary>
    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs) Handles Command2.Click
        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If saldoeuro.Text = 0 Then
        ElseIf saldo.Text = 0 Then
        End If
        Me.Cursor = Cursors.AppStarting

        Aggiorna()
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    Private Sub Command4_Click()

    End Sub

    ''' <summary>
    ''' The report date can be edited only when DataDefinitivaLeggi returns True for the transaction
    ''' date. Otherwise focus goes back to Data. An empty report date is prefilled from Data, and
    ''' the whole text is selected so typing replaces it.
    ''' </summary>
    Private Sub Data_report_Enter(eventSender As Object, eventArgs As EventArgs) Handles Data_report.Enter
        On Error Resume Next
        If DataDefinitivaLeggi(CDate(Data.Text)) Then

        Else
            Data.Focus()
            Exit Sub
        End If

        If Not IsNothing.IsNt(Data.Text) And IsNothing.IsNt(Data_report.Text) Then Data_report.Text = Data.Text
        With Data_report
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) validates the report date with Formatta_data, reading the result back
    ''' from Testo and Corretto. A valid date is written back and focus moves to NumeroFattura. An
    ''' invalid one is selected and focus stays in the field.
    ''' </summary>
    Private Sub Data_report_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles Data_report.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftValue As Short = (eventArgs.KeyData \ &H10000)
        'Controlla se il formato della data è corretto
        Dim Corretto As Boolean


        If KeyCode = 13 Or KeyCode = 9 Then
            Dim Testo As String = Data_report.Text
            Formatta_data(Testo, Corretto)
            If Not Corretto Then
                Data_report.SelectionStart = 0
                Data_report.SelectionLength = Len(Data_report.Text)
                Data_report.Focus()
            Else
                Data_report.Text = Testo
                NumeroFattura.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Refreshes C_Progetto from the project linked to the current account each time the
    ''' description field is entered.
    ''' </summary>
    Private Sub Description_Enter(eventSender As Object, eventArgs As EventArgs) Handles Description.Enter
        On Error Resume Next
        C_Progetto = Progetto_Collegato(C_Conto)
        With Description
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' C_descrizione is updated only here, on Enter or Tab. Text typed and then left by mouse click
    ''' stays out of it. An empty description keeps focus in the field.
    ''' </summary>
    Private Sub Description_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles Description.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            C_descrizione = Description.Text
            If IsNothing.IsNt(C_descrizione) Then Exit Sub
            Ref_Nr.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Caps the stored description at 60 characters; for example, a 75-character text keeps its
    ''' first 60. The text box itself is not shortened.
    ''' </summary>
    Private Sub Description_Leave(eventSender As Object, eventArgs As EventArgs) Handles Description.Leave
        If Not IsNothing.IsNt(C_descrizione) Then
            If Len(C_descrizione) > 60 Then C_descrizione = Mid(C_descrizione, 1, 60)
        End If
    End Sub

    Private Sub DataFattura_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataFattura.Enter
        With DataFattura
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter validates the invoice date. An invalid date keeps focus here only when an invoice
    ''' number is present, so a date without a number can be left as typed. A valid date replaces
    ''' the text with Testo.
    ''' </summary>
    Private Sub DataFattura_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim Corretto As Boolean
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then

            Dim Testo As String = DataFattura.Text
            Formatta_data(Testo, Corretto)
            If Not Corretto And Not IsNothing.IsNt(NumeroFattura.Text) Then
                DataFattura.Focus()
                DataFattura.SelectionStart = 0
                DataFattura.SelectionLength = Len(DataFattura.Text)
            Else
                If Corretto Then
                    DataFattura.Text = Testo
                End If
            End If
        End If


        ' KeyAscii is never changed in this handler, so the key reaches the box unchanged.
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Saves the scroll position and selected row for Ridimensiona, then loads the clicked row into
    ''' the edit fields and puts the cursor in the description.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = DataGrid1.CurrentRow.Index
        Me.Cursor = Cursors.AppStarting
        Visualizzazione = True
        Visualizza()
        Me.Cursor = Cursors.Default
        Description.Focus()
        Visualizzazione = False
    End Sub

    ''' <summary>
    ''' Clears the edit controls and the account, contact, group and description fields. It reloads
    ''' DataCombo2 with every contact, undoing any filter applied by Carica_CoFinanziatore. C_Valuta
    ''' and N_riga are not reset here.
    ''' </summary>
    Private Sub Azzera()

        Combo1.Text = "Seleziona"
        Combo1.Text = "Seleziona"
        On Error Resume Next
        sql = "SELECT  IdContatto, NomeSocietà From contatti"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        Description.Text = ""
        DataCombo2.Text = ""
        Combo4.Text = "Seleziona"
        Ref_Nr.Text = ""
        ' Amounts are reset in the comma-decimal form that FormatNumber produces for the regional
        ' settings these texts assume.
        Importodepositi.Text = "0,00"
        Importoprelievi.Text = "0,00"
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"

        C_Conto = 0
        C_descrizione = ""
        C_Contatto = 0
        C_IdGruppo = 0

    End Sub

    ''' <summary>
    ''' Normalizes the euro deposit through ControllaVirgola and shows it with two decimals.
    ''' Non-numeric input is replaced by 0,00.
    ''' </summary>
    Private Sub Eurodepositi_Leave(eventSender As Object, eventArgs As EventArgs) Handles Eurodepositi.Leave
        On Error Resume Next
        If IsNumeric(Eurodepositi.Text) Then
            ImportoConVirgola = Eurodepositi.Text
            ControllaVirgola(ImportoConVirgola)
            Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
        Else
            Eurodepositi.Text = FormatNumber(0, 2)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the grid and the title label as wide as the form when it is resized.
    ''' </summary>
    Private Sub M_MovimentiMae_Resize(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 19
        Label10.Width = Me.Width
        Label10.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or
         Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
    End Sub

    Private Sub NumeroFattura_Enter(eventSender As Object, eventArgs As EventArgs) Handles NumeroFattura.Enter
        With NumeroFattura
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter in the invoice number moves on to the invoice date. The keyboard chain runs
    ''' Data_report, NumeroFattura, DataFattura, and separately Description, Ref_Nr, Combo4.
    ''' </summary>
    Private Sub NumeroFattura_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))


        If KeyAscii = 13 Then

            DataFattura.Focus()
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Without a description, the reference field is skipped and focus jumps to the save button.
    ''' </summary>
    Private Sub Ref_Nr_Enter(eventSender As Object, eventArgs As EventArgs) Handles Ref_Nr.Enter
        If IsNothing.IsNt(C_descrizione) Then Command2.Focus()

        With Ref_Nr
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Ref_Nr_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter or Tab enables the currency combo and moves focus to it, finishing the row-entry
        ' chain.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Combo4.Enabled = True
            Combo4.Focus()
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Clears the edit area and the loaded-row id, so that nothing is saved until a row is selected
    ''' again.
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
    ''' Writes the header data to every row of the transaction, but only when the report date is
    ''' later than the project's definitive date. Each row gets DataReport, the invoice date and
    ''' number when given, and a recomputed TassoCambio. Its partitadoppiamae record is then created
    ''' or removed according to Check1.
    ''' </summary>
    Sub Aggiorna()
        Dim rs As New ADODB.Recordset
        If CDate(Data_report.Text) > LaDataDefProgetto(C_ProgettoRendiconto) Then
            ' Both filters are needed because transaction numbers repeat across branches.
            tblinput1 = "SELECT * FROM PartitaDoppia WHERE PartitaDoppia.NumeroTransazione = "
            'se data<data definitiva + 1 giorno non posso modificare la quota del progetto
            tblinput1 = tblinput1 & N_transizione
            tblinput1 = tblinput1 & " and idsede = "
            tblinput1 = tblinput1 & Sede_Passaggio
            rs.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            If rs.EOF Then
            Else
                rs.MoveFirst()
                Do While rs.EOF = False

                    If rs.Fields.Item("numerotransazione").Value <> N_transizione Then
                    Else
                        rs.Fields.Item("DataReport").Value = Data_report.Text

                        If Not IsNothing.IsNt(DataFattura.Text) Then rs.Fields.Item("DataFattura").Value = DataFattura.Text
                        If Not IsNothing.IsNt(NumeroFattura.Text) Then rs.Fields.Item("NumerofatturaAcquisto").Value = NumeroFattura.Text


                        'se c'e' la multivaluta non mettere il tasso di cambio NULL
                        rs.Fields.Item("TassoCambio").Value = 1
                        If Not IsNothing.IsNt(rs.Fields.Item("eurodepositi").Value + rs.Fields.Item("europrelievi").Value) Then
                            rs.Fields.Item("TassoCambio").Value = Math.Round((rs.Fields.Item("importodepositi").Value + rs.Fields.Item("importoprelievi").Value) / (rs.Fields.Item("eurodepositi").Value + rs.Fields.Item("europrelievi").Value), 6)
                        End If

                        Cn_rcd1Update(rs)
                    End If
                    If Check1.CheckState = CheckState.Checked Then
                        sql = " select * from partitadoppiamae where idtransazione = " & rs.Fields.Item("idtransazione").Value
                        ' rs_appo points to the shared global rrcd1, not to a new recordset. It
                        ' has to be closed before the next row reopens it, which happens at the
                        ' end of this branch.
                        Dim rs_appo As ADODB.Recordset = rrcd1
                        rs_appo.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
                        ' A record is added only when none exists, so each idtransazione has at
                        ' most one partitadoppiamae row, flagged with residuoimpegnato = 1.
                        If rs_appo.EOF Then rs_appo.AddNew()
                        rs_appo.Fields.Item("idtransazione").Value = rs.Fields.Item("idtransazione").Value
                        rs_appo.Fields.Item("residuoimpegnato").Value = 1
                        rs_appo.Update()
                        rs_appo.Close()
                        rs_appo = Nothing

                    Else
                        ' When Check1 is unchecked, any residual-engaged record of the row is
                        ' removed.
                        sql = " delete  from partitadoppiamae where idtransazione = " & rs.Fields.Item("idtransazione").Value
                        EseguiSqlComm(sql)
                    End If
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            Close_rrcd()
        End If
    End Sub

    ''' <summary>
    ''' Loads the transaction: translates the captions and reads the header from the first row. It
    ''' scans all rows for the Correzione lock, then builds the grid, contact list, accounts, totals
    ''' and currency, and finally shows the row under the grid cursor.
    ''' </summary>
    Private Sub M_MovimentiMae_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        TraduciFormM_MovimentiMae()

        ' The global ScadenziarioYN is saved and forced True while the form is open. FormClosed
        ' restores it.
        ScadenziarioTemp = ScadenziarioYN
        ScadenziarioYN = True

        Modifica_progettorendiconto = False


        Nrmov.Text = N_transizione
        C_Sede = Sede_Passaggio
        ' The administrative-branch combo and its label are shown only when UsaSedeAmm allows it.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label26.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label26.Visible = False

        End If

        Correzione = False

        tblinput1 = "SELECT * FROM PartitaDoppia WHERE NumeroTransazione = "
        tblinput1 = tblinput1 & N_transizione
        tblinput1 = tblinput1 & " and idsede = "
        tblinput1 = tblinput1 & Sede_Passaggio

        Dim rs As New ADODB.Recordset
        rs.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        Dim rt As Decimal = 0
        Dim et As Decimal = 0
        Dim DE As Decimal = 0
        Dim AE As Decimal = 0

        If rs.EOF Then
        Else

            ' From here on, errors are ignored, so a null field in the header read or in the loop
            ' does not stop loading.
            On Error Resume Next

            rs.MoveFirst()
            C_ProgettoRendiconto = rs.Fields.Item("idprogettorendiconto").Value
            C_SedeCompetenza = rs.Fields.Item("idsedecompetenza").Value
            Data.Text = rs.Fields.Item("dataTransazione").Value
            Data_report.Text = rs.Fields.Item("DataReport").Value
            C_Valuta = rs.Fields.Item("IdValuta").Value

            If IsNothing.IsNt(C_ProgettoRendiconto) Then C_ProgettoRendiconto = rs.Fields.Item("idprogettorendiconto").Value
            If rs.Fields.Item("idprogettorendiconto").Value > C_ProgettoRendiconto Then C_ProgettoRendiconto = rs.Fields.Item("idprogettorendiconto").Value
            Data.Text = rs.Fields.Item("dataTransazione").Value
            Data_report.Text = rs.Fields.Item("DataReport").Value


            ' ComboSede is filled with all branches before the competence branch name is set as
            ' its text.
            CaricaValoriControlli.CaricaCBSedi(ComboSede)
            If Not IsNothing.IsNt(C_SedeCompetenza) Then
                If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then C_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            End If
            sede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Sede_Passaggio)

            ' Non-numeric amounts are set to 0 on the open keyset recordset. In ADO, moving off an
            ' edited record saves it, so those zeros are written back to partitadoppia.
            While rs.EOF = False

                If Not IsNumeric(rs.Fields.Item("eurodepositi").Value) Then rs.Fields.Item("eurodepositi").Value = 0
                If Not IsNumeric(rs.Fields.Item("europrelievi").Value) Then rs.Fields.Item("europrelievi").Value = 0
                If Not IsNumeric(rs.Fields.Item("importodepositi").Value) Then rs.Fields.Item("importodepositi").Value = 0
                If Not IsNumeric(rs.Fields.Item("importoprelievi").Value) Then rs.Fields.Item("importoprelievi").Value = 0

                rt = rt + rs.Fields.Item("importodepositi").Value
                et = et + rs.Fields.Item("importoprelievi").Value
                DE = DE + rs.Fields.Item("eurodepositi").Value
                AE = AE + rs.Fields.Item("europrelievi").Value

                ' A single row with Correzione = True is enough to lock the whole transaction.
                If Not IsDBNull(rs.Fields.Item("Correzione").Value) AndAlso rs.Fields.Item("Correzione").Value = True Then Correzione = True

                rs.MoveNext()
            End While
        End If

        rs.Close()


        If Correzione Then

            MsgBox(S_RcdLocked)
            Close_rrcd()
            Me.Close()

            Exit Sub
        End If


        ' Publishes the branch in VariabiliComuni.Variabile_passaggio for other code that reads
        ' it.
        Nrmov.Text = N_transizione
        VariabiliComuni.Variabile_passaggio = C_Sede


        Ridimensiona()
        Check1.CheckState = CheckState.Unchecked
        On Error Resume Next
        ' Check1 starts checked whenever IsNothing.IsNt does not hold for the grid's row count.
        If Not IsNothing.IsNt(DataGrid1.Rows.Count) Then Check1.CheckState = CheckState.Checked

        On Error Resume Next
        CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà From contatti ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then
            Command2.Enabled = False
        Else
            ' Cell 9 is DataReport in the column order built by Ridimensiona, so the report date
            ' follows the current grid row.
            Data_report.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(9).Value

        End If


        ' Order matters here. Azzera clears the account, contact and currency set by the earlier
        ' calls, and Visualizza then refills them from the current grid row.
        Combo1.Text = CaricaValoriControlli.CaricaValore("Conti", "nomeconto", "idconto", Id_conto)
        On Error Resume Next
        CaricaConti()
        Calcola_balance()
        Carica_Valuta()
        Azzera()
        Visualizza()
        Me.Visible = True
        Data_report.Focus()

    End Sub

    ''' <summary>
    ''' Sums the four amount columns of the transaction. Each sum is formatted to two decimals and
    ''' parsed back, so the balances use the rounded figures; for example, a debit of 1234.5 and a
    ''' credit of 234.5 give a saldo of 1,000.00. C_Sede equals Sede_Passaggio from Load on.
    ''' </summary>
    Private Sub Calcola_balance()
        Dim TotDareNoEuro As Double
        Dim TotAvereNoEuro As Double
        Dim TotDareSiEuro As Double
        Dim TotAvereSiEuro As Double

        Dim rs As New ADODB.Recordset
        rs.Open("SELECT Sum(partitadoppia.importoDepositi) AS SommaDiDepositi, Sum(partitadoppia.importoPrelievi) AS SommaDiPrelievi,Sum(partitadoppia.euroDepositi) AS SommaDieuroDepositi, Sum(partitadoppia.euroPrelievi) AS SommaDieuroPrelievi FROM partitadoppia where partitadoppia.NumeroTransazione=" & N_transizione & " and partitadoppia.idsede=" & C_Sede, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        If Not IsNothing.IsNt(rs.Fields(0).Value) Then
            Dare.Text = FormatNumber(rs.Fields(0).Value, 2)

        Else
            Dare.Text = "0,00"
        End If
        TotDareNoEuro = CType(Dare.Text, Double)
        If Not IsNothing.IsNt(rs.Fields(1).Value) Then
            avere.Text = FormatNumber(rs.Fields(1).Value, 2)
        Else
            avere.Text = "0,00"
        End If
        TotAvereNoEuro = CType(avere.Text, Double)
        Totale = TotDareNoEuro - TotAvereNoEuro
        saldo.Text = FormatNumber(Totale, 2)

        If Not IsNothing.IsNt(rs.Fields(2).Value) Then
            Eurodare.Text = FormatNumber(rs.Fields(2).Value, 2)
        Else
            Eurodare.Text = "0,00"
        End If
        TotDareSiEuro = CType(Eurodare.Text, Double)
        If Not IsNothing.IsNt(rs.Fields(3).Value) Then
            Euroavere.Text = FormatNumber(rs.Fields(3).Value, 2)
        Else
            Euroavere.Text = "0,00"
        End If
        TotAvereSiEuro = CType(Euroavere.Text, Double)
        Totale_e = TotDareSiEuro - TotAvereSiEuro
        saldoeuro.Text = FormatNumber(Totale_e, 2)
        rs.Close()
    End Sub

    ''' <summary>
    ''' Saves the loaded row. A bad report date, an empty description, or a missing account or
    ''' currency sets the global Errore and stops the save. It writes the description, reference,
    ''' dates and exchange rate, then propagates the header through Aggiorna and refreshes the
    ''' totals and the grid.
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

        ' When no row is loaded, the save ends without a message and without setting Errore.
        If IsNothing.IsNt(N_riga) Then Exit Sub

        TblInput = "Select * from partitadoppia where idtransazione=" & N_riga

        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        rrcd1.MoveFirst()

        If Not IsNothing.IsNt(DataFattura.Text) Then
            rrcd1.Fields.Item("DataFattura").Value = DataFattura.Text
        End If

        If Not IsNothing.IsNt(NumeroFattura.Text) Then
            rrcd1.Fields.Item("NumerofatturaAcquisto").Value = NumeroFattura.Text
        End If


        rrcd1.Fields.Item("Description").Value = C_descrizione

        rrcd1.Fields.Item("Ref_Nr").Value = Ref_Nr.Text
        rrcd1.Fields.Item("DataReport").Value = Data_report.Text
        'se c'e' la multivaluta non mettere il tasso di cambio NULL
        rrcd1.Fields.Item("TassoCambio").Value = 1
        If Not IsNothing.IsNt(rrcd1.Fields.Item("eurodepositi").Value + rrcd1.Fields.Item("europrelievi").Value) Then
            rrcd1.Fields.Item("TassoCambio").Value = System.Math.Round((rrcd1.Fields.Item("importodepositi").Value + rrcd1.Fields.Item("importoprelievi").Value) / (rrcd1.Fields.Item("eurodepositi").Value + rrcd1.Fields.Item("europrelievi").Value), 6)
        End If
        rrcd1.Update()
        ' rrcd1 is closed here because Aggiorna reopens the same global recordset.
        Close_rrcd()


        Aggiorna()
        Calcola_balance()

        On Error Resume Next
        Ridimensiona()


        N_riga = 0

    End Sub

    ''' <summary>
    ''' Clears the shared transaction number and restores the saved ScadenziarioYN before returning
    ''' to the calling form.
    ''' </summary>
    Private Sub M_MovimentiMae_FormClosed(eventSender As Object, eventArgs As Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0

        ScadenziarioYN = ScadenziarioTemp
        Back_Form()

    End Sub

    ''' <summary>
    ''' Rebinds the grid with the transaction's rows over the SqlClient connection cs, while the
    ''' edit code uses the ADODB connection cn. The grid columns follow the SELECT order: 0
    ''' idtransazione (read by Visualizza), 5–8 amounts, and 9 DataReport (read by Load).
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        Stringa_sql = "SELECT "
        Stringa_sql &= " partitadoppia.idtransazione, "
        Stringa_sql &= " gruppicoge.BudgetItem , "
        Stringa_sql &= " conti.NomeConto, "
        Stringa_sql &= " partitadoppia.Description, "
        Stringa_sql &= " partitadoppia.Ref_Nr, "
        Stringa_sql &= " partitadoppia.importoDepositi,"
        Stringa_sql &= " partitadoppia.importoPrelievi, "
        Stringa_sql &= " partitadoppia.euroDepositi,"
        Stringa_sql &= " partitadoppia.euroPrelievi,"
        Stringa_sql &= " partitadoppia.DataReport, "
        Stringa_sql &= " partitadoppia.idsede, "
        Stringa_sql &= " partitadoppia.idprogetto, "
        ' spunta is cast to bit so that the grid shows it as a check box column.
        Stringa_sql &= " cast((partitadoppia.spunta) as bit) as Spunta"

        Stringa_sql &= " FROM "
        Stringa_sql &= " (partitadoppia LEFT JOIN "
        Stringa_sql &= " Conti ON partitadoppia.IDConto = Conti.IdConto) "
        Stringa_sql &= " left JOIN gruppicoge ON partitadoppia.idGruppo =  "
        Stringa_sql &= " gruppicoge.IDGruppo    "
        Stringa_sql &= " where "
        Stringa_sql &= " partitadoppia.NumeroTransazione=" & N_transizione
        Stringa_sql &= " and "
        Stringa_sql &= " partitadoppia.idsede=" & C_Sede

        Apri_Cs()


        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = Stringa_sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        ' The reader is loaded into a fresh DataTable, and the grid is bound through a
        ' BindingSource.
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If Not DataGrid1.DataSource Is Nothing Then
            For Each Colonna As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell so the column can be
                ' filtered from the grid.
                Colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Colonna.HeaderCell)
                Colonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)


        ' All columns are made read-only; rows are edited only through the fields above the grid.
        DataGrid1.ReadOnly = True
        For VariabiliComuni.i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(VariabiliComuni.i).ReadOnly = True
        Next

        ' testo colonne ================================================================================

        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Budget Item"
        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(2).HeaderText = "Conto"
        DataGrid1.Columns(2).Width = 300
        DataGrid1.Columns(3).HeaderText = "Descrizione"
        DataGrid1.Columns(3).Width = 300
        DataGrid1.Columns(4).HeaderText = "Ref_Nr"
        DataGrid1.Columns(4).Width = 150
        DataGrid1.Columns(5).HeaderText = "DARE"
        DataGrid1.Columns(5).HeaderText = "DARE"
        DataGrid1.Columns(6).HeaderText = "AVERE"
        DataGrid1.Columns(7).HeaderText = "€ DARE"
        DataGrid1.Columns(8).HeaderText = "€ AVERE"
        DataGrid1.Columns(6).Visible = True

        DataGrid1.Columns(9).Visible = False
        DataGrid1.Columns(10).Visible = False
        DataGrid1.Columns(11).Visible = False

        For VariabiliComuni.i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(VariabiliComuni.i).ReadOnly = True
        Next

        ' Columns 5 to 8 are the four amount columns and get thousands separators, two decimals
        ' and right alignment.
        For VariabiliComuni.i = 5 To 8
            DataGrid1.Columns(VariabiliComuni.i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(VariabiliComuni.i).Width = 100
            DataGrid1.Columns(VariabiliComuni.i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the scroll position and selection saved by the last double-click, after
        ' clearing the default selection of row 0.
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        TraduciFormDataGrid_M_MovimentiMae()
    End Sub

    ''' <summary>
    ''' Loads the grid's current row from partitadoppia into the module fields and controls: group,
    ''' account, contact, administrative branch, currency, invoice data, amounts, description and
    ''' reference. Fields that are empty in the row leave the current values untouched.
    ''' </summary>
    Private Sub Visualizza()
        If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then Exit Sub

        Dim rs As New ADODB.Recordset
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value

        If IsNothing.IsNt(N_riga) Then Exit Sub

        sql = "Select * from partitadoppia where idtransazione=" & N_riga

        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)


        ' The group id is read by ordinal position 23, so it depends on the column order of the
        ' partitadoppia table.
        If Not IsNothing.IsNt(rs.Fields(23).Value) Then
            C_IdGruppo = rs.Fields(23).Value
        End If
        If Not IsNothing.IsNt(rs.Fields("idconto").Value) Then
            C_Conto = rs.Fields("idconto").Value
            With Combo1
                .Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End With
        End If
        If Not IsNothing.IsNt(rs.Fields("idContatto").Value) Then
            C_Contatto = rs.Fields("idContatto").Value

            With DataCombo2
                .Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            End With
        End If

        If Not IsNothing.IsNt(rs.Fields("idsedeamm").Value) Then
            C_SedeAmm = rs.Fields("idsedeamm").Value
            If Not IsNothing.IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If

        If Not IsNothing.IsNt(rs.Fields("IdValuta").Value) Then
            C_Valuta = rs.Fields.Item("IdValuta").Value

            With Combo4
                .Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
            End With

        End If

        If Not IsNothing.IsNt(rs.Fields("DataFattura").Value) Then DataFattura.Text = rs.Fields.Item("DataFattura").Value
        If Not IsNothing.IsNt(rs.Fields.Item("NumerofatturaAcquisto").Value) Then NumeroFattura.Text = rs.Fields.Item("NumerofatturaAcquisto").Value

        If IsNumeric(rs.Fields.Item("importodepositi").Value) Then Importodepositi.Text = FormatNumber(rs.Fields.Item("importodepositi").Value, 2)
        If IsNumeric(rs.Fields.Item("importoprelievi").Value) Then Importoprelievi.Text = FormatNumber(rs.Fields.Item("importoprelievi").Value, 2)
        If IsNumeric(rs.Fields.Item("eurodepositi").Value) Then Eurodepositi.Text = FormatNumber(rs.Fields.Item("eurodepositi").Value, 2)
        If IsNumeric(rs.Fields.Item("europrelievi").Value) Then Europrelievi.Text = FormatNumber(rs.Fields.Item("europrelievi").Value, 2)

        If Not IsNothing.IsNt(rs.Fields.Item("Description").Value) Then
            C_descrizione = rs.Fields.Item("Description").Value
            Description.Text = rs.Fields.Item("Description").Value
        End If

        If Not IsNothing.IsNt(rs.Fields.Item("Ref_Nr").Value) Then Ref_Nr.Text = rs.Fields.Item("Ref_Nr").Value

        If Not IsNothing.IsNt(rs.Fields.Item("idprogetto").Value) Then C_Progetto = rs.Fields.Item("idprogetto").Value
        C_progettorendiconto_old = rs.Fields.Item("idprogettorendiconto").Value
        ' When idprogettoadmin is present, it overwrites the contact set from idContatto just
        ' above, and the combo shows it instead.
        If Not IsNothing.IsNt(rs.Fields.Item("idprogettoadmin").Value) Then
            C_Contatto = rs.Fields.Item("idprogettoadmin").Value
            With DataCombo2
                .Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            End With
        End If

        ' C_Valuta has already been set from the row when present. Otherwise Visualizza_Valuta
        ' falls back to the currency used by the transaction's rows.
        Visualizza_Valuta()

        rs.Close()

    End Sub

    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        ' F12 resets every row to the default height of 19 pixels.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If

    End Sub
    ''' <summary>
    ''' Sets the form captions for the client language in Id_LinguaClient. Any code other than EN,
    ''' ES, PO or FR gets the Italian texts. The grid headers are set in Ridimensiona and translated
    ''' separately.
    ''' </summary>
    Private Sub TraduciFormM_MovimentiMae()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame3.Text = "Total"
                Label1.Text = "Branch"
                Label10.Text = "MANAGING CASH FLOW MAE"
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
                Frame3.Text = "Totales"
                Label1.Text = "Rama Principal"
                Label10.Text = "GESTIÓN DE TESORERÍA MAE"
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
                Frame3.Text = "Totais"
                Label1.Text = "Filial Comp."
                Label10.Text = "Gestão Declaração MAE"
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
                Frame3.Text = "Totaux"
                Label1.Text = "Branche Compétence"
                Label10.Text = "DÉCLARATION DE GESTION MAE"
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
                Frame3.Text = "Totali"
                Label1.Text = "Sede Competenza"
                Label10.Text = "GESTIONE RENDICONTO MAE"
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
