' Windows form used at year end to review transit and income accounts and to set each project's
' balance closing date. A grid of per-machine charge rows takes keyboard shortcuts that flag or
' unflag every row, recompute totals and reload the grid. A second grid lists open projects; only
' its closing-date column can be edited, and an accepted edit is written straight back to
' Progetti. CellBeginEdit must run before CellEndEdit because it fills the shared SalvaValore,
' C_RigaSede, PosDgv1 and PosStart1 that CellEndEdit reads and then clears. The other handlers
' pick a reclassification group and rebuild a scratch closing table named after the machine.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports ADODB

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    'CONTI TRANSITORI E CONTI ECONOMICI DI FINE ESERCIZIO


    Private Sub DataGrGaOng1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrGaOng1.KeyUp
        On Error Resume Next

        If DataGrGaOng1 Is Nothing Then
            Exit Sub
        End If

        ' The scroll and row positions are stored before any key test, so later redraws can put
        ' the view back where the user was.
        PosStart1 = DataGrGaOng1.FirstDisplayedScrollingRowIndex
        PosDgvCaONG = DataGrGaOng1.CurrentRow.Index

        If e.KeyCode = Keys.F12 Then
            DataGrGaOng1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrGaOng1.Rows
                r.Height = 19
            Next

        Else
            On Error Resume Next
            If IsNt(DataGrGaOng1.Rows.Count) Then
                Exit Sub
            End If


            ' Ctrl+C returns before any other branch, so the grid's own copy is left alone and
            ' nothing is reloaded.
            If e.KeyCode = Keys.C And e.Control = True Then
                Exit Sub
            End If


            PosStartCaONG = DataGrGaOng1.FirstDisplayedScrollingRowIndex
            PosDgvCaONG = 0
            PosDgvCaONG = DataGrGaOng1.CurrentRow.Index

            ' And binds tighter than Or, so this reads as (Ctrl and [) or F3: F3 on its own also
            ' shows the shortcut help.
            If e.Control = True And e.KeyCode = Keys.OemOpenBrackets Or e.KeyCode = Keys.F3 Then
                MsgBox(S_InfoCtrlZ_SelectAll() + vbCrLf + S_InfoCtrlX_UnSelectAll())


            Else

                If e.Control = True And e.KeyCode = Keys.X Then

                    If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.Question + vbYesNo) = vbNo Then
                        Exit Sub
                    End If

                    ' This clears sel on every row of the table named by NomeTabellaOneriaONG.
                    ' Totals are then recomputed and the grid rebuilt so that the display matches
                    ' the stored flags.
                    sql = "update " + NomeTabellaOneriaONG + " set sel = 0 "

                    EseguiSqlComm(sql)

                    CalcolaTotaliOneriOng()
                    RidimensionaOneriaONG(DataGrGaOng1, RigheOaO, NomeTabellaOneriaONG)
                End If
                If e.Control = True And e.KeyCode = Keys.Z Then

                    If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.Question + vbYesNo) = vbNo Then
                        Exit Sub
                    End If

                    ' This is the mirror of Ctrl+X: after confirmation every row gets sel = 1,
                    ' followed by the same recompute and reload.
                    sql = "update " + NomeTabellaOneriaONG + " set sel = 1 "

                    EseguiSqlComm(sql)

                    CalcolaTotaliOneriOng()
                    RidimensionaOneriaONG(DataGrGaOng1, RigheOaO, NomeTabellaOneriaONG)

                End If
            End If
        End If
    End Sub


    Private Sub CheckOaO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckOaO.Click
        On Error Resume Next

        ' Unchecked selects the first transit account and checked selects the income-side one. The
        ' label is then refilled with ContoReport and Nomeconto from the conti row whose IdConto
        ' is the chosen account.
        If CheckOaO.CheckState = CheckState.Unchecked Then
            C_CreditOaOng = F_IdContoTransitorio() 'conto transitorio OaO
        Else
            C_CreditOaOng = F_IdContoTransitorioE()  'conto transitorio OaO entrata
        End If

        T_ContoOneriOng.Text = CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_CreditOaOng)
    End Sub

    ''' <summary>
    ''' Loads projects whose IdDateProroga is later than Id_DataBilancio, sorted by title, into
    ''' RigheDTR and binds them to DataGrDataSede. Any failure jumps to L0, which shows the message,
    ''' saves the SQL text and resumes at the next statement.
    ''' </summary>
    Private Sub RidimensionaDataGrDataSede()
        On Error GoTo L0
        sql = " SELECT        "
        sql = sql & vbCrLf & " P.ID"
        sql = sql & vbCrLf & " , P.TitoloBreve "
        sql = sql & vbCrLf & " , ES.Città "
        sql = sql & vbCrLf & " , P.IdDateProroga"
        sql = sql & vbCrLf & " , P.IdDataChiusuraBil"
        sql = sql & vbCrLf & " FROM  progetti P "
        sql = sql & vbCrLf & " INNER JOIN elencosedi ES ON P.IdSede = ES.IdSede"
        sql = sql & vbCrLf & " WHERE        "
        sql = sql & vbCrLf & " (P.IdDateProroga > " & StringaData(Id_DataBilancio) & ") "
        sql = sql & vbCrLf & " AND (P.ID > 10000001)"
        sql = sql & vbCrLf & " ORDER BY P.TitoloBreve"
        Apri_Cs()
        On Error GoTo L0
        CommandSede = cs.CreateCommand
        CommandSede.CommandText = sql
        RigheDTR.Clear()
        ' Load reads the whole result into the DataTable, so the command and connection can be
        ' closed later while the grid stays populated.
        RigheDTR.Load(CommandSede.ExecuteReader)
        CommandSede.Dispose()

        DataGrDataSede.InitializeLifetimeService()
        Dim bs = New BindingSource(RigheDTR, Nothing)
        DataGrDataSede.ReadOnly = False
        DataGrDataSede.DataSource = bs
        If Not DataGrDataSede.DataSource Is Nothing Then
            For Each c As DataGridViewColumn In DataGrDataSede.Columns
                ' Each header is wrapped in an auto-filter header cell, so the user can filter the
                ' rows column by column.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2, GraphicsUnit.Pixel)
            Next c
        End If
        DataGrDataSede.AutoResizeColumns()
        DataGrDataSede.RowTemplate.Height = 18
        Cs_close(cs, CommandSede)

        DataGrDataSede.ReadOnly = False
        'ADATTA SFONDO DELLE CELLE
        On Error Resume Next
        With DataGrDataSede
            ' The indexes follow the SELECT order: ID, TitoloBreve, Città, IdDateProroga,
            ' IdDataChiusuraBil. Only index 4, the closing date, stays editable.
            For i = 0 To 3
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
                .Columns(i).ReadOnly = True
            Next
            For i = 4 To 4
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                .Columns(i).ReadOnly = False
            Next i
            .Refresh()
        End With

        DataGrDataSede.Columns(1).HeaderText = "Progetto"
        DataGrDataSede.Columns(2).HeaderText = "Sede"
        DataGrDataSede.Columns(3).HeaderText = "Termine"
        DataGrDataSede.Columns(4).HeaderText = "Data Bilancio"

        DataGrDataSede.Columns(0).Visible = False

        DataGrDataSede.Columns(1).Width = 220
        DataGrDataSede.Columns(2).Width = 150
        DataGrDataSede.Columns(3).Width = 80
        DataGrDataSede.Columns(4).Width = 80
        On Error Resume Next

        ' The earlier scroll position is restored and selection is cleared, so a reload does not
        ' leave a highlighted row.
        DataGrDataSede.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrDataSede.Rows(DataGrDataSede.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrDataSede.Rows(PosDgv1).Selected = False

        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' ThrowException = False stops the grid from raising its default error when a typed value
    ''' cannot be stored in the bound column.
    ''' </summary>
    Private Sub DataGrDataSede_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrDataSede.DataError

        Dim MyErrore As String
        MyErrore = e.ToString
        e.ThrowException = False

    End Sub

    Private Sub DataGrDataSede_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrDataSede.CellMouseClick
        On Error Resume Next
        If DataGrDataSede Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrDataSede.Rows.Count) Then
            Exit Sub
        End If

        Dim NomeColonna As String = ""

        NomeColonna = DataGrDataSede.Columns(e.ColumnIndex).Name

        ' A click in the closing-date column opens the editor at once, without waiting for a
        ' second click or a keystroke.
        Select Case NomeColonna
            Case "IdDataChiusuraBil"
                DataGrDataSede.BeginEdit(True)
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Records the row's Id in C_RigaSede and the cell's value before editing in SalvaValore.
    ''' CellEndEdit uses them to write the change or to undo it.
    ''' </summary>
    Private Sub DataGrDataSede_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrDataSede.CellBeginEdit
        PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrDataSede.CurrentRow.Index
        If IsNt(DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("Id").Value) Then
            Exit Sub
        End If

        C_RigaSede = DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("Id").Value

        Dim NomeColonna As String = ""

        NomeColonna = DataGrDataSede.Columns(e.ColumnIndex).Name

        On Error Resume Next

        SalvaValore = DataGrDataSede.Rows(PosDgv1).Cells(NomeColonna).Value
    End Sub
    Private Sub DataGrDataSede_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrDataSede.CellEndEdit

        If DataGrDataSede Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrDataSede.Rows.Count) Then
            Exit Sub
        End If
        If IsNt(DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("Id").Value) Then
            Exit Sub
        End If

        PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrDataSede.CurrentRow.Index

        Dim NomeColonna As String = ""
        Dim ColonnaIndex As Integer
        NomeColonna = DataGrDataSede.Columns(e.ColumnIndex).Name
        ColonnaIndex = e.ColumnIndex


        ' Edits to any column other than IdDataChiusuraBil end here without touching the database.
        Select Case NomeColonna
            Case "IdDataChiusuraBil"
            Case Else
                Exit Sub
        End Select

        Dim Check As String = ""

        If Not IsDBNull(DataGrDataSede.Rows(PosDgv1).Cells(NomeColonna).Value) Then
            Check = DataGrDataSede.Rows(PosDgv1).Cells(NomeColonna).Value

            C_RigaSede = DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("Id").Value
        End If
        Dim Bandiera As Boolean

        If NomeColonna = "IdDataChiusuraBil" Then
            ' A cell left as DBNull gets its value from before the edit back from SalvaValore, so
            ' clearing a date never reaches the database.
            If IsDBNull(DataGrDataSede.Rows(PosDgv1).Cells(NomeColonna).Value) Then
                DataGrDataSede.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            ' When IsNt reports Check as empty, the row key and saved value are reset and nothing
            ' is written.
            If IsNt(Check) Then
                PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrDataSede.CurrentRow.Index

                SalvaValore = ""
                C_RigaSede = 0
                Exit Sub
            End If

            Val_Data = Check
            ' Formatta_data takes Val_Data and returns a result in Bandiera. When Bandiera is
            ' False and IsNt does not report Val_Data empty, the old value is put back. For
            ' example, a date that fails to format restores the previous cell value and no update
            ' is sent.
            Formatta_data(Val_Data, Bandiera)
            If Bandiera = False And Not IsNt(Val_Data) Then
                DataGrDataSede.Rows(PosDgv1).Cells(ColonnaIndex).Value = SalvaValore
                PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrDataSede.CurrentRow.Index
                Exit Sub

            Else

                ' Any other outcome, including Bandiera False with Val_Data reported empty,
                ' reaches this UPDATE on the Progetti row with Id C_RigaSede.
                sql = "Update Progetti Set "
                sql = sql & vbCrLf & " IdDataChiusuraBil = " & StringaData(Val_Data)
                sql = sql & vbCrLf & "where Id = " & C_RigaSede
                cn.Execute(sql)


            End If
        End If
        ' Shared edit state is reset so the next edit starts clean.
        SalvaValore = ""
        C_RigaSede = 0

    End Sub

    Private Sub DataComboCee_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataComboCee.KeyUp

        ' e.Shift is a Boolean compared with 0, so this fires on Delete only without Shift. It
        ' clears the chosen group, its code and its master account along with the text.
        If e.KeyCode = Keys.Delete And e.Shift = 0 Then
            C_idCodice = ""
            C_Mastro = 0
            C_GruppoCee = 0
            DataComboCee.Text = ""
        End If

    End Sub

    Private Sub DataCombocee_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataComboCee.SelectionChangeCommitted
        If DataComboCee.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' SelectedValue is the group key. It is used to look up the code and master account in
        ' GruppiCogeRiclCee through idautonumber.
        C_GruppoCee = DataComboCee.SelectedValue
        DataComboCee.Text = DataComboCee.GetItemText(DataComboCee.SelectedItem)
        If Not IsNt(C_GruppoCee) Then
            sql = " select  "
            sql = sql & vbCrLf & "idcodice +' ' +  conto as conto, idcodice, IDMacroContiCoge "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " GruppiCogeRiclCee "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( idautonumber =" & C_GruppoCee & " ) "

            ' rrcd30 is opened and closed inside this block, so it is free for the next lookup.
            ' With no matching row, C_idCodice and C_Mastro keep their previous values.
            With rrcd30
                On Error Resume Next
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    C_idCodice = .Fields("idcodice").Value
                    C_Mastro = .Fields("IDMacroContiCoge").Value
                    DataComboCee.Text = .Fields("conto").Value
                End If
                .Close()
            End With
        End If
        ' Focus moves to DCCommand1 once a selection is committed, the same as on Enter or Tab.
        DCCommand1.Focus()
    End Sub

    Private Sub DataComboCee_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataComboCee.Enter
        ' Re-entering the combo reloads the stored group, so the box shows the code followed by
        ' the account name rather than whatever text was last typed.
        If Not IsNt(C_GruppoCee) Then
            sql = " select  "
            sql = sql & vbCrLf & "idcodice +' ' +  conto as conto, idcodice, IDMacroContiCoge "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " GruppiCogeRiclCee "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( idautonumber =" & C_GruppoCee & " ) "

            With rrcd30
                On Error Resume Next
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    C_idCodice = .Fields("idcodice").Value
                    C_Mastro = .Fields("IDMacroContiCoge").Value
                    DataComboCee.Text = .Fields("conto").Value
                End If
                .Close()
            End With

        End If
        With DataComboCee
            ' Selecting all the text lets the next keystroke replace it outright.
            .Select(0, Len(.Text))
        End With


    End Sub

    Private Sub DataComboCee_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataComboCee.KeyPress
        ' Asc of the typed character is compared with the Keys values for Enter (13) and Tab (9).
        ' Marking it handled keeps the combo from acting on the key itself.
        If Asc(e.KeyChar) = Keys.Enter Or Asc(e.KeyChar) = Keys.Tab Then
            e.Handled = True
            DCCommand1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the scratch table ChiusuraFE plus NomePc, so each machine gets its own copy. On
    ''' Error Resume Next lets the DROP fail harmlessly when the table does not exist yet.
    ''' </summary>
    Private Sub CreaTabChiusura()
        On Error Resume Next
        sql = " DROP  TABLE  ChiusuraFE" & NomePc
        cn.Execute(sql)
        sql = " CREATE TABLE  ChiusuraFE" & NomePc & " ("
        ' idNum is an identity column starting at 1, so inserted rows need not supply it. Every
        ' amount column is Decimal(18,2), which keeps two decimal places.
        sql = sql & vbCrLf & " idNum int NOT NULL Identity(1,1)"
        sql = sql & vbCrLf & " , Description nvarchar(60) NULL"
        sql = sql & vbCrLf & " , IDProgetto int NULL"
        ' Cofin and Chiudi are non-null bits defaulting to 0, so rows inserted without them start
        ' uncofinanced and not marked for closing.
        sql = sql & vbCrLf & " , Cofin Bit Not NULL Default 0"
        sql = sql & vbCrLf & " , Chiudi Bit Not NULL Default 0"
        sql = sql & vbCrLf & " , OneriTotali Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , OneriTotaliRegistrati Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , QuotaDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , QuotaOng  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , QuotaTerzi  Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , DebitoDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , CreditoDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , CreditoOng Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , ProventiDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , ProventiCofin Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , RecuperoQuoteStruttura Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , NuoviOneriCofin Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , ProventiOngForfait Decimal(18,2) NULL"
        'Attentio (ProventixOneri - Proventi Realizzati)
        sql = sql & vbCrLf & " , RisultatoEsercizio Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , Saldo Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SaldoCEconomico Decimal(18,2) NULL"
        ' The SC-prefixed columns mirror the main amount fields as a second set of balances for
        ' the same project row.
        sql = sql & vbCrLf & " , SCSaldoProventiAC Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SCSaldoOneriProgetto Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SCDebitoDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SCCreditoDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SCCreditoOng Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SCProventiDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SCProventiOngForfait Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SCProventiNoDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , SCProventiOngValorizzati Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdDebitoDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdCreditoDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdCreditoOng Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdProventiDonor Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdProventiCofin Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdProventiRealizzati Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdProventiOngForfait Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdRisultatoEsercizio Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IdRecuperoDaProgetti Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ) "
        cn.Execute(sql)

    End Sub


End Class
