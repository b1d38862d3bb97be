' Lets the user pick a contact and a date range, then acts on the shared Id_Scelta code: it either
' records the highest pending delivery note or order number, or builds a client or supplier
' statement and opens an Access report. Loading fills the DCContatti combo with the contacts that
' matter for the chosen Id_Scelta. Committing a contact stores it in the shared Id_Cliente and
' moves focus to Datainizio, whose Enter handler pre-fills both date boxes with the earliest and
' latest matching dates. The date boxes validate on Enter through Formatta_data and copy their
' values into DateContab, and Command1 then checks both dates and runs the action. Throughout, the
' value 999999999 in Id_Cliente means no contact filter, and every query reuses the shared
' recordset rrcd0, closing it after each read.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports ADODB
Partial Friend Class Scegli_Fatture
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Output flag filled by Formatta_data in both date KeyPress handlers; being a field, it is
    ''' shared by the two handlers, and each reads it right after its own call.
    ''' </summary>
    Dim valida As Boolean

    ''' <summary>
    ''' Id_Cliente must be set before focus moves, because the Enter handler of Datainizio filters
    ''' its date queries on it; moving focus there is what refreshes the suggested range for the new
    ''' contact.
    ''' </summary>
    Private Sub DcContatti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCContatti.SelectionChangeCommitted
        ' A commit with no selected value leaves Id_Cliente and the dates untouched.
        If DCContatti.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' SelectedValue is the idcontatto column, which is the value member given to CaricaCB at
        ' load.
        Id_Cliente = DCContatti.SelectedValue

        ' Shows the display text (mnemo) of the committed item so the combo text matches the
        ' selection.
        DCContatti.Text = DCContatti.GetItemText(DCContatti.SelectedItem)
        Datainizio.Focus()

    End Sub

    Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCContatti.Enter
        ' Selects the whole text on entry so that typing replaces it.
        DCContatti.Select(0, VB.Len(DCContatti.Text))

    End Sub

    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCContatti.KeyPress
        Dim KeyAscii As Short = VB.Asc(e.KeyChar)

        ' Enter (13) or Tab (9) in the combo jumps to the start date, which fires the Enter
        ' handler that suggests the date range; the key itself is not suppressed.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Datainizio.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs the action for the current Id_Scelta once both dates parse; codes 1 and 2 only store a
    ''' number in CC_bolla or CC_Ordine, while 21, 22 and 31 build a statement and open a report.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' A start date that IsNt flags or that IsDate rejects puts the caret back in the box and
        ' stops, so nothing below runs with a bad date; the end date gets the same check next.
        If IsNt(Datainizio.Text) = True Or IsDate(Datainizio.Text) = False Then
            Datainizio.Focus()
            Exit Sub
        End If
        If IsNt(Datafine.Text) = True Or IsDate(Datafine.Text) = False Then
            Datafine.Focus()
            Exit Sub
        End If
        ' A missing contact becomes the value 999999999, which each query below treats as all
        ' contacts by skipping the idcontatto condition.
        If IsNt(Id_Cliente) = True Then
            Id_Cliente = 999999999
        End If
        ' The AppStarting cursor marks the work as running; the branches for codes 2, 21, 22 and
        ' 31 set it back to Default, and so do Command4 and FormClosed.
        Me.Cursor = Cursors.AppStarting
        'RIEPILOGO FATTURE
        If Id_Scelta = 1 Then
            ' Finds the highest delivery note id among notes with no invoice number (null or 0),
            ' with at least one detail line of positive quantity and a stampa value other than 0;
            ' the result goes to CC_bolla.
            sql = "Select "
            sql += vbCrLf & " max(bolleIntestazione.idbolla) as NumeroBolla"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " bolleIntestazione INNER JOIN"
            sql += vbCrLf & " bolleDettaglio ON bolleIntestazione.Idbolla = bolleDettaglio.Idbolla"
            sql += vbCrLf & " where "
            sql += vbCrLf & " (bolleIntestazione.numerofattura is null or bolleIntestazione.numerofattura =0) "
            sql += vbCrLf & " and "
            sql += vbCrLf & " bolleDettaglio.Quantità>0 "
            sql += vbCrLf & " and "
            sql += vbCrLf & " not bolleIntestazione.stampa =0 "

            ' Example: an Id_Cliente of 42 appends " and bolleIntestazione.idcontatto = 42", while
            ' 999999999 appends nothing; the id is placed in the SQL text as it is.
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " bolleIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' MAX without GROUP BY returns one row, holding NULL when nothing matches; in that
            ' case the IsNt check skips the assignment and CC_bolla keeps its previous value.
            If IsNt(rrcd0("NumeroBolla").Value) = False Then
                CC_bolla = rrcd0("NumeroBolla").Value

            End If

            ' rrcd0 is shared by every query in this form, and an ADO recordset must be closed
            ' before it is opened again.
            rrcd0.Close()

        ElseIf Id_Scelta = 2 Then
            ' Finds the highest order id among orders that have a line with positive quantity or
            ' with more ordered than delivered, leaving out lines with idlistino 5; the result
            ' goes to CC_Ordine, which stays unchanged when nothing matches.
            sql = "Select "
            sql += vbCrLf & " max(ordineIntestazione.idordine) as numeroordine"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " ordineIntestazione INNER JOIN"
            sql += vbCrLf & " ordineDettaglio ON ordineIntestazione.Idordine = ordineDettaglio.Idordine"
            sql += vbCrLf & " where "
            sql += vbCrLf & " ("
            sql += vbCrLf & " ordineDettaglio.Quantità>0 "
            sql += vbCrLf & " or ordineDettaglio.QuantitàOrdinata> ordineDettaglio.Quantitàconsegnata"
            sql += vbCrLf & " )"
            sql += vbCrLf & " and"
            sql += vbCrLf & " not ordinedettaglio.idlistino = 5"

            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " ordineIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("numeroordine").Value) = False Then
                CC_Ordine = rrcd0("numeroordine").Value

            End If

            rrcd0.Close()
        ElseIf Id_Scelta = 5 Then


        End If
        ' Close_rrcd runs for every Id_Scelta after the optional number lookup and before any
        ' report work below.
        Close_rrcd()
        If Id_Scelta = 2 Then
            Me.Cursor = Cursors.Default
        ElseIf Id_Scelta = 31 Then
            ' Statement case: the dates go to CreaEstrattoContoClienti in start, end order, and
            ' then the user picks between the summary report and the compact one.
            Dim data_partenza As Date
            Dim data_arrivo As Date
            data_partenza = CDate(Datainizio.Text)
            data_arrivo = CDate(Datafine.Text)
            CreaEstrattoContoClienti(data_partenza, data_arrivo)
            ' The five language strings are set just before S_Ask is read for the prompt text.
            ITA = "Vuoi la stampa riepilogativa?"
            ENG = "Would you like compressed report?"
            ESP = "Quieres que te informe comprimido?"
            POR = "Você gostaria relatório comprimido?"
            FRA = "Aimeriez-vous comprimé rapport?"
            ' Yes opens SollecitoClientiRiepilogo and No opens SollecitoCompattiClienti;
            ' AccessReport receives Percorso_db and the report name only after
            ' CreaEstrattoContoClienti has run.
            If MsgBox(S_Ask, MsgBoxStyle.Question + vbYesNo) = vbYes Then
                AccessReport(Percorso_db, "SollecitoClientiRiepilogo", 2)
            Else
                AccessReport(Percorso_db, "SollecitoCompattiClienti", 2)
            End If
            ProgressBar1.Visible = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf Id_Scelta = 21 Then
            ' The variable names are swapped compared with case 31, but the call still passes the
            ' Datainizio date first and the Datafine date second, so both cases give
            ' CreaEstrattoContoClienti the same argument order.
            Dim data_partenza As Date
            Dim data_arrivo As Date
            data_arrivo = CDate(Datainizio.Text)
            data_partenza = CDate(Datafine.Text)
            CreaEstrattoContoClienti(data_arrivo, data_partenza)
            ITA = "Vuoi la stampa riepilogativa?"
            ENG = "Would you like compressed report?"
            ESP = "Quieres que te informe comprimido?"
            POR = "Você gostaria relatório comprimido?"
            FRA = "Aimeriez-vous comprimé rapport?"
            ' Only the No answer differs from case 31: it opens SollecitoClienti instead of the
            ' compact report.
            If MsgBox(S_Ask, MsgBoxStyle.Question + vbYesNo) = vbYes Then
                AccessReport(Percorso_db, "SollecitoClientiRiepilogo", 2)
            Else
                AccessReport(Percorso_db, "SollecitoClienti", 2)
            End If
            ProgressBar1.Visible = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf Id_Scelta = 22 Then
            ' Supplier case: builds the supplier statement for the range and opens
            ' PagamentoFornitori without asking anything.
            Dim data_partenza As Date
            Dim data_arrivo As Date
            data_partenza = CDate(Datainizio.Text)
            data_arrivo = CDate(Datafine.Text)
            CreaEstrattoContoFornitori(data_partenza, data_arrivo)
            AccessReport(Percorso_db, "PagamentoFornitori", 2)
            ProgressBar1.Visible = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Closing button; it restores the cursor first because Command1 may have left it as
    ''' AppStarting.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Cursor = Cursors.Default
        Me.Close()

    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter

        ' Selects the whole text on entry so that a new date overwrites the old one.
        With Datafine
            .Select(0, VB.Len(.Text))

        End With
    End Sub
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)

        ' Only Enter is acted on; other keys pass through to the box.
        If KeyAscii = 13 Then
            ' Pressing Enter on an empty box does nothing and leaves focus in place.
            If Not (IsNt(Datafine.Text)) Then
                Val_Data = Datafine.Text
                ' Formatta_data reformats Val_Data and reports through valida whether the text is
                ' a usable date.
                Formatta_data(Val_Data, valida)

                ' Invalid input is fully selected and focus stays here, which skips the copy to
                ' DateContab and the move to Command1.
                If valida = False Then
                    Datafine.SelectionStart = 0
                    Datafine.SelectionLength = Len(Datafine.Text)
                    Datafine.Focus()
                    GoTo EventExitSub
                End If

                Datafine.Text = Val_Data
                Datafine.Text = Val_Data
                ' DateContab(1) holds the end date and DateContab(0) the start date; each is
                ' written only after a successful Enter.
                DateContab(1) = CDate(Datafine.Text)

                ' Focus moves to Command1 so that a further Enter can start the action.
                Command1.Focus()

            End If
        End If


EventExitSub:
        ' KeyAscii is not changed in this handler, so the key reaches the box as typed; Handled is
        ' set only when KeyAscii is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
        ' Errors are ignored for the whole handler, so a failing query leaves the date boxes as
        ' they were and execution carries on with the next statement.
        On Error Resume Next
        ' cmdByRoyalty gets stored-procedure mode and a timeout of 0, which in ADO means no time
        ' limit; the command is not executed in this handler.
        cmdByRoyalty.CommandType = CommandTypeEnum.adCmdStoredProc
        cmdByRoyalty.CommandTimeout = 0
        ' Each branch runs two aggregate queries on the records that the chosen Id_Scelta works
        ' with: MIN fills Datainizio and MAX fills Datafine, both limited to Id_Cliente unless it
        ' is unset or 999999999.
        If Id_Scelta = 1 Then

            ' The start date comes from uninvoiced notes with positive quantity whose stampa is
            ' not above 0, while the end-date query below ignores stampa, so the two bounds are
            ' taken over different sets of notes.
            sql = "Select "
            sql += vbCrLf & " min(bolleIntestazione.Databolla) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " bolleIntestazione INNER JOIN"
            sql += vbCrLf & " bolleDettaglio ON bolleIntestazione.Idbolla = bolleDettaglio.Idbolla"
            sql += vbCrLf & " where "
            sql += vbCrLf & " (bolleIntestazione.numerofattura is null or bolleIntestazione.numerofattura =0) "
            sql += vbCrLf & " and "
            sql += vbCrLf & " bolleDettaglio.Quantità>0 "
            sql += vbCrLf & " and "
            sql += vbCrLf & " not bolleIntestazione.stampa >0 "

            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " bolleIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                ' A NULL result, meaning no matching notes, leaves the box as it was.
                Datainizio.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

            sql = "Select "
            sql += vbCrLf & " max(bolleIntestazione.Databolla) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " bolleIntestazione INNER JOIN"
            sql += vbCrLf & " bolleDettaglio ON bolleIntestazione.Idbolla = bolleDettaglio.Idbolla"
            sql += vbCrLf & " where "
            sql += vbCrLf & " (bolleIntestazione.numerofattura is null or bolleIntestazione.numerofattura =0) "
            sql += vbCrLf & " and "
            sql += vbCrLf & " bolleDettaglio.Quantità>0 "
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " bolleIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datafine.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

        ElseIf Id_Scelta = 2 Then
            ' The range comes from orders with any line still open, meaning positive quantity or
            ' more ordered than delivered; idlistino is not filtered here.
            sql = "Select "
            sql += vbCrLf & " min(ordineIntestazione.Dataordine) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " ordineIntestazione INNER JOIN"
            sql += vbCrLf & " ordineDettaglio ON ordineIntestazione.Idordine = ordineDettaglio.Idordine"
            sql += vbCrLf & " where "
            sql += vbCrLf & " (ordineDettaglio.Quantità>0 or ordineDettaglio.QuantitàOrdinata> ordineDettaglio.Quantitàconsegnata)"
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " ordineIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datainizio.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

            sql = "Select "
            sql += vbCrLf & " max(ordineIntestazione.Dataordine) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " ordineIntestazione INNER JOIN"
            sql += vbCrLf & " ordineDettaglio ON ordineIntestazione.Idordine = ordineDettaglio.Idordine"
            sql += vbCrLf & " where "
            sql += vbCrLf & " (ordineDettaglio.Quantità>0 or ordineDettaglio.QuantitàOrdinata> ordineDettaglio.Quantitàconsegnata)"
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " ordineIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datafine.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()


        ElseIf Id_Scelta = 14 Then
            '3 RIEPILOGO offerte
            sql = "Select "
            ' Offers have no other conditions, so WHERE is added only together with the contact
            ' filter.
            sql += vbCrLf & " min(offertaIntestazione.Dataofferta) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " offertaIntestazione INNER JOIN"
            sql += vbCrLf & " offertaDettaglio ON offertaIntestazione.Idofferta = offertaDettaglio.Idofferta"
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " where "
                sql += vbCrLf & " offertaIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If


            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datainizio.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

            sql = "Select "
            sql += vbCrLf & " max(offertaIntestazione.Dataofferta) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " offertaIntestazione INNER JOIN"
            sql += vbCrLf & " offertaDettaglio ON offertaIntestazione.Idofferta = offertaDettaglio.Idofferta"
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " where "
                sql += vbCrLf & " offertaIntestazione.idcontatto = " & CStr(Id_Cliente)

            End If


            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datafine.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()


        ElseIf Id_Scelta = 3 Then
            ' Uses all delivery notes for the contact, or all notes when there is no filter,
            ' whether invoiced or not.
            sql = "Select "
            sql += vbCrLf & " min(bolleIntestazione.Databolla) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " bolleIntestazione INNER JOIN"
            sql += vbCrLf & " bolleDettaglio ON bolleIntestazione.Idbolla = bolleDettaglio.Idbolla"
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " where "
                sql += vbCrLf & " bolleIntestazione.idcontatto = " & CStr(Id_Cliente)

            End If


            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datainizio.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()
            sql = "Select "
            sql += vbCrLf & " max(bolleIntestazione.Databolla) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " bolleIntestazione INNER JOIN"
            sql += vbCrLf & " bolleDettaglio ON bolleIntestazione.Idbolla = bolleDettaglio.Idbolla"
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " where "
                sql += vbCrLf & " bolleIntestazione.idcontatto = " & CStr(Id_Cliente)

            End If

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datafine.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

        ElseIf Id_Scelta = 4 Or Id_Scelta = 6 Then

            ' The contact condition and its trailing "and" go right after WHERE so that the fixed
            ' conditions can always follow; for Id_Cliente 42 the tail reads "where
            ' OrdineIntestazione.idcontatto = 42 and not OrdineIntestazione.Dataordine is null and
            ' not Ordinedettaglio.idlistino = 5".
            sql = "Select "
            sql += vbCrLf & "  MIN(OrdineIntestazione.DataOrdine) As Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " OrdineIntestazione INNER JOIN"
            sql += vbCrLf & " Ordinedettaglio ON OrdineIntestazione.Idordine = Ordinedettaglio.Idordine"
            sql += vbCrLf & " where "
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " OrdineIntestazione.idcontatto = " & CStr(Id_Cliente)
                sql += vbCrLf & " and"

            End If
            sql += vbCrLf & " not  OrdineIntestazione.Dataordine is null"
            sql += vbCrLf & " and"
            sql += vbCrLf & " not  Ordinedettaglio.idlistino = 5"

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Only this branch checks EOF before reading the aggregate.
            If Not rrcd0.EOF Then
                If IsNt(rrcd0("DataReport").Value) = False Then
                    Datainizio.Text = CDate(rrcd0("DataReport").Value)
                End If
            End If
            rrcd0.Close()

            ' The end date uses all orders of the contact, without the null-date and idlistino
            ' conditions that the start date applies.
            sql = "Select "
            sql += vbCrLf & " max(OrdineIntestazione.Dataordine) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " OrdineIntestazione INNER JOIN"
            sql += vbCrLf & " Ordinedettaglio ON OrdineIntestazione.Idordine = Ordinedettaglio.Idordine"
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " where "
                sql += vbCrLf & " OrdineIntestazione.idcontatto = " & CStr(Id_Cliente)

            End If


            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datafine.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

        ElseIf Id_Scelta = 5 Then


            ' Both bounds use uninvoiced notes, but the start date also requires positive
            ' quantity, while the end date needs only the missing invoice number.
            sql = "Select "
            sql += vbCrLf & " min(bolleIntestazione.Databolla) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " bolleIntestazione INNER JOIN"
            sql += vbCrLf & " bolleDettaglio ON bolleIntestazione.Idbolla = bolleDettaglio.Idbolla"
            sql += vbCrLf & " where "
            sql += vbCrLf & " (bolleIntestazione.numerofattura is null or bolleIntestazione.numerofattura =0) "
            sql += vbCrLf & " and "
            sql += vbCrLf & " bolleDettaglio.Quantità>0 "
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " bolleIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datainizio.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

            sql = "Select "
            sql += vbCrLf & " max(bolleIntestazione.Databolla) as Datareport"
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " bolleIntestazione INNER JOIN"
            sql += vbCrLf & " bolleDettaglio ON bolleIntestazione.Idbolla = bolleDettaglio.Idbolla"
            sql += vbCrLf & " where "
            sql += vbCrLf & " (bolleIntestazione.numerofattura is null or bolleIntestazione.numerofattura =0) "
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " bolleIntestazione.idcontatto = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datafine.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()
            ''pagamento clienti
        ElseIf Id_Scelta = 21 Then
            ' Uses open client payments, meaning rows whose due and paid amounts differ, joined to
            ' contatti to keep only idtipoanagrafica 1; the end-date query reads clientiincassi
            ' alone, without that join.
            sql = "Select "
            sql += vbCrLf & " min(clientiincassi.DataPagamento) as Datareport"
            sql += vbCrLf & " FROM   clientiincassi"
            sql += vbCrLf & " INNER JOIN contatti on clientiincassi.IDFORNITORE = contatti.idcontatto"
            sql += vbCrLf & " where "
            sql += vbCrLf & " contatti.idtipoanagrafica = 1 "
            sql += vbCrLf & " " & " AND     (ImportoPagamento - ImportoPagato <> 0) "
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " clientiincassi.idfornitore = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datainizio.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

            sql = "Select "
            sql += vbCrLf & " max(clientiincassi.DataPagamento) as Datareport"
            sql += vbCrLf & " FROM  clientiincassi "
            sql += vbCrLf & " where "
            sql += vbCrLf & " not (importopagamento-importopagato )=0 "
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " clientiincassi.idfornitore = " & CStr(Id_Cliente)
            End If

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datafine.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()
        ElseIf Id_Scelta = 22 Then
            ' Works like the client case but reads fornitoripagamentI and keeps contacts with
            ' idtipoanagrafica above 1.
            sql = "Select "
            sql += vbCrLf & " min(fornitoripagamentI.DataPagamento) as Datareport"
            sql += vbCrLf & " FROM   fornitoripagamentI"
            sql += vbCrLf & " INNER JOIN contatti on fornitoripagamentI.IDFORNITORE = contatti.idcontatto"
            sql += vbCrLf & " where "
            sql += vbCrLf & " contatti.idtipoanagrafica > 1 "
            sql += vbCrLf & " " & " AND     (ImportoPagamento - ImportoPagato <> 0) "
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " fornitoripagamentI.idfornitore = " & CStr(Id_Cliente)
            End If
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datainizio.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()

            sql = "Select "
            sql += vbCrLf & " max(fornitoripagamentI.DataPagamento) as Datareport"
            sql += vbCrLf & " FROM  fornitoripagamentI "
            sql += vbCrLf & " where "
            sql += vbCrLf & " not (importopagamento-importopagato )=0 "
            If IsNt(Id_Cliente) = False And Id_Cliente <> 999999999 Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " fornitoripagamentI.idfornitore = " & CStr(Id_Cliente)
            End If

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If IsNt(rrcd0("DataReport").Value) = False Then
                Datafine.Text = CDate(rrcd0("DataReport").Value)
            End If

            rrcd0.Close()
        End If

        ' Selects the start date text, whether or not a query changed it, so that typing replaces
        ' it.
        With Datainizio
            .Select(0, VB.Len(.Text))

        End With

    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If Not (IsNt(Datainizio.Text)) Then
                Val_Data = Datainizio.Text
                Formatta_data(Val_Data, valida)

                If valida = False Then
                    Datainizio.SelectionStart = 0
                    Datainizio.SelectionLength = Len(Datainizio.Text)
                    Datainizio.Focus()
                    GoTo EventExitSub
                End If

                Datainizio.Text = Val_Data
                Datainizio.Text = Val_Data
                DateContab(0) = CDate(Datainizio.Text)
                Datafine.Focus()
            End If
        End If


EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Loading resets the contact, fills in empty mnemo fields and chooses the combo query from
    ''' Id_Scelta before loading the list.
    ''' </summary>
    Private Sub Scegli_Fatture_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormScegli_Fatture()
        ' Starts with no contact chosen; the Enter handler of Datainizio reads this value if it
        ' runs before any selection is committed.
        Id_Cliente = 0
        ' Builds a per-company path in the temporary folder; for example, NomeFolderTemp "C:\Temp"
        ' and Nome_Azienda "X" give "C:\Temp\FattureAssociazioneX.mdb".
        Percorso_Fatture = NomeFolderTemp & "\FattureAssociazione" & Nome_Azienda & ".mdb"
        On Error Resume Next
        On Error Resume Next
        ' Contacts with no mnemo get the first 35 characters of nomesocietà, since most combo
        ' queries below display mnemo.
        EseguiSqlComm("update contatti set mnemo=Left(nomesocietà,35) where mnemo is null")
        ' Codes 1 and 3 list the contacts that have uninvoiced delivery notes with positive
        ' quantity, leaving out lines with idlistino 5; GROUP BY gives one row per contact, sorted
        ' by mnemo.
        If Id_Scelta = 1 Or Id_Scelta = 3 Then
            sql = "Select "
            sql += vbCrLf & " bolleIntestazione.IdContatto, "
            sql += vbCrLf & " contatti.mnemo "
            sql += vbCrLf & " FROM   "
            sql += vbCrLf & " bolleIntestazione INNER JOIN"
            sql += vbCrLf & " bolleDettaglio ON bolleIntestazione.Idbolla = bolleDettaglio.Idbolla"
            sql += vbCrLf & " INNER JOIN contatti on bolleIntestazione.idcontatto = contatti.idcontatto"
            sql += vbCrLf & " where "
            sql += vbCrLf & " (bolleIntestazione.numerofattura is null or bolleIntestazione.numerofattura =0) "
            sql += vbCrLf & " and "
            sql += vbCrLf & " bolleDettaglio.Quantità>0 "
            sql += vbCrLf & " and "
            sql += vbCrLf & " not bolleDettaglio.idlistino = 5 "
            sql += vbCrLf & " GROUP BY"
            sql += vbCrLf & " bolleIntestazione.IdContatto, "
            sql += vbCrLf & " contatti.mnemo "
            sql += vbCrLf & " ORDER BY "
            sql += vbCrLf & " contatti.mnemo "
        Else

            ' Code 14 lists every contact that has an offer.
            If Id_Scelta = 14 Then
                'caricamento combo
                sql = "Select "
                sql += vbCrLf & " OffertaIntestazione.IdContatto, "
                sql += vbCrLf & " contatti.mnemo "
                sql += vbCrLf & " FROM   "
                sql += vbCrLf & " OffertaIntestazione "
                sql += vbCrLf & " INNER JOIN contatti on OffertaIntestazione.idcontatto = contatti.idcontatto"
                sql += vbCrLf & " GROUP BY"
                sql += vbCrLf & " OffertaIntestazione.IdContatto, "
                sql += vbCrLf & " contatti.mnemo "
                sql += vbCrLf & " ORDER BY "
                sql += vbCrLf & " contatti.mnemo "
            Else

                ' Codes 21 and 31 build the same list: contacts with idtipoanagrafica 1 that have
                ' rows in partitadoppia.
                If Id_Scelta = 21 Then
                    sql = "Select "
                    sql += vbCrLf & " partitadoppia.Idcontatto, "
                    sql += vbCrLf & " contatti.mnemo "
                    sql += vbCrLf & " FROM   "
                    sql += vbCrLf & " partitadoppia "
                    sql += vbCrLf & " INNER JOIN contatti on partitadoppia.idcontatto = contatti.idcontatto"
                    sql += vbCrLf & " where "
                    sql += vbCrLf & " contatti.idtipoanagrafica = 1 "

                    sql += vbCrLf & " GROUP BY"
                    sql += vbCrLf & " partitadoppia.IdContatto, "
                    sql += vbCrLf & " contatti.mnemo "
                    sql += vbCrLf & " ORDER BY "
                    sql += vbCrLf & " contatti.mnemo "
                Else

                    If Id_Scelta = 31 Then
                        sql = "Select "
                        sql += vbCrLf & " partitadoppia.Idcontatto, "
                        sql += vbCrLf & " contatti.mnemo "
                        sql += vbCrLf & " FROM   "
                        sql += vbCrLf & " partitadoppia "
                        sql += vbCrLf & " INNER JOIN contatti on partitadoppia.idcontatto = contatti.idcontatto"
                        sql += vbCrLf & " where "
                        sql += vbCrLf & " contatti.idtipoanagrafica = 1 "

                        sql += vbCrLf & " GROUP BY"
                        sql += vbCrLf & " partitadoppia.IdContatto, "
                        sql += vbCrLf & " contatti.mnemo "
                        sql += vbCrLf & " ORDER BY "
                        sql += vbCrLf & " contatti.mnemo "
                    Else

                        ' Suppliers (idtipoanagrafica above 1) are shown by nomesocietà, aliased
                        ' as mnemo so that CaricaCB can use the same display column in every case.
                        If Id_Scelta = 22 Then
                            sql = "Select "
                            sql += vbCrLf & " partitadoppia.Idcontatto, "
                            sql += vbCrLf & " contatti.nomesocietà as mnemo"
                            sql += vbCrLf & " FROM   "
                            sql += vbCrLf & " partitadoppia "
                            sql += vbCrLf & " INNER JOIN contatti on partitadoppia.idcontatto = contatti.idcontatto"
                            sql += vbCrLf & " where "
                            sql += vbCrLf & " contatti.idtipoanagrafica > 1 "

                            sql += vbCrLf & " GROUP BY"
                            sql += vbCrLf & " partitadoppia.IdContatto, "
                            sql += vbCrLf & " contatti.nomesocietà "
                            sql += vbCrLf & " ORDER BY "
                            sql += vbCrLf & " contatti.nomesocietà "


                        Else
                            'caricamento combo
                            sql = "Select "
                            ' Any other code, including 2, 4, 5 and 6, lists the contacts with
                            ' order lines still open, leaving out idlistino 5.
                            sql += vbCrLf & " OrdineIntestazione.IdContatto, "
                            sql += vbCrLf & " contatti.mnemo "
                            sql += vbCrLf & " FROM   "
                            sql += vbCrLf & " OrdineIntestazione INNER JOIN"
                            sql += vbCrLf & " ordineDettaglio ON ordineIntestazione.idordine = ordineDettaglio.idordine"
                            sql += vbCrLf & " INNER JOIN contatti on ordineIntestazione.idcontatto = contatti.idcontatto"
                            sql += vbCrLf & " where "
                            sql += vbCrLf & " ("
                            sql += vbCrLf & " ordineDettaglio.Quantità>0 "
                            sql += vbCrLf & " or ordineDettaglio.QuantitàOrdinata> ordineDettaglio.Quantitàconsegnata"
                            sql += vbCrLf & " )"
                            sql += vbCrLf & " and "
                            sql += vbCrLf & " not ordineDettaglio.idlistino = 5 "
                            sql += vbCrLf & " GROUP BY"
                            sql += vbCrLf & " ordineIntestazione.IdContatto, "
                            sql += vbCrLf & " contatti.mnemo "
                            sql += vbCrLf & " ORDER BY "
                            sql += vbCrLf & " contatti.mnemo "

                        End If
                    End If
                End If
            End If


        End If
        ' Only a failure while loading the combo is shown to the user; the jump target displays
        ' the error text and ends the handler.
        On Error GoTo CaricaCBError
        CaricaCB(DCContatti, sql, "mnemo", "idcontatto")

        On Error Resume Next
        ' Shows the name for Id_Cliente, which is 0 at this point; errors from this lookup are
        ' ignored.
        DCContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Cliente)

        On Error Resume Next
        DCContatti.Focus()
        Exit Sub
CaricaCBError:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Restores the cursor and calls Back_Form whenever the form closes, whether through Command4
    ''' or otherwise; errors are ignored.
    ''' </summary>
    Private Sub Scegli_Fatture_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Back_Form()

    End Sub

    ''' <summary>
    ''' Sets the four captions from Id_LinguaClient; the codes EN, ES, PO and FR have their own
    ''' texts, and any other value falls back to Italian.
    ''' </summary>
    Private Sub TraduciFormScegli_Fatture()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                'English (Default)
                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"

                Label1.Text = "Company Name"
                Label21.Text = "Select Date"
            Case "ES"
                'Spanish
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "Del"

                Label1.Text = "Nombre De La Empresa"
                Label21.Text = "Seleccionar fecha"
            Case "PO"
                'Portoguese
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"

                Label1.Text = "Nome Da Empresa"
                Label21.Text = "Datas escolhidas"
            Case "FR"
                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"

                Label1.Text = "Nom de l'entreprise"
                Label21.Text = "Choix Dates"
            Case Else
                'Italiano (Default)

                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"

                Label1.Text = "Nome Società"
                Label21.Text = "Scelta date"
        End Select

    End Sub
End Class
