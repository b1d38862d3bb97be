' Shows the current project's ledger movements from the table named in NomeContabilità, either row
' by row or summed in one of three groupings. The rows can be filtered by sede, administrative
' sede, account, currency, amount and text. Ridimensiona is the single reload point: it hides all
' four grids, then refills only the one chosen by Check3, Check4, Check5 or none of them, and each
' loader ends by calling Calcola_totali and restoring the saved scroll position. The filter ids
' C_Sede, C_SedeAmm, C_Conto and C_Valuta are shared state: the combo handlers set them and every
' query builder reads them. Grid events flag, delete or open registrations, then call Ridimensiona
' again.
Option Explicit On
Option Strict Off
Imports ADODB
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Friend Class MovimentiSAL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Balance fields filled by Calcola_totali. Only Saldo_euro and Saldo_locale reach the form,
    ''' through s_euro and s_locale.
    ''' </summary>
    Dim Saldo_euro As Double
    Dim Ricevuto_euro As Double
    Dim Pagato_euro As Double
    Dim StringaCs As String
    Dim StringaExportDataGrid1 As String
    Dim StringaCs2 As String
    Dim StringaExportDataGrid2 As String
    Dim StringaCs3 As String
    Dim StringaExportDataGrid3 As String
    Dim StringaCs4 As String
    Dim StringaExportDataGrid4 As String

    ''' <summary>
    ''' One SqlCommand per grid: Command feeds DataGrid1, and Command02 to Command04 feed DataGrid2
    ''' to DataGrid4. Each loader replaces its command with a new one from cs before running it.
    ''' </summary>
    Dim Command As New SqlCommand
    Dim Command02 As New SqlCommand
    Dim Command03 As New SqlCommand
    Dim Command04 As New SqlCommand

    ''' <summary>
    ''' Scroll position and current row of the grid at the last click or key press, used to bring
    ''' the view back after a reload.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double

    ''' <summary>
    ''' Active filter ids. Each query builder adds a clause for one of them only when IsNt reports
    ''' it as set, and the Delete key handlers put them back to 0.
    ''' </summary>
    Dim C_Sede As Double
    Dim C_Valuta As Double
    Dim Pagato_locale As Double
    Dim Ricevuto_locale As Double
    Dim Saldo_locale As Double
    Dim C_Conto As Double
    Dim C_SedeAmm As Double
    Dim Val_Data As String
    Dim DataComodo As Date
    Dim largoInizio As Double
    Dim largo As Double
    Dim AltoInizio As Double
    Dim Alto As Double
    ''' <summary>
    ''' Amount filter in hundredths, kept as an Integer, used by the grouped queries.
    ''' </summary>
    Dim Valore As Integer
    Dim PosL As Integer
    Dim PosL1 As Integer
    ''' <summary>
    ''' Row counter for the flag-all and unflag-all loops, and the index of the row chosen for
    ''' deletion.
    ''' </summary>
    Dim C_Rig As Integer
    Dim ImportoDare As Decimal
    Dim ImportoAvere As Decimal

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Fills DCBItem with accounts in one of four modes picked by the option buttons, then puts the
    ''' name of the account in C_Conto back into the text. Option10 and Option11 list the project's
    ''' own accounts, sorted by report code or by name. Option12 and the default list accounts that
    ''' have ledger rows, grouped so each appears once.
    ''' </summary>
    Private Sub CaricaConti()

        If Option12.Checked = True Then


            sql = "SELECT  " _
                & vbCrLf & "Conti.Idconto, " _
                & vbCrLf & "NomeConto + ' ' + ContoReport as NomeConto " _
                & vbCrLf & "From conti " _
                & vbCrLf & "inner join " & NomeContabilità & " P on P.idconto = conti.idconto "

            ' With a project set, an account is kept if a ledger row belongs to the project or the
            ' account itself does. Without one, the join alone decides, so every account with
            ' ledger rows is listed.
            If Not IsNt(Id_Progetto) Then
                sql = sql _
                    & vbCrLf & "where " _
                    & vbCrLf & "(P.idprogettorendiconto = " & Id_Progetto & ") " _
                    & vbCrLf & "or " _
                    & vbCrLf & "(conti.idprogetto =  " & Id_Progetto & ") "
            End If

            sql = sql _
                & vbCrLf & "GROUP BY " _
                & vbCrLf & "Conti.Idconto, " _
                & vbCrLf & "NomeConto + ' ' + ContoReport " _
                & vbCrLf & "ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option10.Checked = True Then

            sql = "SELECT  " _
            & vbCrLf & "Idconto, " _
            & vbCrLf & "ContoReport + ' ' + NomeConto as NomeConto " _
            & vbCrLf & "From conti " _
            & vbCrLf & "where " _
            & vbCrLf & "idprogetto =  "
            ' With no project set, the fixed project id written here is used instead, so the WHERE
            ' clause is still complete.
            If IsNt(Id_Progetto) Then
                sql = sql _
                    & vbCrLf & "10000001"
            Else
                sql = sql _
                    & vbCrLf & CStr(Trim(Id_Progetto))
            End If

            sql = sql _
                    & vbCrLf & "ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option11.Checked = True Then
            sql = "SELECT  " _
                & vbCrLf & "Idconto, " _
                & vbCrLf & "NomeConto + ' ' + ContoReport as NomeConto " _
                & vbCrLf & "From conti " _
                & vbCrLf & "where " _
                & vbCrLf & "idprogetto =  "
            If IsNt(Id_Progetto) Then
                sql = sql _
                    & vbCrLf & "10000001"
            Else
                sql = sql _
                    & vbCrLf & CStr(Trim(Id_Progetto))
            End If

            sql = sql _
                    & vbCrLf & "ORDER BY NomeConto + ' ' + ContoReport"
        Else

            ' The default mode always filters on the ledger row's project. The account's own
            ' project is added as an alternative only when a project is set.
            sql = "SELECT  " _
               & vbCrLf & "Conti.Idconto, " _
               & vbCrLf & "NomeConto + ' ' + ContoReport as NomeConto " _
               & vbCrLf & "From conti " _
               & vbCrLf & "inner join " & NomeContabilità & " P on P.idconto = conti.idconto " _
               & vbCrLf & "where " _
               & vbCrLf & "(P.idprogettorendiconto = " & Id_Progetto & ") "

            If Not IsNt(Id_Progetto) Then
                sql = sql _
                    & vbCrLf & "or " _
                    & vbCrLf & "(conti.idprogetto =  " & Id_Progetto & ") "
            End If

            sql = sql _
                & vbCrLf & "GROUP BY " _
                & vbCrLf & "Conti.Idconto, " _
                & vbCrLf & "NomeConto + ' ' + ContoReport " _
                & vbCrLf & "ORDER BY NomeConto + ' ' + ContoReport"

        End If


        ' CaricaCB binds the list with NomeConto shown and idConto as the value;
        ' DCBItem_SelectionChangeCommitted later reads that value into C_Conto.
        CaricaCB(DCBItem, sql, "NomeConto", "idConto")

        ' Errors from the name lookup below are ignored, so a failing lookup does not stop the
        ' list from being shown.
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

    End Sub

    ''' <summary>
    ''' Fills DataSedeAmm with the administrative sedi used by the current project's ledger rows,
    ''' each city once, and shows the city of C_SedeAmm.
    ''' </summary>
    Private Sub CaricaSedeAmm()

        sql = "SELECT  " _
            & vbCrLf & "eee.Idsede, " _
            & vbCrLf & "città " _
            & vbCrLf & "FROM " & NomeContabilità & "  AS P" _
            & vbCrLf & "inner JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "

        If Not IsNt(Id_Progetto) Then
            ' The query built so far has no WHERE, so this branch adds one and jumps past the
            ' 'and'. The 'and' path would be taken only if a WHERE were already in the text.
            If InStr(1, sql, "WHERE") Then
            Else
                sql = sql & vbCrLf & "WHERE "
                GoTo L0
            End If
            sql = sql & vbCrLf & "and "
