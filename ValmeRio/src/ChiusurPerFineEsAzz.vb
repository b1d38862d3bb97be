' Lists and closes the balances held in the work table named by NomeTabellaArr, whose rows carry
' an account, contact, badge, currency, project and two sites. DGARidimensiona reloads that table
' with its lookups into DGADataGrid1 and brings back the scroll position and row kept in PosStart1
' and PosDgv1, which the click and key handlers store before each refresh. Clicks on the Sel
' column, Ctrl+X and Ctrl+Z write Sel back to the table, then DGACalcolaTotali and DGARidimensiona
' run in that order. DGACommand3 posts every ticked row through DGAChiudiSaldi and deletes it from
' the table. A double click opens MovimentiFiltri_Pd with filter values taken from the clicked
' row.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call. With On Error Resume Next a failing step, such
    ''' as a column index that does not exist, is skipped and the rest of the method still runs.
    ''' </summary>
    Private Sub DGARidimensiona()
        On Error Resume Next

        ' The column indexes used further down follow this select list: 0 ID, 1 contoreport, 2
        ' nomeconto, 3 NomeSocietà, 4 Badge, 5 Sel, 6 currency description, 7 Curr, 8 Euro, 9
        ' Saldo, 10 titolobreve, 11 Competenza, 12 Field, and from 13 on the ids. Reordering the
        ' list shifts every width, header and format set below.
        sql = "select TOP 100 PERCENT "
        sql = sql & NomeTabellaArr & ".ID"
        sql = sql & vbCrLf & ",   conti.contoreport "
        sql = sql & vbCrLf & ",   conti.nomeconto "
        sql = sql & vbCrLf & ",   Contatti.NomeSocietà "
        sql = sql & ", " & NomeTabellaArr & ".Badge  "
        sql = sql & ", " & NomeTabellaArr & ".Sel "
        sql = sql & vbCrLf & ", valute.descrizione as Curr"
        sql = sql & ", " & NomeTabellaArr & ".Curr  "
        sql = sql & ", " & NomeTabellaArr & ".Euro  "
        sql = sql & ", " & NomeTabellaArr & ".Saldo  "
        sql = sql & vbCrLf & ", progetti.titolobreve"
        sql = sql & vbCrLf & ", E.città as Competenza"
        sql = sql & vbCrLf & ", EE.città as Field"

        sql = sql & ", " & NomeTabellaArr & ".idgruppo "
        sql = sql & ", " & NomeTabellaArr & ".IDConto"
        sql = sql & ", " & NomeTabellaArr & ".IDContatto "
        sql = sql & ", " & NomeTabellaArr & ".IdValuta"
        sql = sql & ", " & NomeTabellaArr & ".idprogettorendiconto "
        sql = sql & ", " & NomeTabellaArr & ".IdSedeCompetenza"
        sql = sql & ", " & NomeTabellaArr & ".IdSedeamm"

        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabellaArr
        ' The inner joins drop rows whose account, group, currency or project has no match.
        ' Contacts and sites are left joins, so a missing one only shows blank.
        sql = sql & vbCrLf & "  inner join conti         on " & NomeTabellaArr & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti       on " & NomeTabellaArr & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabellaArr & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute        on " & NomeTabellaArr & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join progetti      on " & NomeTabellaArr & ".idprogettorendiconto = progetti.id"
        sql = sql & vbCrLf & "  left join elencosedi E   on " & NomeTabellaArr & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabellaArr & ".idsedeamm = EE.idsede"

        ' Only rows with a non-zero Curr are listed. DGACommand3 applies the same test to the rows
        ' it posts.
        sql = sql & " Where  NOT " & NomeTabellaArr & ".Curr  =0 "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & NomeTabellaArr & ".badge,"
        sql = sql & NomeTabellaArr & ".Sel ,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & ", E.città"
        sql = sql & vbCrLf & ", EE.città "

        Apri_Cs5()
        Dim rst As New DataTable
        Command05 = cs5.CreateCommand
        With Command05
            .CommandText = sql
            rst.Clear()
            rst.Load(.ExecuteReader)
            .Dispose()
        End With

        DGADataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(rst, Nothing)
        DGADataGrid1.ReadOnly = False

        DGADataGrid1.DataSource = bs

        If DGADataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DGADataGrid1.Columns
                ' Gives every column a DataGridViewAutoFilterColumnHeaderCell built from its
                ' current header cell, and the same pixel font.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)


            Next
        End If

        DGADataGrid1.RowTemplate.Height = 19

        ' The DataTable already holds the rows, so cs5 and Command05 are released here, before the
        ' styling.
        Cs_close(cs5, Command05)


        Dim bianco As DataGridViewCellStyle

        bianco = New DataGridViewCellStyle
        bianco.BackColor = Color.LightGray


        With DGADataGrid1
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next i
            For i = 7 To 8
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Next i


            ' Assigning a new style replaces the whole default style of columns 7 and 8. This
            ' drops the yellow background and right alignment set just above. The loop over 7 to 9
            ' further down sets the alignment again and adds the number format.
            .Columns(7).DefaultCellStyle = bianco
            .Columns(8).DefaultCellStyle = bianco

        End With
        ' The grid and each column are made read-only. Column 5, the Sel column headed Chiudi, is
        ' then reopened further down.
        DGADataGrid1.ReadOnly = True

        On Error Resume Next
        For i = 0 To DGADataGrid1.Columns.Count - 1
            DGADataGrid1.Columns.Item(i).ReadOnly = True
        Next i


        DGADataGrid1.Columns.Item(0).Visible = False
        DGADataGrid1.Columns.Item(1).Visible = True
        DGADataGrid1.Columns.Item(2).Width = 300
        DGADataGrid1.Columns.Item(3).Width = 200
        DGADataGrid1.Columns.Item(4).Width = 70
        DGADataGrid1.Columns.Item(5).HeaderText = "Chiudi"
        DGADataGrid1.Columns.Item(5).Width = 50
        DGADataGrid1.Columns.Item(6).Width = 100
        DGADataGrid1.Columns.Item(7).Width = 100
        DGADataGrid1.Columns.Item(7).HeaderText = "Saldo Val"
        DGADataGrid1.Columns.Item(8).HeaderText = "Saldo  €"
        DGADataGrid1.Columns.Item(9).Width = 200
        DGADataGrid1.Columns.Item(10).Width = 150
        DGADataGrid1.Columns.Item(11).Width = 150

        With DGADataGrid1
            For i = 5 To 5
                .Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next i
            .Columns.Item(5).ReadOnly = False
            .Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(5).DefaultCellStyle.BackColor = Color.LightCyan
            For i = 7 To 9
                .Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
                .Columns.Item(i).Width = 100
                .Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
            ' The id columns from 13 on are hidden but stay in each row, so the double click can
            ' still read them by name.
            For i = 13 To .Columns.Count - 1
                .Columns.Item(i).Visible = False
            Next i
        End With
        On Error Resume Next
        With DGADataGrid1

            ' The automatic selection of row 0 is cleared first. PosStart1 then brings back the
            ' first visible row and PosDgv1 the selected row, as the handlers saved them before
            ' the refresh.
            .Rows(0).Selected = False
            If IsNothing.IsNt(PosDgv1) = False Then
                .FirstDisplayedScrollingRowIndex = PosStart1
                .Rows(.FirstDisplayedScrollingRowIndex).Selected = False

                .Rows(0).Selected = False

                .Rows(PosDgv1).Selected = True

            End If


        End With

    End Sub

    ''' <summary>
    ''' Resets N_riga only when ApriDBSede.Errore reports no validation error; after a failed check
    ''' the value is kept.
    ''' </summary>
    Private Sub DGAPrepara_inserimento()
        If ApriDBSede.Errore = True Then Exit Sub

        N_riga = 0
    End Sub

    ''' <summary>
    ''' Posts the closing entries for every ticked row. The checks stop at the first failing field:
    ''' each one sets ApriDBSede.Errore, shows S_WrongDate for a date and moves the focus to that
    ''' field.
    ''' </summary>
    Private Sub DGACommand3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand3.Click

        If IsNothing.IsNt(DGADescrizione.Text) Then
            ApriDBSede.Errore = True
            DGADescrizione.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            ApriDBSede.Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataTransazione.Text) Or IsDate(DataTransazione.Text) = False Then
            ApriDBSede.Errore = True
            MsgBox(S_WrongDate)
            DataTransazione.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            ApriDBSede.Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
            ApriDBSede.Errore = True
            MsgBox(S_WrongDate)
            DataInizio.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(DataTransazione.Text) Or IsDate(DataTransazione.Text) = False Then
            ApriDBSede.Errore = True
            MsgBox(S_WrongDate)
            DataTransazione.Focus()
            Exit Sub
        End If


        ' A missing CP_Conto stops the posting with no message and without setting
        ' ApriDBSede.Errore; only the focus moves.
        If IsNothing.IsNt(CP_Conto) = True Then
            DGADCBItem.Focus()
            Exit Sub
        End If


        ' From here on every runtime error is skipped, so a failed posting does not stop the loop;
        ' its row is kept in the work table.
        On Error Resume Next
        iii = 0
        Inizio = 0
        Fine = 0
        N_Trans1 = 0


        'Registra P.D

        Dim wDatainizio, wDatafine As Date, wTolleranzameno1000anni As Double
        wTolleranzameno1000anni = 10000001

        ' The transaction date goes to ControllaDate as both start and end, with the tolerance
        ' above and the site in Identificasede.Id_SedeGlobale. A False result ends the posting
        ' before any row is read.
        wDatainizio = CDate(DataTransazione.Text)
        wDatafine = CDate(DataTransazione.Text)
        If ControllaDate(wDatainizio, wDatafine, wTolleranzameno1000anni, Identificasede.Id_SedeGlobale) = False Then Exit Sub

        SalvaSC = True
        SalvaSA = False
        Inizio = 0
        ProgressBar1.Visible = True

        ' Takes only rows ticked in Sel with a non-zero Curr, in idConto order. The keyset cursor
        ' with pessimistic locking is what allows rrcd0.Delete inside the loop.
        sql = "select * from " & NomeTabellaArr & " where Sel = 1 "

        sql = sql & " and  NOT " & NomeTabellaArr & ".Curr  =0 "
        sql = sql & " order by idConto"

        ProgressBar1.Visible = True
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' With no row to post, the recordset is closed through Close_rrcd and the handler returns
        ' with no message and no grid refresh.
        If rrcd0.EOF = True Then
            Close_rrcd()
            DGAPrepara_inserimento()

            Exit Sub
        End If
        Inizio = 0
        N_Trans1 = 0
        N_Trans2 = 0

        ' MoveLast makes RecordCount available and MoveFirst rewinds. The bar maximum is spread
        ' over the rows: with a maximum of 100 and 8 rows, each row adds 12.5.
        rrcd0.MoveLast()
        PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount

        PosizioneBarra = 0
        rrcd0.MoveFirst()

        Dim NumI, NumX As Integer
        NumI = 0
        NumX = 0

        Do Until rrcd0.EOF = True
            ' Clearing Err at the start of each row makes the delete test at the bottom reflect
            ' only this row's errors.
            Err.Clear()


            C_valuta1 = rrcd0.Fields("IdValuta").Value
            C_Progetto1 = rrcd0.Fields("idprogettorendiconto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeAMM").Value

            ' A row with both Curr and Euro empty posts nothing but still reaches the delete test.
            If IsNothing.IsNt(rrcd0.Fields("Curr").Value) = True And IsNothing.IsNt(rrcd0.Fields("Euro").Value) = True Then
            Else

                Importo = rrcd0.Fields("Curr").Value
                ' For any currency id other than 1001, the euro amount is computed from Curr using
                ' the rate F_TassoInforEuroP gives for the ISO code and the transaction month and
                ' year. For 1001 the stored Euro value is used. Both sides are scaled by 100000
                ' before dividing: Curr 1000 at rate 1.25 gives 100000000 / 125000 = 800.00.
                If C_valuta1 <> 1001 Then
                    Dim TC As Double
                    Dim At As String
                    At = F_ValutaIso(C_valuta1)
                    TC = F_TassoInforEuroP(At, Month(CDate(DataTransazione.Text)), Year(CDate(DataTransazione.Text)))
                    TC = TC * 100000
                    ' When IsNothing.IsNt reports no rate, the divisor becomes a scaled rate of 1
                    ' instead of the empty value, so the division below can run.
                    If IsNothing.IsNt(TC) = True Then
                        TC = 100000
                    End If

                    Euro = Math.Round(((Importo * 100000) / TC), 2)
                    ' When IsNothing.IsNt reports the rounded amount as empty, 0.01 is used
                    ' instead.
                    If IsNothing.IsNt(Euro) Then
                        Euro = 0.01
                    End If
                Else
                    Euro = rrcd0.Fields("euro").Value
                End If


                ' rrcd4 is opened on partitadoppia rows with idtransazione 0 just before
                ' DGAChiudiSaldi. That call gets the row's project, sites and currency, together
                ' with the NumI and NumX values reported at the end.
                Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                'Chiude saldi valute
                DGAChiudiSaldi(C_Progetto1, C_Comp, C_Amm, C_valuta1, NumI, NumX)
            End If

            ' The bar restarts from 0 rather than going past its maximum. At 87.5 with a step of
            ' 12.5 the next value would reach 100, so it becomes 0.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If

            ProgressBar1.Value = PosizioneBarra

            ' Every row reached without an error is deleted from the work table, including rows
            ' skipped by the empty-amount test above, so a second click cannot post them again and
            ' the refreshed grid no longer shows them.
            If Err.Number = 0 Then rrcd0.Delete()
            rrcd0.MoveNext()

        Loop
        ProgressBar1.Visible = False

        C_valuta1 = 0

        rrcd0.Close()

        ' Shows NumI and NumX as they stand after the last DGAChiudiSaldi call.
        MsgBox(S_InfoRegTra() & NumI & S_InfoAnd() & NumX)

        Sede_Passaggio = 0


        ProgressBar1.Visible = False


        ' N_riga is reset, the totals are recomputed and the grid is reloaded, so the deleted rows
        ' disappear from view.
        DGAPrepara_inserimento()

        DGACalcolaTotali()
        DGARidimensiona()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Reloads the closings with C_Sede cleared, then recomputes totals before the grid is rebuilt.
    ''' </summary>
    Private Sub DGACommand9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand9.Click
        C_Sede = 0

        DGACaricaChiusure()

        DGACalcolaTotali()

        DGARidimensiona()

    End Sub

    ''' <summary>
    ''' Opens MovimentiFiltri_Pd for the double-clicked row. The filter globals are zeroed first.
    ''' Each one is then filled from the row's hidden id columns only when the cell is not empty, so
    ''' an empty cell leaves its filter at 0 or an empty badge.
    ''' </summary>
    Private Sub DGADataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGADataGrid1.DoubleClick
        If DGADataGrid1 Is Nothing Then Exit Sub
        On Error Resume Next
        If IsNothing.IsNt(DGADataGrid1.Rows.Count) Then Exit Sub

        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DGADataGrid1.CurrentRow.Index
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0

        Id_Valuta = 0
        If IsNothing.IsNt(DGADataGrid1.Rows(PosDgv1).Cells("IDConto").Value) = False Then
            Id_conto = DGADataGrid1.Rows(PosDgv1).Cells("IDConto").Value
        End If
        If IsNothing.IsNt(DGADataGrid1.Rows(PosDgv1).Cells("IdSedeAmm").Value) = False Then
            Id_SedeAmm = DGADataGrid1.Rows(PosDgv1).Cells("IdSedeAmm").Value
        End If
        If IsNothing.IsNt(DGADataGrid1.Rows(PosDgv1).Cells("IdSedeCompetenza").Value) = False Then
            Id_SedeCompetenza = DGADataGrid1.Rows(PosDgv1).Cells("IdSedeCompetenza").Value
        End If
        If IsNothing.IsNt(DGADataGrid1.Rows(PosDgv1).Cells("IdValuta").Value) = False Then
            Id_Valuta = DGADataGrid1.Rows(PosDgv1).Cells("IdValuta").Value
        End If

        If IsNothing.IsNt(DGADataGrid1.Rows(PosDgv1).Cells("IDgruppo").Value) = False Then
            Id_gruppoMastro = DGADataGrid1.Rows(PosDgv1).Cells("idgruppo").Value
        End If

        If IsNothing.IsNt(DGADataGrid1.Rows(PosDgv1).Cells("IDContatto").Value) = False Then
            Id_Fornitore = DGADataGrid1.Rows(PosDgv1).Cells("IDContatto").Value
        End If
        If IsNothing.IsNt(DGADataGrid1.Rows(PosDgv1).Cells("Badge").Value) = False Then
            N_Badge = DGADataGrid1.Rows(PosDgv1).Cells("Badge").Value
        End If
        If IsNothing.IsNt(DGADataGrid1.Rows(PosDgv1).Cells("idprogettorendiconto").Value) = False Then
            Id_Progetto = DGADataGrid1.Rows(PosDgv1).Cells("idprogettorendiconto").Value
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' Copies this form's date range to MovimentiFiltri_Pd and sets its check boxes before the
        ' form is loaded; this form is hidden afterwards.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check10.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        TreatForms.LoadForm("MovimentiFiltri_Pd", True)
        Me.Hide()

        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0

        Id_Valuta = 0

        '29/12/2012 RIPRISTINO VARIABILI PER MOVIMENTI CON FILTRO = 0 NON SELEZIONARE SPUNTA ALL PRIMO FILTRO


        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Only remembers the scroll position and current row, which DGARidimensiona uses to restore
    ''' the view after the next refresh.
    ''' </summary>
    Private Sub DGADataGrid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGADataGrid1.Click
        On Error Resume Next

        If IsNothing.IsNt(DGADataGrid1.Rows.Count) Then Exit Sub

        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DGADataGrid1.CurrentRow.Index

    End Sub

    ''' <summary>
    ''' Handles clicks on the Sel column only, matched by name in lower case. The value from
    ''' ControllaCheckCell is negated before it is written, so a returned -1 is stored as Sel = 1.
    ''' The row is found by its id cell, and the position is saved before the reload so the same row
    ''' stays selected.
    ''' </summary>
    Private Sub DGADataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGADataGrid1.CellMouseClick
        Dim NC As String
        On Error Resume Next
        Dim SelezioneCella As Integer
        If DGADataGrid1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DGADataGrid1.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub


        NC = DGADataGrid1.Columns(e.ColumnIndex).Name

        Select Case LCase(NC)

            Case "sel"
                SelezioneCella = ControllaCheckCell(DGADataGrid1, e.ColumnIndex)

                PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DGADataGrid1.CurrentRow.Index

                N_riga = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("id").Value
                SelezioneCella = SelezioneCella * -1
                sql = "update " & NomeTabellaArr & " set Sel = " & SelezioneCella
                sql = sql & vbCrLf & " where Id = " & N_riga


                EseguiSqlComm(sql)
                DGACalcolaTotali()
                DGARidimensiona()

        End Select


    End Sub
    ''' <summary>
    ''' Saves the position on every key release. F12 resets row heights. Ctrl+X and Ctrl+Z, after a
    ''' yes from the user, set Sel to 0 or 1 on every row of the work table, including rows with
    ''' zero Curr that the grid does not show, then refresh totals and grid.
    ''' </summary>
    Private Sub DGADataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DGADataGrid1.KeyUp

