' Maintains a work table of exchange-difference rows, named by NomeTabellaUFC, and shows its
' totals on the form. CalcolaTotaliGDC fills NULL amounts with zero, deletes rows whose amounts
' are all zero, derives the giroconto columns and writes summed totals into text boxes. A click on
' a grid "Sel" cell writes the checkbox value back to the row with the same IdTransazione, then
' reloads the grid and recomputes the totals. Command84 checks the date range and picks a balance
' report by whether C_Progetto and/or C_Sede are set.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Errors are ignored through the delete. After that they jump to L0, which shows the message
    ''' and resumes at the next statement, so one failed update does not stop the remaining steps.
    ''' </summary>
    Private Sub CalcolaTotaliGDC()
        On Error Resume Next
        Dim TotDiff As Double
        ' The NULL-to-zero updates must run first: the delete below and the subtraction only work
        ' on zeros, and a row holding NULL would fail "= 0" and survive the delete.
        sql = "UPDATE  " & NomeTabellaUFC & "  SET AperturaFondo =   0 where AperturaFondo IS NULL "
        EseguiSqlComm(sql)
        sql = "UPDATE  " & NomeTabellaUFC & "  SET VariazioneFondo =   0 where VariazioneFondo IS NULL "
        EseguiSqlComm(sql)
        sql = "UPDATE  " & NomeTabellaUFC & "  SET FondoDiffCambio =   0 where FondoDiffCambio IS NULL "
        EseguiSqlComm(sql)
        sql = "UPDATE  " & NomeTabellaUFC & "  SET OneriDiffCambio =  0 where OneriDiffCambio IS NULL "
        EseguiSqlComm(sql)
        sql = "UPDATE  " & NomeTabellaUFC & "  SET ProventiDiffCambio =   0 where ProventiDiffCambio IS NULL "
        EseguiSqlComm(sql)
        ' Example: Oneri 120 and Proventi 50 give DiffCambioEsercizio 70.
        sql = "UPDATE  " & NomeTabellaUFC & "  SET DiffCambioEsercizio =  OneriDiffCambio - ProventiDiffCambio"
        EseguiSqlComm(sql)
        sql = "UPDATE  " & NomeTabellaUFC & "  SET DiffCambiNonReal =  0 WHERE DiffCambiNonReal IS NULL"
        EseguiSqlComm(sql)

        ' Drops only rows where all four amounts are zero.
        sql = "delete from " & NomeTabellaUFC & " where"
        sql = sql & vbCrLf & " OneriDiffCambio = 0 "
        sql = sql & vbCrLf & " and ProventiDiffCambio = 0"
        sql = sql & vbCrLf & " and FondoDiffCambio = 0"
        sql = sql & vbCrLf & " and DiffCambiNonReal = 0"
        EseguiSqlComm(sql)
        On Error GoTo L0

        sql = "UPDATE  " & NomeTabellaUFC & "  SET"
        sql = sql & vbCrLf & " ProvGiroconto=0 "

        cn.Execute(sql)


        sql = "UPDATE  " & NomeTabellaUFC & "  SET"
        sql = sql & vbCrLf & " ProvGiroconto =  0"
        cn.Execute(sql)


        ' A negative unrealized difference becomes a positive giroconto balance, e.g. -30 gives
        ' 30. A positive one gives 0. Rows at exactly 0 keep their value unless it is NULL, which
        ' the third update sets to 0.
        sql = "UPDATE  " & NomeTabellaUFC & "  SET"
        sql = sql & vbCrLf & " SaldoGiroconto = DiffCambiNonReal*-1 where DiffCambiNonReal < 0"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaUFC & "  SET"
        sql = sql & vbCrLf & " SaldoGiroconto =0 where DiffCambiNonReal> 0"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaUFC & "  SET"
        sql = sql & vbCrLf & " SaldoGiroconto =0 where SaldoGiroconto IS NULL"
        cn.Execute(sql)


        TotDiff = 0

        ' The displays are reset to 0.00 first, so an empty table or a NULL sum shows zero instead
        ' of an earlier value.
        Text41.Text = FormatNumber(0, 2)
        VFdoRischiCambioP1.Text = FormatNumber(0, 2)
        SCambioP1.Text = FormatNumber(0, 2)
        SCambioA1.Text = FormatNumber(0, 2)
        DifC1.Text = FormatNumber(0, 2)

        sql = sql & vbCrLf & " ,  0"
        With rrcd1
            sql = "select sum(OneriDiffCambio) as Saldo from " & NomeTabellaUFC
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("Saldo").Value) Then
                    TotDiff = .Fields("Saldo").Value
                    SCambioP1.Text = FormatNumber(.Fields("Saldo").Value, 2)
                End If
            End If
            .Close()
        End With

        sql = sql & vbCrLf & " ,  0"

        sql = sql & vbCrLf & " ,  0 "


        With rrcd1
            sql = "select sum(DiffCambiNonReal) as Saldo from " & NomeTabellaUFC
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("Saldo").Value) Then
                    ' TotDiff is the Oneri sum minus the unrealized sum, e.g. 500 - 200 = 300,
                    ' shown in DifC1. If the second sum is NULL, DifC1 shows the Oneri sum alone.
                    TotDiff = TotDiff - .Fields("saldo").Value
                    VDiffiCambiNr.Text = FormatNumber(.Fields("Saldo").Value, 2)
                End If
            End If
            .Close()
        End With


        DifC1.Text = FormatNumber(TotDiff, 2)

        With rrcd1
            sql = "select sum(FondoDiffCambio) as Saldo from " & NomeTabellaUFC
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("Saldo").Value) Then
                    VFdoRischiCambioP1.Text = FormatNumber(.Fields("Saldo").Value, 2)
                End If
            End If
            .Close()
        End With


        With rrcd1
            ' Only rows ticked in the Sel column count toward Text41.
            sql = "select sum(SaldoGiroconto) as Saldo from " & NomeTabellaUFC
            sql = sql & vbCrLf & " WHERE Sel = 1 "

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("Saldo").Value) Then
                    Text41.Text = FormatNumber(.Fields("Saldo").Value, 2)
                End If
            End If
            .Close()
        End With
        Cursor = Cursors.Default
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' A header click, which can re-sort the grid, clears the saved row position.
    ''' </summary>
    Private Sub DataGridDiffC_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridDiffC.ColumnHeaderMouseClick
        PosDgvDCPO1 = 0

    End Sub

    Private Sub DataGridDiffC_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridDiffC.CellMouseClick
        On Error Resume Next

        If DataGridDiffC Is Nothing Then Exit Sub
        ' Leaves when the grid has no rows or is missing, and on header clicks (RowIndex -1).
        If IsNt(DataGridDiffC.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        Dim NomeColonna As String
        Dim controllo As Integer
        With DataGridDiffC

            NomeColonna = .Columns(e.ColumnIndex).Name
            Select Case NomeColonna
                Case "Sel", "SaldoGiroconto"

                    ' A SaldoGiroconto click only opens the cell for editing. The table and the
                    ' totals are left untouched.
                    If NomeColonna = "SaldoGiroconto" Then
                        DataGridDiffC.BeginEdit(True)
                        Exit Sub
                    Else

                        controllo = ControllaCheckCell(DataGridDiffC, e.ColumnIndex)
                        ' Scroll and row positions are saved before RidimensionaDataGridDiffC
                        ' rebuilds the grid.
                        PosStartDCPO1 = DataGridDiffC.FirstDisplayedScrollingRowIndex
                        PosDgvDCPO1 = DataGridDiffC.CurrentRow.Index
                        x = PosDgvDCPO1
                        y = PosStartDCPO1

                        N_RigaGDC = DataGridDiffC.Rows(DataGridDiffC.CurrentRow.Index).Cells("IdTransazione").Value

                        ' A negative result from ControllaCheckCell is stored as 1.
                        If controllo < 0 Then controllo = 1

                        ' Here NomeColonna is "Sel", so this sets that row's Sel flag in the work
                        ' table.
                        sql = "update " & NomeTabellaUFC & " set " & NomeColonna & "  = " & controllo
                        sql = sql & vbCrLf & "  where IdTransazione = " & N_RigaGDC
                        EseguiSqlComm(sql)

                    End If

                    ' The grid is reloaded before the totals are recomputed, so the Sel = 1 total
                    ' includes the change just written.
                    RidimensionaDataGridDiffC()
                    CalcolaTotaliGDC()


            End Select
        End With
    End Sub

    ''' <summary>
    ''' Builds and opens a balance report in Euro for the entered date range.
    ''' </summary>
    Private Sub Command84_Click(sender As Object, e As EventArgs) Handles Command84.Click
        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto())
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto())
            DataInizio.Focus()
            Exit Sub
        End If


        ' A non-date entry only moves focus to the field, without a message.
        If Not IsDate(DataInizio.Text) Then DataInizio.Focus() : Exit Sub
        If Not IsDate(DataFine.Text) Then DataFine.Focus() : Exit Sub

        Cursor = Cursors.WaitCursor
        ' With a project set, the project report is used, in its Hq variant when a sede is also
        ' set. With only a sede, the sede report is used. With neither, the balance tables are
        ' rebuilt and loaded, and links are refreshed, before the report opens.
        If Not IsNt(C_Progetto) Then

            StampaBilancioProgettoValuta(DataInizio.Text, DataFine.Text, C_Progetto, "Euro", False)

            Label12.Visible = False

            If Not IsNt(C_Sede) Then
                AccessReport(Percorso_db, "BilancioPrNoValHq", 2)
            Else
                AccessReport(Percorso_db, "BilancioPrNoVal", 2)
            End If

        Else
            If Not IsNt(C_Sede) Then

                StampaBilancioBisValuta(DataInizio.Text, DataFine.Text, C_Sede, "Euro", False)
                AccessReport(Percorso_db, "BilancioHqNoval", 2)

            Else
                CreaTabellaBilanci()

                CaricaValoriBilanci("Euro", DataInizio.Text, DataFine.Text, False, Check3.CheckState, False, 0, C_Progetto, C_Sede, 0, 0, True)


                Call RefreshLinks()
                AccessReport(Percorso_db, "BilancioNoval", 2)
            End If
        End If
        ' Restores the cursor set to wait above. The early validation exits return before the
        ' cursor changes.
        Cursor = Cursors.Default
    End Sub


End Class