L0:
            sql = sql & vbCrLf & " p.idprogettorendiconto=" & Id_Progetto

        End If
        sql = sql _
            & vbCrLf & "group by  " _
            & vbCrLf & "eee.Idsede, " _
            & vbCrLf & "città " _
            & vbCrLf & "ORDER BY città"

        CaricaCB(DataSedeAmm, sql, "Città", "idsede")

        On Error Resume Next
        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

    End Sub

    ''' <summary>
    ''' Fills DataCombo2 with the registration sedi used by the project's ledger rows. It also
    ''' clears C_SedeAmm, so a fresh sede list starts without an administrative-sede filter.
    ''' </summary>
    Private Sub CaricaSede()

        C_SedeAmm = 0
        sql = "SELECT  " _
       & vbCrLf & "eee.Idsede, " _
       & vbCrLf & "città " _
       & vbCrLf & "FROM " & NomeContabilità & "  AS P" _
            & vbCrLf & "inner JOIN ElencoSedi AS EEE ON P.IdSede = EEE.IdSede "

        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & "Where p.idprogettorendiconto=" & Id_Progetto
        End If
        sql = sql _
            & vbCrLf & "group by  " _
            & vbCrLf & "eee.Idsede, " _
            & vbCrLf & " città " _
            & vbCrLf & "ORDER BY città"

        CaricaCB(DataCombo2, sql, "Città", "idsede")

        On Error Resume Next
        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

    End Sub

    ''' <summary>
    ''' The three grouping boxes act as a choice of one: ticking one clears the other two. Every
    ''' click, ticking or clearing, reloads through Ridimensiona, which falls back to the detail
    ''' grid when no box is ticked.
    ''' </summary>
    Private Sub Check3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.Click
        If Check3.CheckState = 1 Then

            Check4.CheckState = 0
            Check5.CheckState = 0

        End If

        Ridimensiona()

    End Sub

    Private Sub Check4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check4.Click
        If Check4.CheckState = 1 Then

            Check3.CheckState = 0
            Check5.CheckState = 0

        End If

        Ridimensiona()

    End Sub

    Private Sub Check5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check5.Click
        If Check5.CheckState = 1 Then

            Check3.CheckState = 0
            Check4.CheckState = 0

        End If

        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Passes the current row's transaction number and sede to the Sm_Conti form through the shared
    ''' N_transizione and Sede_Passaggio, then hides this form instead of closing it.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        N_transizione = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value)
        Sede_Passaggio = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Only a row with a transaction number opens the other form.
        If IsNt(N_transizione) Then
        Else
            LoadForm("Sm_Conti", True)
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Clears the shared account id before closing. Closing runs MovimentiSAL_FormClosed, which
    ''' calls Back_Form.
    ''' </summary>
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click

        Id_conto = 0

        Me.Close()

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        Ridimensiona()
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        EsportaInExcel()

    End Sub

    ''' <summary>
    ''' Takes the chosen id as the registration-sede filter, reloads the administrative-sede list
    ''' and moves focus there. The grid itself is reloaded only at the next Ridimensiona.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Sede = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        CaricaSedeAmm()
        DataSedeAmm.Focus()

    End Sub

    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces it instead of adding to it.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter reloads the administrative-sede list only when a positive sede id is set.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Sede) And IsNumeric(C_Sede) Then
                If C_Sede > 0 Then
                    CaricaSedeAmm()
                End If
            End If
        End If
    End Sub

    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        ' Delete without Shift clears the filter. Shift is a Boolean here, so Shift And 1 gives 1
        ' when Shift is held (True is -1) and 0 when it is not.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And (eventArgs.Shift And 1) = 0 Then
            C_Sede = 0
        End If
    End Sub

    ''' <summary>
    ''' Opens a registration for correction from the detail grid only. In any grouped view the rows
    ''' are sums, so the double-click does nothing.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            Exit Sub
        End If
        If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
            Exit Sub
        End If
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Exit Sub
        End If

        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        N_transizione = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value)
        Sede_Passaggio = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value)

        ' Only rows without a VAT section value are opened here; the others are left alone.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SezIva").Value) = True Then
            ' Close_rrcd runs before Correggi_Contabilità, which works on the transaction number
            ' and sede stored just above. If that call sets Errore, this form stays shown.
            Close_rrcd()
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Errore = False
            Correggi_Contabilità()

            Me.Cursor = System.Windows.Forms.Cursors.Default

            If Errore Then
                Exit Sub
            End If

            Me.Hide()

        End If

    End Sub

    ''' <summary>
    ''' Keyboard commands on the detail grid. The scroll position and current row are saved first,
    ''' so the reload at the end of each command can return to them.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then

            Exit Sub
        End If


        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        Else

            On Error Resume Next
            If IsNt(DataGrid1.Rows.Count) Then

                Exit Sub
            End If

            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index

            ' In VB, = binds tighter than And and Or, and And binds before Or. So this reads (Ctrl
            ' and [) or F3, and F3 shows the help without Ctrl.
            If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then

                MsgBox(S_Info_DblClick() _
                & vbCrLf & S_InfoCtrlA_Checked() _
                & vbCrLf & S_InfoCtrlB_UnChecked() _
                & vbCrLf & S_InfoCtrlE_All() _
                & vbCrLf & S_InfoCtrlD_Delete() _
                & vbCrLf)
            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.P Then
                ' Ctrl+P prints the cover of the current row's registration, passed through the
                ' same shared fields used to open it.
                N_transizione = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value)
                Sede_Passaggio = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value)
                StampaCover()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.Z Then

                ' Ctrl+Z flags every row in the grid, with one UPDATE per row on the id in the
                ' first, hidden column. Rows hidden by the header auto-filter are not in Rows, so
                ' they keep their flag.
                If MsgBox(S_Ask_FlagAll _
                   , MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then

                    Exit Sub
                End If
                On Error Resume Next
                C_Rig = 0
                While C_Rig <> DataGrid1.Rows.Count
                    sql = "update " & NomeContabilità & " set Spunta=1 WHERE  idtransazione=" & DataGrid1.Rows(C_Rig).Cells(0).Value
                    EseguiSqlComm(sql)
                    C_Rig += 1
                End While
                Ridimensiona()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                ' Ctrl+X runs the same loop, setting the flag back to 0.
                If MsgBox(S_Ask_UnFlagtAll _
                      , MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then

                    Exit Sub
                End If

                On Error Resume Next
                C_Rig = 0
                While C_Rig <> DataGrid1.Rows.Count

                    sql = "update " & NomeContabilità & " set spunta=0 WHERE  idtransazione=" & DataGrid1.Rows(C_Rig).Cells(0).Value
                    EseguiSqlComm(sql)

                    C_Rig += 1
                End While
                Ridimensiona()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.A Then
                ' Ctrl+A sets the shared Spuntati value to 1, and Ctrl+B and Ctrl+E set it to 0.
                ' Each is followed by a reload.
                Spuntati = 1
                Ridimensiona()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.B Then
                Spuntati = 0
                Ridimensiona()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.E Then
                Spuntati = 0
                Ridimensiona()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.D Then

                ' Ctrl+D deletes the registration of the current row, identified by transaction
                ' number and sede together. It needs delete permission in AB_Cancella, both ids
                ' present, no VAT section and dates accepted by ControllaDate, then a
                ' confirmation.
                C_Rig = DataGrid1.CurrentRow.Index

                If Not AB_Cancella Then

                    MsgBox(S_NonAutorizzato())
                    Exit Sub
                End If

                If Not IsNt(DataGrid1.Rows(C_Rig).Cells("numerotransazione").Value) And Not IsNt(DataGrid1.Rows(C_Rig).Cells("idsede").Value) Then

                    If Not AB_Cancella Then

                        MsgBox(S_NonAutorizzato())
                        Exit Sub
                    End If

                    TblInput = "select datatransazione,DataReport,idprogettorendiconto,seziva from " & NomeContabilità
                    TblInput = TblInput & " WHERE NumeroTransazione = " & DataGrid1.Rows(C_Rig).Cells("numerotransazione").Value
                    TblInput = TblInput & " and idsede = " & DataGrid1.Rows(C_Rig).Cells("idsede").Value
                    ' Only the first row found is checked. A failed VAT or date check closes rrcd0
                    ' before leaving, so the recordset can be opened again later.
                    rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rrcd0.EOF = False Then
                        If Not IsNt(rrcd0.Fields("SezIva").Value) Then
                            MsgBox(S_NotDelVat(), MsgBoxStyle.Critical)
                            rrcd0.Close()
                            Exit Sub
                        End If
                        Dim DataReg As Date = rrcd0.Fields("dataTransazione").Value
                        Dim DataRep As Date = rrcd0.Fields("DataReport").Value
                        Dim IdProgetto As Double = rrcd0.Fields("idprogettorendiconto").Value

                        ' ControllaDate judges, from the registration and report dates, the
                        ' project and the sede, whether the registration may still be changed; a
                        ' false result stops the delete.
                        Dim DataEsercizio As Boolean = ControllaDate(DataReg, DataRep, IdProgetto, DataGrid1.Rows(C_Rig).Cells("idsede").Value)

                        If DataEsercizio = False Then
                            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                            rrcd0.Close()
                            Exit Sub
                        End If

                    End If
                    rrcd0.Close()
                    On Error Resume Next

                    If MsgBox(S_Delete(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then

                        Close_rrcd()

                        Exit Sub
                    End If

                    On Error Resume Next


                    ' The two ids are read again from the grid as numbers for CancellaPn. The grid
                    ' is reloaded afterwards so the deleted lines disappear.
                    Dim N_Tx As Double = DataGrid1.Rows(C_Rig).Cells("numerotransazione").Value
                    Dim Sede As Double = DataGrid1.Rows(C_Rig).Cells("idsede").Value
                    CancellaPn(N_Tx, Sede)

                    Ridimensiona()

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' A click in the Spunta column writes that row's flag to the database at once, then reloads
    ''' the grid.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        Dim Sa As String
        On Error Resume Next

        If DataGrid1 Is Nothing Then

            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then

            Exit Sub
        End If

        Sa = DataGrid1.Columns(e.ColumnIndex).Name

        Select Case LCase(Sa)
            Case "spunta"

                ' ControllaCheckCell gives the value to store for the clicked check cell.
                Dim Spunta As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)

                ' Rows with a negative or missing transaction number are never flagged.
                If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value < 0 _
                Or IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then

                Else

                    PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                    PosDgv1 = DataGrid1.CurrentRow.Index
                    ' The row is found by idtransazione, so only that ledger line changes, not the
                    ' other lines of the same registration.
                    sql = "update " & NomeContabilità & " set Spunta=" & Spunta _
                    & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                    EseguiSqlComm(sql)

                    Ridimensiona()
                End If

        End Select
    End Sub

    Private Sub DataSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataSedeAmm.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And (eventArgs.Shift And 1) = 0 Then
            C_SedeAmm = 0
        End If
    End Sub


    ''' <summary>
    ''' Stores the chosen account id as the filter and moves focus to Command2. Clicking Command2
    ''' reloads the grid, so the filter takes effect only then.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

        If Not IsNt(C_Conto) Then Command2.Focus()
    End Sub

    ''' <summary>
    ''' The account list is rebuilt on every entry, so a changed option button or project shows up.
    ''' A missing C_Conto becomes 0 before the name lookup.
    ''' </summary>
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter

        If IsNt(C_Conto) Then
            C_Conto = 0
        End If
        CaricaConti()

        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        With DCBItem
            DCBItem.Select(0, Len(DCBItem.Text))
        End With

    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Conto) Then Command2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Delete clears the account filter whether or not Shift is held, unlike the sede and currency
    ''' boxes.
    ''' </summary>
    Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Conto = 0
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen currency id. Like the other filters, it is used at the next reload.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
    End Sub

    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        With DCValute
            DCValute.Select(0, Len(DCValute.Text))
        End With

    End Sub

    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(e.KeyChar) = 13 Then
        End If
    End Sub

    Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp

        If (eventArgs.Shift And 1) = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Valuta = 0
        End If
    End Sub

    ''' <summary>
    ''' Enter in the amount box rewrites it with two decimals, or as zero with two decimals when it
    ''' is not a number, after ControllaVirgola has been given the text.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AvereRendiconto.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNumeric(AvereRendiconto.Text) Then
                ControllaVirgola(AvereRendiconto.Text)
                AvereRendiconto.Text = FormatNumber(AvereRendiconto.Text, 2)
            Else
                AvereRendiconto.Text = FormatNumber(0, 2)
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets up the form in order: label texts for the language, the default ledger table name, the
    ''' sede lists, cleared filters, the currency list, then the first load of the grid.
    ''' </summary>
    Private Sub MovimentiSAL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormMovimentiSAL()

        ' Every query uses NomeContabilità as its table name, so it must be set before any list or
        ' grid is loaded.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        CaricaSede()
        CaricaSedeAmm()
        ' The sede and currency filters are cleared after the lists are loaded, so the first grid
        ' load is not narrowed by them.
        C_SedeAmm = 0
        C_Sede = 0
        C_Valuta = 0

        ' The starting width is taken only when it is not already set.
        If IsNt(largoInizio) Then
            largoInizio = Me.Width
        End If

        AltoInizio = Me.Height

        C_Valuta = 0
        ' The currency list holds only currencies that occur in the project's ledger rows. The
        ' left join keeps ledger currency ids that have no Valute row, and these show an empty
        ' name.
        sql = " SELECT  " & NomeContabilità & ".IdValuta, "
        sql = sql & vbCrLf & "valute.Descrizione"
        sql = sql & vbCrLf & "FROM " & NomeContabilità & " left JOIN"
        sql = sql & vbCrLf & "valute ON valute.Id = " & NomeContabilità & ".IdValuta"
        sql = sql & vbCrLf & "WHERE idprogettorendiconto=" & Id_Progetto
        sql = sql & vbCrLf & "GROUP BY " & NomeContabilità & ".IdValuta, "
        sql = sql & vbCrLf & "valute.Descrizione"
        sql = sql & vbCrLf & "ORDER BY "
        sql = sql & vbCrLf & "valute.Descrizione"

        CaricaCB(DCValute, sql, "Descrizione", "IdValuta")

        On Error Resume Next

        ' Spuntati starts at 0 each time the form loads.
        Spuntati = 0

        On Error Resume Next

        Ridimensiona()

        Me.Cursor = System.Windows.Forms.Cursors.Default

        DataGrid1.Focus()

    End Sub
    ''' <summary>
    ''' All four grids get the same size, 28 pixels narrower and 200 shorter than the form, so
    ''' whichever grid is visible fills the same area.
    ''' </summary>
    Private Sub MovimentiSAL_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        largo = DataGrid1.Width - largoInizio
        Alto = Me.Height
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        DataGrid1.Width = Me.Width - 28
        DataGrid1.Height = Me.Height - 200
        DataGrid2.Width = Me.Width - 28
        DataGrid2.Height = Me.Height - 200
        DataGrid3.Width = Me.Width - 28
        DataGrid3.Height = Me.Height - 200
        DataGrid4.Width = Me.Width - 28
        DataGrid4.Height = Me.Height - 200
    End Sub

    ''' <summary>
    ''' Loads DataGrid4 with sums per project, account, currency, competence sede and administrative
    ''' sede, under the same filters as the detail grid.
    ''' </summary>
    Private Sub RidimensionaGroup()
        On Error Resume Next
        On Error GoTo L0
        sql = "SELECT "
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & " EE.Città,"
        sql = sql & vbCrLf & " EEE.Città,"
        sql = sql & vbCrLf & " CC.contoreport,"
        sql = sql & vbCrLf & " CC.Nomeconto,"
        sql = sql & vbCrLf & " V.Descrizione,"
        ' Valuta sums deposits less withdrawals in the row currency, and Euro sums DareRendiconto
        ' less AvereRendiconto. Tasso divides the currency sum by the EuroDepositi less
        ' EuroPrelievi sum, or gives 1 when that sum is 0. For example, 1500 in currency against
        ' 1000 in euro gives a tasso of 1.5.
        sql = sql & vbCrLf & " Sum(P.ImportoDepositi-P.ImportoPrelievi) as Valuta,"
        sql = sql & vbCrLf & " sum(P.darerendiconto-p.avererendiconto) as Euro,"
        sql = sql & vbCrLf & " case when"
        sql = sql & vbCrLf & " sum( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql = sql & vbCrLf & " 1 else"
        sql = sql & vbCrLf & " sum(P.ImportoDepositi-P.ImportoPrelievi)/ sum( P.EuroDepositi- P.EuroPrelievi)"
        sql = sql & vbCrLf & " end as tasso"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & "  AS P"
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
        sql = sql & vbCrLf & " LEFT JOIN elencosedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN elencosedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & " INNER JOIN  conti CC ON P.IDConto = CC.IdConto"
        ' The filter clauses below all start with 'and', so they rely on Id_StringaFiltro ending
        ' in a WHERE condition.
        sql = sql & vbCrLf & Id_StringaFiltro

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDsede = " & CStr(C_Sede)
            sql = sql & vbCrLf & ")"

        End If

        If Not IsNt(C_Conto) Then
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDconto = " & CStr(C_Conto)
            sql = sql & vbCrLf & ")"

        End If

        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDsedeamm = " & CStr(C_SedeAmm)
            sql = sql & vbCrLf & ")"

        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDValuta = " & CStr(C_Valuta)
            sql = sql & vbCrLf & ")"
        End If

        If Not IsNt(AvereRendiconto.Text) Then
            ' The amount is compared in hundredths as a whole number: 12.34 gives 1234. A third
            ' decimal is cut off, so 12.345 also gives 1234. It is matched against the euro and
            ' currency deposit and withdrawal columns.
            Valore = Int(CDec(AvereRendiconto.Text + 0) * 100)
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & "  (P.eurodepositi*100 = " & Valore & " or P.europrelievi*100 = " & Valore
            sql = sql & vbCrLf & "  or P.importodepositi*100 = " & Valore & " or P.importoprelievi*100 = " & Valore & ")"

        End If

        If Not IsNt(Text1.Text) Then
            sql = sql & vbCrLf & " and"
            ' Quotes are doubled so the search text stays inside the LIKE literal. The text
            ' matches anywhere in the description or the reference.
            sql = sql & vbCrLf & "  (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
        End If


        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " CC.contoreport,"
        sql = sql & vbCrLf & " CC.Nomeconto,"

        sql = sql & vbCrLf & " V.Descrizione,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve,"

        sql = sql & vbCrLf & " EE.Città,"
        sql = sql & vbCrLf & " EEE.Città"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " Progetti.TitoloBreve,"

        sql = sql & vbCrLf & " CC.contoreport,"
        sql = sql & vbCrLf & " CC.Nomeconto,"

        sql = sql & vbCrLf & " EE.Città,"
        sql = sql & vbCrLf & " EEE.Città,"

        sql = sql & vbCrLf & " V.Descrizione"


        ' A lower-case ' idconto', and any column written with the full table name, are rewritten
        ' to the alias P, because the FROM clause names the table only as P. The FROM itself has
        ' no dot after the name, so it is left untouched.
        sql = Replace(sql, " idconto", " p.idconto")
        sql = Replace(sql, NomeContabilità & ".", " p.")
        Apri_Cs()

        ' A fresh DataTable is loaded from the reader and bound through a BindingSource. The
        ' auto-filter header cells added to each column filter through that BindingSource.
        Elenco4 = New DataTable
        Command04 = cs.CreateCommand
        Command04.CommandText = sql
        StringaExportDataGrid4 = Command04.CommandText
        Elenco4.Clear()
        Elenco4.Load(Command04.ExecuteReader)
        Command04.Dispose()
        DataGrid4.InitializeLifetimeService()

        Dim bindingSource1 As New BindingSource(Elenco4, Nothing)
        DataGrid4.ReadOnly = False
        DataGrid4.DataSource = bindingSource1

        If Not DataGrid4.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid4.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If


        DataGrid4.AutoResizeColumns()
        DataGrid4.AutoResizeRows()
        ' The connection is closed once the table is filled; the grid keeps working on the table
        ' in memory.
        Cs_close(cs, Command04)

        DataGrid4.Refresh()
        DataGrid4.ReadOnly = True
        DataGrid4.Visible = True
        ' Errors are ignored from here on, so if fewer columns come back, the settings for columns
        ' past the end are skipped.
        On Error Resume Next

        For i = 0 To DataGrid4.Columns.Count - 1
            DataGrid4.Columns(i).ReadOnly = True
        Next

        ' Widths and formats go by position, which follows the SELECT: 0 project, 1 and 2 the two
        ' cities, 3 and 4 the account, 5 currency, 6 and 7 the sums, 8 the rate.
        DataGrid4.Columns(0).Width = 350
        DataGrid4.Columns(1).Width = 100
        DataGrid4.Columns(2).Width = 100
        DataGrid4.Columns(3).Width = 120
        DataGrid4.Columns(4).Width = 300
        DataGrid4.Columns(5).Width = 70
        DataGrid4.Columns(6).Width = 120
        DataGrid4.Columns(7).Width = 120
        DataGrid4.Columns(8).Width = 90

        DataGrid4.Columns(1).HeaderText = "Sede Comp."
        DataGrid4.Columns(2).HeaderText = "Sede Amm."


        For i = 6 To 7
            DataGrid4.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid4.Columns(i).Width = 120
            DataGrid4.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid4.Columns(8).DefaultCellStyle.Format = "#,##0.00"
        DataGrid4.Columns(8).Width = 70
        DataGrid4.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        ' Calcola_totali may ask whether to show the balances every time this grid is loaded.
        Calcola_totali()


        On Error Resume Next
        ' The saved scroll position and row are put back and the saved row is selected. An index
        ' past the last row is ignored.
        If IsNt(PosDgv1) = False Then
            DataGrid4.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid4.Rows(DataGrid4.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid4.Rows(0).Selected = False
            DataGrid4.Rows(PosDgv1).Selected = True
        End If

        Exit Sub
L0:
        MsgBox(Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Works like RidimensionaGroup but fills DataGrid3 and leaves out the competence sede, so rows
    ''' are summed per project, account, currency and administrative sede.
    ''' </summary>
    Private Sub RidimensionaGroupS()
        On Error Resume Next
        On Error GoTo L0
        sql = "SELECT "
        sql = sql & vbCrLf & "  Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & "  CC.contoreport,"
        sql = sql & vbCrLf & "  CC.Nomeconto,"
        sql = sql & vbCrLf & "  V.Descrizione,"
        sql = sql & vbCrLf & "  Sum(P.ImportoDepositi-P.ImportoPrelievi) as Valuta,"
        sql = sql & vbCrLf & "  sum(P.darerendiconto-p.avererendiconto) as Euro,"
        sql = sql & vbCrLf & "  case when"
        sql = sql & vbCrLf & "  sum( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql = sql & vbCrLf & "  1 else"
        sql = sql & vbCrLf & "  sum(P.ImportoDepositi-P.ImportoPrelievi)/ sum( P.EuroDepositi- P.EuroPrelievi)"
        sql = sql & vbCrLf & "  end as tasso,"
        sql = sql & vbCrLf & "  EEE.Città"
        sql = sql & vbCrLf & "  FROM " & NomeContabilità & "  AS P"
        sql = sql & vbCrLf & "  LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & "  LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
        sql = sql & vbCrLf & "  INNER JOIN  conti CC ON P.IDConto = CC.IdConto"
        sql = sql & vbCrLf & "  LEFT JOIN elencosedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & Id_StringaFiltro

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and"
            sql = sql & vbCrLf & "  ("
            sql = sql & vbCrLf & "  P.IDsede = " & CStr(C_Sede)
            sql = sql & vbCrLf & " )"

        End If

        If Not IsNt(C_Conto) Then
            sql = sql & vbCrLf & "and"
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & "P.IDconto = " & CStr(C_Conto)
            sql = sql & vbCrLf & ")"

        End If

        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & "  and"
            sql = sql & vbCrLf & "  ("
            sql = sql & vbCrLf & "  P.IDsedeamm = " & CStr(C_SedeAmm)
            sql = sql & vbCrLf & " )"

        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "  and"
            sql = sql & vbCrLf & "  ("
            sql = sql & vbCrLf & "  P.IDValuta = " & CStr(C_Valuta)
            sql = sql & vbCrLf & " )"
        End If

        If Not IsNt(AvereRendiconto.Text) Then
            Valore = Int(CDec(AvereRendiconto.Text + 0) * 100)
            sql = sql & vbCrLf & "  and"
            sql = sql & vbCrLf & "   (P.eurodepositi*100 = " & Valore & " or P.europrelievi*100 = " & Valore
            sql = sql & vbCrLf & "   or P.importodepositi*100 = " & Valore & " or P.importoprelievi*100 = " & Valore & ")"

        End If


        If Not IsNt(Text1.Text) Then
            sql = sql & vbCrLf & "  and"
            sql = sql & vbCrLf & "   (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
        End If


        sql = sql & vbCrLf & "  GROUP BY "
        sql = sql & vbCrLf & "  CC.contoreport,"
        sql = sql & vbCrLf & "  CC.Nomeconto,"

        sql = sql & vbCrLf & "  V.Descrizione,"
        sql = sql & vbCrLf & "  Progetti.TitoloBreve,"

        sql = sql & vbCrLf & "  EEE.Città"
        sql = sql & vbCrLf & "  ORDER BY "
        sql = sql & vbCrLf & "  Progetti.TitoloBreve,"

        sql = sql & vbCrLf & "  CC.contoreport,"
        sql = sql & vbCrLf & "  CC.Nomeconto"

        sql = Replace(sql, " idconto", " p.idconto")
        sql = Replace(sql, NomeContabilità & ".", " p.")

        Apri_Cs()
        Elenco3 = New DataTable
        Command03 = cs.CreateCommand
        Command03.CommandText = sql
        StringaExportDataGrid3 = Command03.CommandText
        Elenco3.Clear()
        Elenco3.Load(Command03.ExecuteReader)
        Command03.Dispose()
        DataGrid3.InitializeLifetimeService()

        Dim bindingSource1 As New BindingSource(Elenco3, Nothing)
        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = bindingSource1

        If Not DataGrid3.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid3.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If


        DataGrid3.RowTemplate.Height = 19
        Cs_close(cs, Command03)

        DataGrid3.Refresh()
        DataGrid3.ReadOnly = True
        DataGrid3.Visible = True
        On Error Resume Next

        For i = 0 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns(i).ReadOnly = True
        Next

        ' Positions follow the SELECT: 0 project, 1 and 2 the account, 3 currency, 4 and 5 the
        ' sums, 6 the rate, 7 the administrative city.
        DataGrid3.Columns(0).Width = 350
        DataGrid3.Columns(1).Width = 120
        DataGrid3.Columns(2).Width = 300
        DataGrid3.Columns(3).Width = 70
        DataGrid3.Columns(4).Width = 120
        DataGrid3.Columns(5).Width = 120
        DataGrid3.Columns(6).Width = 90


        For i = 4 To 5
            DataGrid3.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid3.Columns(i).Width = 120
            DataGrid3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid3.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        DataGrid3.Columns(6).Width = 70
        DataGrid3.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Calcola_totali()
        On Error Resume Next
        If IsNt(PosDgv1) = False Then
            DataGrid3.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid3.Rows(DataGrid3.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid3.Rows(0).Selected = False
            DataGrid3.Rows(PosDgv1).Selected = True
        End If
        Exit Sub
' On an error, the message is shown, the query text is saved by SalvaInTxtComando, and execution
' resumes after the failing statement, so the rest of the layout still runs.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads DataGrid2 with one euro total per project and account, with no currency or sede
    ''' columns. The filters are the same as in the other views.
    ''' </summary>
    Private Sub RidimensionaGroupA()
        On Error Resume Next
        On Error GoTo L0

        sql = "SELECT  TOP 100 PERCENT"
        ' Each piece is added after a new leading line break and the running text, which keeps the
        ' pieces in order. The extra breaks at the start are only whitespace to SQL Server.
        sql = vbCrLf & sql & " Progetti.TitoloBreve as Progetto,"
        sql = vbCrLf & sql & " CC.contoreport,"
        sql = vbCrLf & sql & " CC.Nomeconto,"
        sql = vbCrLf & sql & " sum(P.darerendiconto-p.avererendiconto) as Euro"

        sql = vbCrLf & sql & " FROM " & NomeContabilità & "  AS P"
        sql = vbCrLf & sql & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = vbCrLf & sql & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
        sql = vbCrLf & sql & " INNER JOIN  conti CC ON P.IDConto = CC.IdConto"
        sql = vbCrLf & sql & vbCrLf & Id_StringaFiltro

        If Not IsNt(C_Sede) Then
            sql = vbCrLf & sql & " and"
            sql = vbCrLf & sql & " ("
            sql = vbCrLf & sql & " P.IDsede = " & CStr(C_Sede)
            sql = vbCrLf & sql & ")"
        End If

        If Not IsNt(C_Conto) Then
            sql = vbCrLf & sql & " and"
            sql = vbCrLf & sql & " ("
            sql = vbCrLf & sql & " P.IDconto = " & CStr(C_Conto)
            sql = vbCrLf & sql & ")"
        End If

        If Not IsNt(C_SedeAmm) Then
            sql = vbCrLf & sql & " and"
            sql = vbCrLf & sql & " ("
            sql = vbCrLf & sql & " P.IDsedeamm = " & CStr(C_SedeAmm)
            sql = vbCrLf & sql & ")"
        End If

        If Not IsNt(C_Valuta) Then
            sql = vbCrLf & sql & " and"
            sql = vbCrLf & sql & " ("
            sql = vbCrLf & sql & " P.IDValuta = " & CStr(C_Valuta)
            sql = vbCrLf & sql & ")"
        End If

        If Not IsNt(AvereRendiconto.Text) Then
            Valore = Int(CDec(AvereRendiconto.Text + 0) * 100)
            sql = vbCrLf & sql & " and"
            sql = vbCrLf & sql & "  (P.eurodepositi*100 = " & Valore & " or P.europrelievi*100 = " & Valore
            sql = vbCrLf & sql & "  or P.importodepositi*100 = " & Valore & " or P.importoprelievi*100 = " & Valore & ")"
        End If

        If Not IsNt(Text1.Text) Then
            sql = vbCrLf & sql & " and"
            sql = vbCrLf & sql & "  (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
        End If


        sql = vbCrLf & sql & " GROUP BY "

        sql = vbCrLf & sql & " CC.contoreport,"
        sql = vbCrLf & sql & " CC.Nomeconto,"
        sql = vbCrLf & sql & " Progetti.TitoloBreve"
        sql = vbCrLf & sql & " ORDER BY "
        sql = vbCrLf & sql & " Progetti.TitoloBreve,"
        sql = vbCrLf & sql & " CC.contoreport,"
        sql = vbCrLf & sql & " CC.Nomeconto"
        sql = vbCrLf & Replace(sql, " idconto", " p.idconto")
        sql = vbCrLf & Replace(sql, NomeContabilità & ".", " p.")
        Apri_Cs()

        Elenco2 = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        Elenco2.Clear()
        Elenco2.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()

        Dim bindingSource1 As New BindingSource(Elenco2, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bindingSource1

        If Not DataGrid2.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If


        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)

        DataGrid2.Refresh()
        DataGrid2.ReadOnly = True
        DataGrid2.Visible = True

        On Error Resume Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next


        ' Columns are 0 project, 1 report code, 2 account name and 3 the euro total, which alone
        ' gets the number format.
        DataGrid2.Columns(0).Width = 400
        DataGrid2.Columns(1).Width = 120
        DataGrid2.Columns(2).Width = 350
        DataGrid2.Columns(3).Width = 120
        For i = 3 To 3
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 120
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        Calcola_totali()

        On Error Resume Next
        ' The saved scroll position is put back, but no row is left selected.
        DataGrid2.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid2.Rows(0).Selected = False
        DataGrid2.Rows(PosDgv1).Selected = False
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Central reload, called after every filter change, flag and delete. It hides all four grids,
    ''' hands over to a grouped loader when Check3, Check4 or Check5 is ticked, and otherwise
    ''' rebuilds the detail list in DataGrid1. So only one grid is visible at a time, and
    ''' EsportaInExcel relies on that to pick the grid to export.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next

        If DataGrid1 Is Nothing = False Then
            DataGrid1.Visible = False
        End If
        If DataGrid2 Is Nothing = False Then
            DataGrid2.Visible = False
        End If
        If DataGrid3 Is Nothing = False Then
            DataGrid3.Visible = False
        End If
        If DataGrid4 Is Nothing = False Then
            DataGrid4.Visible = False
        End If
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then

            RidimensionaGroup()
            Exit Sub
        ElseIf Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaGroupS()
            Exit Sub
        ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            RidimensionaGroupA()
            Exit Sub
        Else
            If DataGrid2 Is Nothing = False Then
                DataGrid2.Visible = False
            End If
            On Error GoTo L0
            sql = "SELECT  TOP 100 PERCENT P.IDTransazione,"
            sql = sql & vbCrLf & "P.DataReport,"
            sql = sql & vbCrLf & "P.NumeroTransazione,"
            sql = sql & vbCrLf & "CC.contoreport,"
            sql = sql & vbCrLf & "P.Description,"
            sql = sql & vbCrLf & "P.Ref_Nr,"
            sql = sql & vbCrLf & "P.IdValuta,"
            sql = sql & vbCrLf & "V.Descrizione,"
            sql = sql & vbCrLf & "P.ImportoDepositi,"
            sql = sql & vbCrLf & "P.ImportoPrelievi,"
            sql = sql & vbCrLf & "P.IsoValuta,"
            sql = sql & vbCrLf & "P.DareRendiconto,"
            sql = sql & vbCrLf & "P.AvereRendiconto,"
            sql = sql & vbCrLf & " tassoCambio,"
            sql = sql & vbCrLf & "P.IdProgettorendiconto,"
            sql = sql & vbCrLf & "Progetti.TitoloBreve as Progetto,"
            ' Spunta is cast to bit so the grid shows it as a check box, which
            ' DataGrid1_CellMouseClick handles.
            sql = sql & vbCrLf & "Cast ((P.spunta) as Bit) As Spunta,"
            sql = sql & vbCrLf & "P.IdSede,"
            ' The three city columns share one name and are told apart only by position, which is
            ' why their headers are set by index below.
            sql = sql & vbCrLf & "E.Città,"
            sql = sql & vbCrLf & "EE.Città,"
            sql = sql & vbCrLf & "EEE.Città,"


            sql = sql & vbCrLf & "P.seziva, "
            sql = sql & vbCrLf & "P.DataTransazione"


            sql = sql & vbCrLf & "FROM ((" & NomeContabilità & " AS P"
            sql = sql & vbCrLf & "LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
            sql = sql & vbCrLf & "LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID)"
            sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
            sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
            sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
            sql = sql & vbCrLf & "INNER JOIN  conti CC ON P.IDConto = CC.IdConto"
            sql = sql & vbCrLf & Id_StringaFiltro

            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & "P.IDsede = " & CStr(C_Sede)
                sql = sql & vbCrLf & ")"

            End If

            If Not IsNt(C_Conto) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & "P.IDconto = " & CStr(C_Conto)
                sql = sql & vbCrLf & ")"

            End If

            If Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & "P.IDsedeamm = " & CStr(C_SedeAmm)
                sql = sql & vbCrLf & ")"

            End If

            If Not IsNt(C_Valuta) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & "P.IDValuta = " & CStr(C_Valuta)
                sql = sql & vbCrLf & ")"
            End If

            If Not IsNt(AvereRendiconto.Text) Then
                ' Unlike the grouped views, this filter keeps fractions of a hundredth and
                ' compares against DareRendiconto and AvereRendiconto instead of the euro deposit
                ' and withdrawal columns. For example, 12.34 gives 1234 and matches a row of 12.34
                ' in either column.
                SVal = (AvereRendiconto.Text + 0) * 100
                sql = sql & vbCrLf & " and (P.DareRendiconto *100 = " & SVal & " or P.AvereRendiconto  *100 = " & SVal
                sql = sql & vbCrLf & " or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
            End If

            If Not IsNt(Text1.Text) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & " (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
            End If

            ' Rows come in date order, then by transaction number and sede, so lines with the same
            ' date, number and sede stay next to each other.
            sql = sql & vbCrLf & "ORDER BY p.datatransazione, p.NumeroTransazione, p.idsede"

            On Error GoTo L0
            ' Any column written with the full table name is moved to the alias P. Unlike in the
            ' grouped loaders, ' idconto' is not rewritten here.
            sql = Replace(sql, NomeContabilità & ".", " p.")

            Apri_Cs()

            Elenco = New DataTable
            Command = cs.CreateCommand
            Command.CommandText = sql
            StringaExportDataGrid1 = Command.CommandText
            Elenco.Clear()

            Elenco.Load(Command.ExecuteReader)
            Command.Dispose()
            DataGrid1.InitializeLifetimeService()

            Dim bindingSource1 As New BindingSource(Elenco, Nothing)
            DataGrid1.ReadOnly = False
            DataGrid1.DataSource = bindingSource1

            If Not DataGrid1.DataSource Is Nothing Then
                For Each column As DataGridViewColumn In DataGrid1.Columns
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                    column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                Next column
            End If


            DataGrid1.RowTemplate.Height = 19
            Cs_close(cs, Command)

            DataGrid1.Visible = True
            DataGrid1.ReadOnly = True
            On Error Resume Next
            For i = 0 To DataGrid1.Columns.Count - 1
                DataGrid1.Columns(i).ReadOnly = True
            Next


            ' Positions follow the SELECT. The hidden columns are 0 IDTransazione, 5 Ref_Nr, 6
            ' IdValuta, 14 the project id, 17 IdSede and 21 seziva. The handlers still read
            ' idtransazione, numerotransazione, idsede and SezIva from these hidden cells by name.
            DataGrid1.Columns(0).Visible = False
            DataGrid1.Columns(1).Width = 100
            DataGrid1.Columns(2).Width = 70
            DataGrid1.Columns(4).Width = 250
            DataGrid1.Columns(5).Visible = False
            DataGrid1.Columns(6).Visible = False
            DataGrid1.Columns(7).Width = 50
            DataGrid1.Columns(8).Width = 120
            DataGrid1.Columns(9).Width = 120
            DataGrid1.Columns(10).Width = 80
            DataGrid1.Columns(14).Visible = False
            DataGrid1.Columns(15).Width = 200
            DataGrid1.Columns(16).Width = 70
            DataGrid1.Columns(17).Visible = False
            DataGrid1.Columns(18).Width = 120
            DataGrid1.Columns(19).Width = 120
            DataGrid1.Columns(20).Width = 120
            DataGrid1.Columns(21).Visible = False

            DataGrid1.Columns(8).HeaderText = "Dare in Valuta"
            DataGrid1.Columns(9).HeaderText = "Avere in Valuta"
            DataGrid1.Columns(11).HeaderText = "Dare Rend"
            DataGrid1.Columns(12).HeaderText = "Avere Rend"
            DataGrid1.Columns(13).HeaderText = "Tasso"
            DataGrid1.Columns(18).HeaderText = "Sede Reg."
            DataGrid1.Columns(19).HeaderText = "Sede Comp."
            DataGrid1.Columns(20).HeaderText = "Sede Amm."


            For i = 8 To 9
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGrid1.Columns(i).Width = 120
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next

            For i = 11 To 12
                DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                DataGrid1.Columns(i).Width = 100
                DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next

            DataGrid1.Columns(13).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(13).Width = 90
            DataGrid1.Columns(13).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' The last column is DataTransazione.
            DataGrid1.Columns(DataGrid1.Columns.Count - 1).Width = 100

            Calcola_totali()

            TraduciFormDataGrid_MovimentiSAL()

            On Error Resume Next
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = False

            Exit Sub
' An error before the grid is made visible shows the message and leaves every grid hidden.
L0:
            MsgBox(Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Binds DataGrid1 to a detail query on the PartitaDoppia table, which has euro deposit and
    ''' withdrawal columns and a rate per row, limited to account id 0, and lays out its columns.
    ''' Here the table name is fixed instead of taken from NomeContabilità.
    ''' </summary>
    Private Sub Azzera()
        On Error Resume Next

        On Error GoTo L0
        sql = "SELECT  TOP 100 PERCENT P.IDTransazione,"
        sql = sql & vbCrLf & "P.DataReport,"
        sql = sql & vbCrLf & "P.NumeroTransazione,"
        sql = sql & vbCrLf & "CC.contoreport,"
        sql = sql & vbCrLf & "P.Description,"
        sql = sql & vbCrLf & "P.Ref_Nr,"
        sql = sql & vbCrLf & "P.IdValuta,"
        sql = sql & vbCrLf & "V.Descrizione,"
        sql = sql & vbCrLf & "P.ImportoDepositi,"
        sql = sql & vbCrLf & "P.ImportoPrelievi,"
        sql = sql & vbCrLf & "P.EuroDepositi,"
        sql = sql & vbCrLf & "P.EuroPrelievi,"
        ' Rate per row: currency amount over euro amount, or 1 when the euro amount is 0. For
        ' example, 200 in currency against 100 in euro gives 2.
        sql = sql & vbCrLf & "case when"
        sql = sql & vbCrLf & "( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql = sql & vbCrLf & "1 else"
        sql = sql & vbCrLf & "(P.ImportoDepositi-P.ImportoPrelievi)/( P.EuroDepositi- P.EuroPrelievi)"
        sql = sql & vbCrLf & "end as tasso,"
        sql = sql & vbCrLf & "P.IdProgettorendiconto,"
        sql = sql & vbCrLf & "Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & "Cast ((P.spunta) as Bit) As Spunta,"
        sql = sql & vbCrLf & "P.IdSede,"
        sql = sql & vbCrLf & "E.Città,"
        sql = sql & vbCrLf & "EE.Città,"
        sql = sql & vbCrLf & "EEE.Città,"

        sql = sql & vbCrLf & "P.seziva, "
        sql = sql & vbCrLf & "P.DataTransazione"


        sql = sql & vbCrLf & "FROM ((PartitaDoppia AS P"
        sql = sql & vbCrLf & "LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
        sql = sql & vbCrLf & "LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID)"
        sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & "LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & "INNER JOIN  conti CC ON P.IDConto = CC.IdConto"
        PosL = Len(sql)

        sql = sql & vbCrLf & "WHERE "
        sql = sql & vbCrLf & "P.IDConto = " & CStr(0)
        sql = sql & vbCrLf & "ORDER BY datatransazione, NumeroTransazione"


        Apri_Cs()

        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        Dim bindingSource1 As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bindingSource1

        If Not DataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If


        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)


        DataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Positions differ from Ridimensiona because of the two euro columns and the computed
        ' rate: 10 and 11 are the euro amounts, 12 the rate, 20 seziva, 21 DataTransazione.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(4).Width = 250
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(6).Visible = False
        DataGrid1.Columns(7).Width = 70
        DataGrid1.Columns(8).Width = 120
        DataGrid1.Columns(9).Width = 120
        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120
        DataGrid1.Columns(8).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(9).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(10).HeaderText = "Dare in €"
        DataGrid1.Columns(11).HeaderText = "Avere in €"
        DataGrid1.Columns(12).HeaderText = "Tasso"
        DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).Width = 220
        DataGrid1.Columns(15).Width = 70
        DataGrid1.Columns(16).Visible = False
        DataGrid1.Columns(17).Width = 150
        DataGrid1.Columns(18).Width = 150
        DataGrid1.Columns(19).Width = 150
        DataGrid1.Columns(17).HeaderText = "Sede Reg."
        DataGrid1.Columns(18).HeaderText = "Sede Comp."
        DataGrid1.Columns(19).HeaderText = "Sede Amm."
        DataGrid1.Columns(20).Visible = False

        For i = 8 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid1.Columns(12).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid1.Columns(12).Width = 70
        DataGrid1.Columns(12).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Calcola_totali()

        Exit Sub
L0:
        MsgBox(Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Pairs movements automatically. For each unflagged euro deposit of the current project on the
    ''' accounts given by the Funzioni_leggi_conto_fornitori functions, it looks for an unflagged
    ''' withdrawal of the same euro amount on those accounts, dated the same day or later, and flags
    ''' both with -1. Deposits are taken by date, larger amounts first within a day. Each withdrawal
    ''' is paired at most once, since flagged rows drop out of the next search.
    ''' </summary>
    Private Sub ControllaMovimenti()

        If IsNt(Id_Progetto) Then
            Exit Sub
        End If

        sql = "SELECT  TOP 100 PERCENT P.IDTransazione,"
        sql = sql & vbCrLf & "P.EuroDepositi,"
        sql = sql & vbCrLf & "P.IdProgettorendiconto,"
        sql = sql & vbCrLf & "(P.spunta) as Spunta,"
        sql = sql & vbCrLf & "P.DataTransazione"

        sql = sql & vbCrLf & "FROM " & NomeContabilità & "  AS P"


        sql = sql & vbCrLf & "WHERE "
        sql = sql & vbCrLf & "  ("
        ' F_ContoInvii is always in the account list; the other accounts are added only when set.
        sql = sql & vbCrLf & "p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoInvii())

        If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoTransfers()) Then
            sql = sql & vbCrLf & "or  p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoTransfers())
        End If

        If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoTransfersDaLoco()) Then
            sql = sql & vbCrLf & "or  p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoTransfersDaLoco())
        End If
        If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoInviiDaloco()) Then
            sql = sql & vbCrLf & "or  p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoInviiDaloco())
        End If
        If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoInviiTraloco()) Then
            sql = sql & vbCrLf & "or  p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoInviiTraloco())
        End If

        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & "p.idprogettorendiconto = " & CStr(Id_Progetto)
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & "p.EuroDepositi >0 "
        sql = sql & vbCrLf & "and  "
        sql = sql & vbCrLf & "(p.spunta = 0 or p.spunta is null)"

        sql = sql & vbCrLf & "ORDER BY P.DataTransazione, P.EuroDepositi desc "


        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = True Then
            Close_rrcd()
            Exit Sub
        End If

        If rrcd0.EOF = True Then
            Close_rrcd()
            Exit Sub
        End If

        ' The cursor goes to the end before RecordCount is read, then back to the start for the
        ' loop.
        rrcd0.MoveLast()

        Dim Stato As Decimal = 0
        Dim Valore As Decimal = 0
        ' Progress step per deposit: with a maximum of 100 and 8 deposits, each step is 12.5. This
        ' local Decimal hides the Integer field Valore, which would drop the fraction.
        Valore = CDec(ProgressBar1.Maximum / rrcd0.RecordCount)

        rrcd0.MoveFirst()

        ProgressBar1.Visible = True
        ProgressBar1.Value = Stato

        rrcd0.MoveFirst()

        While rrcd0.EOF = False

            sql = "SELECT P.IDTransazione,"
            sql = sql & vbCrLf & "P.EuroPrelievi,"
            sql = sql & vbCrLf & "P.IdProgettorendiconto,"
            sql = sql & vbCrLf & "(P.spunta) as Spunta,"
            sql = sql & vbCrLf & "P.DataTransazione"

            sql = sql & vbCrLf & "FROM " & NomeContabilità & "  AS P"

            sql = sql & vbCrLf & "WHERE "
            sql = sql & vbCrLf & "  ("
            sql = sql & vbCrLf & "p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoInvii())

            If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoTransfers()) Then
                sql = sql & vbCrLf & "or  p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoTransfers())
            End If

            If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & "or  p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoTransfersDaLoco())
            End If
            If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoInviiDaloco()) Then
                sql = sql & vbCrLf & "or  p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoInviiDaloco())
            End If
            If Not IsNt(Funzioni_leggi_conto_fornitori.F_ContoInviiTraloco()) Then
                sql = sql & vbCrLf & "or  p.idconto = " & CStr(Funzioni_leggi_conto_fornitori.F_ContoInviiTraloco())
            End If

            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & "and  "
            sql = sql & vbCrLf & "p.idprogettorendiconto = " & CStr(Id_Progetto)
            sql = sql & vbCrLf & "and  "
            sql = sql & vbCrLf & "(p.spunta = 0 or p.spunta is null)"
            sql = sql & vbCrLf & "and  "
            Stringa = rrcd0.Fields("eurodepositi").Value
            ' The amount goes into the SQL with a dot as decimal mark, whatever the locale gives:
            ' 125,5 becomes 125.5.
            Stringa = Replace(Stringa, ",", ".")
            sql = sql & vbCrLf & "(P.EuroPrelievi = " & Stringa & ")"
            sql = sql & vbCrLf & "and  "
            ' Withdrawals on the deposit date or later qualify. They come earliest first, and only
            ' the first one found is flagged.
            sql = sql & vbCrLf & "(P.DataTransazione = " & StringaData(rrcd0.Fields("dataTransazione").Value)
            sql = sql & vbCrLf & "or  "
            sql = sql & vbCrLf & "P.DataTransazione > " & StringaData(rrcd0.Fields("dataTransazione").Value) & ")"
            sql = sql & vbCrLf & "ORDER BY P.DataTransazione, P.EuroPrelievi "
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Both rows are updated through their keyset cursors, the withdrawal first. With no
            ' match, the deposit stays unflagged and is tried again on a later run.
            If rrcd1.EOF = False Then

                With rrcd1
                    .Fields("Spunta").Value = -1
                    .Update()
                End With

                With rrcd0
                    .Fields("Spunta").Value = -1
                    .Update()
                End With
            End If
            rrcd1.Close()
            ' The step is added only while the total stays under the maximum, so rounding never
            ' pushes Value past it.
            If Stato + Valore < ProgressBar1.Maximum Then
                Stato = Stato + Valore
            End If
            ProgressBar1.Value = Stato
            rrcd0.MoveNext()
        End While
        Close_rrcd()

        ' The grid is reloaded so the new flags show.
        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Optionally shows the filtered balances. After a Yes, which is not the default button, it
    ''' sums the currency and euro amounts of all rows under the grid's filters and writes them to
    ''' s_euro and s_locale. On No, those boxes keep their last values.
    ''' </summary>
    Private Sub Calcola_totali()


        On Error GoTo L0

        If MsgBox(S_AskBalances _
               , MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            sql = "SELECT  "
            sql = sql & vbCrLf & "Sum(ImportoDepositi -ImportoPrelievi) As Valuta"
            sql = sql & vbCrLf & ", Sum( DareRendiconto- AvereRendiconto) as Euro"
            ' The table is NomeContabilità, as in the grid, and several filter columns are
            ' left unqualified. They resolve only while no column of that name is shared with
            ' Conti.
            sql = sql & vbCrLf & "FROM " & NomeContabilità & " P"
            sql = sql & vbCrLf & "INNER JOIN Conti cc on Cc.idconto = P.idconto "
            sql = sql & vbCrLf & Id_StringaFiltro


            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & "P.IDsede = " & CStr(C_Sede)
                sql = sql & vbCrLf & ")"

            End If

            If Not IsNt(C_Conto) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & "P.IDconto = " & CStr(C_Conto)
                sql = sql & vbCrLf & ")"

            End If

            If Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & "IDsedeamm = " & CStr(C_SedeAmm)
                sql = sql & vbCrLf & ")"

            End If

            If Not IsNt(C_Valuta) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & "P.IDValuta = " & CStr(C_Valuta)
                sql = sql & vbCrLf & ")"
            End If

            If Not IsNt(AvereRendiconto.Text) Then
                SVal = (AvereRendiconto.Text + 0) * 100
                sql = sql & vbCrLf & " and (DareRendiconto *100 = " & SVal & " or AvereRendiconto  *100 = " & SVal
                sql = sql & vbCrLf & " or importodepositi  *100 = " & SVal & " or importoprelievi  *100 = " & SVal & ")"
            End If

            If Not IsNt(Text1.Text) Then
                sql = sql & vbCrLf & "and"
                sql = sql & vbCrLf & " (description like '%" & Replace(Text1.Text, "'", "''") & "%' or Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
            End If

            Ricevuto_euro = 0
            Pagato_euro = 0
            Ricevuto_locale = 0
            Pagato_locale = 0
            Saldo_euro = 0
            Saldo_locale = 0
            On Error GoTo L0
            With rrcd0
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' State is tested first, with OrElse, so that after a failed Open passed over by
                ' the handler, EOF is never read on a closed recordset.
                Do Until .State = ObjectStateEnum.adStateClosed OrElse .EOF = True
                    If IsNt(.Fields("euro").Value) = False Then
                        Ricevuto_euro += .Fields("euro").Value
                    End If
                    If IsNt(.Fields("Valuta").Value) = False Then
                        Ricevuto_locale += .Fields("Valuta").Value
                    End If
                    .MoveNext()
                Loop
                .Close()
            End With


            ' The query has no GROUP BY, so it returns one row, and the totals are that row's two
            ' sums.
            Saldo_euro = Ricevuto_euro
            Saldo_locale = Ricevuto_locale

            s_euro.Text = FormatNumber(Saldo_euro, 2)
            s_locale.Text = FormatNumber(Saldo_locale, 2)
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    Private Sub MovimentiSAL_FormClosed(ByVal eventSender As System.Object _
                                                , ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) _
                                                Handles Me.FormClosed
        On Error Resume Next

        Back_Form()

    End Sub

    ''' <summary>
    ''' The three view options act as one choice: checking one unchecks the others and rebuilds the
    ''' account list. Setting Checked to 0 converts to False under Option Strict Off.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then

            Option11.Checked = 0
            Option12.Checked = 0

            CaricaConti()
        End If
    End Sub

    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then

            Option10.Checked = 0
            Option12.Checked = 0

            CaricaConti()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then

            Option10.Checked = 0
            Option11.Checked = 0

            CaricaConti()
        End If
    End Sub

    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the visible grid to the clipboard and pastes it into the ExpForm workbook from the
    ''' temp folder. It then sizes the cells, removes the first column and saves the workbook under
    ''' the form's name. Ridimensiona keeps only one grid visible, so the first visible grid found
    ''' is the one on screen.
    ''' </summary>
    Private Sub EsportaInExcel()

        If DataGrid1 Is Nothing = True And DataGrid2 Is Nothing = True And DataGrid3 Is Nothing = True And DataGrid4 Is Nothing = True Then

            Exit Sub
        End If

        Dim Nomeform As String

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

        MyXl.Application.Visible = True

        FocusSheet("ExpForm")

        On Error GoTo L0
        If DataGrid1.Visible = True Then
            DataGrid1.SelectAll()
            ' SelectAll takes only the rows the grid holds, so the header auto-filter applies to
            ' the export too.
            Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        ElseIf DataGrid2.Visible = True Then
            DataGrid2.SelectAll()
            Clipboard.SetDataObject(DataGrid2.GetClipboardContent())
        ElseIf DataGrid3.Visible = True Then
            DataGrid3.SelectAll()
            Clipboard.SetDataObject(DataGrid3.GetClipboardContent())
        ElseIf DataGrid4.Visible = True Then
            DataGrid4.SelectAll()
            Clipboard.SetDataObject(DataGrid4.GetClipboardContent())
        End If

        xlSheet.Range("A1").Activate()

        xlSheet.Paste()

        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        ' Column A, where the row-header cells land when the grid copies them, is deleted and the
        ' rest is shifted left.
        xlSheet.Columns("A:A").Select
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        Nomeform = Me.Name

        SalvaXls(Nomeform)
        Exit Sub
' Errors show a message and then resume, so a failed paste still reaches the save.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Stores the chosen administrative sede as the filter and rewrites the text with its city from
    ''' elencosedi.
    ''' </summary>
    Private Sub DataSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataSedeAmm.SelectionChangeCommitted
        If DataSedeAmm.SelectedValue Is Nothing Then

            Exit Sub
        End If
        C_SedeAmm = DataSedeAmm.SelectedValue
        DataSedeAmm.Text = DataSedeAmm.GetItemText(DataSedeAmm.SelectedItem)

        If IsNt(C_SedeAmm) = False Then
            DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
        End If

    End Sub

    ''' <summary>
    ''' On entry, the text is reset to the city of the current C_SedeAmm and selected, so typing
    ''' replaces it.
    ''' </summary>
    Private Sub DataSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSedeAmm.Enter
        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)

        With DataSedeAmm
            DataSedeAmm.Select(0, Len(DataSedeAmm.Text))
        End With

    End Sub

    Private Sub DataSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If IsNt(C_SedeAmm) = False Then
                DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the label texts by Id_LinguaClient. EN, ES, PO and FR have their own texts; any other
    ''' code gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormMovimentiSAL()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Currency"
                Label11.Text = "Find String"
                Label13.Text = "Field"
                Label2.Text = "B.Item"
                Label21.Text = "Records WIP"
                Label24.Text = "Only B.Items Project A---->Z"
                Label25.Text = "View: Digit B.Items"
                Label26.Text = "Clear filters"
                Label3.Text = "Find Amount"
                Label4.Text = "Branch BK"
                Label5.Text = "Balances"
                Label6.Text = "Group Locations"
                Label7.Text = "Group"
                Label8.Text = "Group All"
            Case "ES"
                Label1.Text = "Moneda"
                Label11.Text = "Búsqueda un valor"
                Label13.Text = "Rama Adm"
                Label2.Text = "Rubro"
                Label21.Text = "Movimientos SAL"
                Label24.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label25.Text = "Ver: Dígito B.Artículos"
                Label26.Text = "Limpiar Filtros"
                Label3.Text = "Buscar Monto"
                Label4.Text = "Sede de PN"
                Label5.Text = "Saldos"
                Label6.Text = "Grupo Oficinas"
                Label7.Text = "Grupo"
                Label8.Text = "Agrupar todos"
            Case "PO"
                Label1.Text = "Moeda"
                Label11.Text = "Pesquisar"
                Label13.Text = "Filial debitado"
                Label2.Text = "B.Item"
                Label21.Text = "Movimentos SAL"
                Label24.Text = "Somente B.Items Projeto A---->Z"
                Label25.Text = "Visualizar: Dígito B.Itens"
                Label26.Text = "Limpar filtros"
                Label3.Text = "Pesquisa Montante"
                Label4.Text = "Filial PN"
                Label5.Text = "Saldos"
                Label6.Text = "Grupo Locais"
                Label7.Text = "Grupo"
                Label8.Text = "Agrupar tudo"
            Case "FR"
                Label1.Text = "Devise"
                Label11.Text = "Recherche Chaîne"
                Label13.Text = "Branche Adm"
                Label2.Text = "B.Article"
                Label21.Text = "Mouvements SAL"
                Label24.Text = "Uniquement le projet B.Items A---->Z"
                Label25.Text = "Vue : Chiffre B.Items"
                Label26.Text = "Effacer les filtres"
                Label3.Text = "Recherche Montant"
                Label4.Text = "Branche PN"
                Label5.Text = "Soldes"
                Label6.Text = "Emplacements des groupes"
                Label7.Text = "Groupe"
                Label8.Text = "Tout grouper"
            Case Else
                Label1.Text = "Valuta"
                Label11.Text = "Cerca Stringa"
                Label13.Text = "Sede Amm"
                Label2.Text = "B.Item"
                Label21.Text = "Movimenti SAL"
                Label24.Text = "Solo B.Items Progetto A---->Z"
                Label25.Text = "Visualizza: Digit B.Items"
                Label26.Text = "Elimina Filtri"
                Label3.Text = "Cerca Importo"
                Label4.Text = "Sede PN"
                Label5.Text = "Saldi"
                Label6.Text = "Raggr. Sedi"
                Label7.Text = "Raggr."
                Label8.Text = "Raggr. Tutto"
        End Select

    End Sub

End Class