1:      On Error Resume Next
        If DGADataGrid1 Is Nothing Then Exit Sub
2:
        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DGADataGrid1.CurrentRow.Index


        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = Keys.F12 Then
            DGADataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DGADataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        On Error Resume Next
        If IsNothing.IsNt(DGADataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DGADataGrid1.CurrentRow.Index

5:      If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then

10:         MsgBox(S_InfoCtrlX_UnSelectAll & vbCrLf & S_InfoCtrlZ_SelectAll & vbCrLf)

            ' And is evaluated before Or in the test above, so F3 alone opens this shortcut help,
            ' while the open-bracket key needs Ctrl.
            Exit Sub
        End If

20:     If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
21:         If MsgBox(S_Ask_UnFlagtAll, vbQuestion + vbYesNo) = vbNo Then Exit Sub '  Disattivi tutto ?

22:         Sql = "update " & NomeTabellaArr & " set Sel = 0 "

44:         EseguiSqlComm(sql)
45:         DGACalcolaTotali()
46:         DGARidimensiona()


        End If
52:     If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
53:         If MsgBox(S_Ask_FlagAll, vbQuestion + vbYesNo) = vbNo Then Exit Sub '  Attivi tutto ?
54:         Sql = "update " & NomeTabellaArr & " set Sel = 1 "


55:         EseguiSqlComm(sql)
56:         DGACalcolaTotali()
57:         DGARidimensiona()


        End If
60:     Exit Sub


CtrlA:
77:     MsgBox(Err.Description)
78:     Resume Next

    End Sub


    ''' <summary>
    ''' Enter (13) or Tab (9) in the description is swallowed and moves the focus to DGACommand3
    ''' without clicking it.
    ''' </summary>
    Private Sub DGADescrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DGADescrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            DGACommand3.Focus()
        End If

    End Sub
End Class
