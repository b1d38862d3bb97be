' Saves edits made in the DataGrid2 cells of a double-entry transaction form to the PartitaDoppia
' table over the shared ADODB connection cn. CellEndEdit sorts the edited column into one of three
' groups. Reference columns are put back to SalvaValore, most unlisted columns are ignored, and
' the editable columns are checked and written. Single-row writes go through the shared recordset
' rrcd1, keyed by the row's idTransazione. Date and purchase-invoice edits go through UPDATE
' statements that cover the whole transaction. After a write, the layout and balance are
' recalculated; double-clicking a row reloads the form's detail view for it.
Imports ADODB
Partial Friend Class M_Partitadoppia_errori
    Inherits System.Windows.Forms.Form

    Public WithEvents TestoBadge As System.Windows.Forms.TextBox
    Public WithEvents DcBItem As System.Windows.Forms.ComboBox


    Private Sub DataGrid2_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit
        Dim Conv_Ok As Boolean

        If DataGrid2 Is Nothing Then Exit Sub

        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' Every write below is keyed on this row's idTransazione, so a row that IsNt flags there
        ' is left alone.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then
            Exit Sub
        End If


        ' PosDgv1 holds the edited row index, and the rest of the handler addresses the row
        ' through it.
        PosDgv1 = DataGrid2.CurrentRow.Index
        Dim nome_colonna As String

        nome_colonna = DataGrid2.Columns(e.ColumnIndex).Name
        Dim ColumnIndex As Integer
        ColumnIndex = e.ColumnIndex
        ' For the columns tested up to the Continua1 jumps, the typed value is not saved: the cell
        ' is set back to SalvaValore, and SalvaValore is cleared so it cannot carry over to the
        ' next edit.
        If nome_colonna Like "budgetitem" Then
            DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If nome_colonna Like "NomeConto" Then
            DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If nome_colonna Like "idContatto " Then
            DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If nome_colonna Like "idsedecompetenza" Then
            DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        If nome_colonna Like "idconto" Or nome_colonna Like "IdValuta" Or nome_colonna Like "idprogetto" Or nome_colonna Like "idProgettoRendiconto" Then
            DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If nome_colonna Like "Idprogettoadmin" Or nome_colonna Like "Badge " Then
            DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If nome_colonna Like "badge" Then
            DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        ' The columns that jump to Continua1 are the only ones written to the database; any other
        ' column falls through to the Exit Sub before the label.
        If nome_colonna Like "Description" Or nome_colonna Like "NrPr" Or nome_colonna Like "Quantita" Then
            GoTo Continua1
        End If

        If nome_colonna Like "Ref_Nr" Then
            GoTo Continua1
        End If

        If nome_colonna Like "ImportoDepositi" Then
            GoTo Continua1
        End If

        If nome_colonna Like "ImportoPrelievi" Then
            GoTo Continua1
        End If

        If nome_colonna Like "euroDepositi" Then
            GoTo Continua1
        End If

        If nome_colonna Like "euroPrelievi" Then
            GoTo Continua1
        End If

        If nome_colonna Like "DataReport" Then
            GoTo Continua1
        End If


        If nome_colonna Like "numerofatturaacquisto" Then
            GoTo Continua1
        End If

        If nome_colonna Like "DataFattura" Then
            GoTo Continua1
        End If
        If nome_colonna Like "NrRes" Then
            GoTo Continua1
        End If

        ' Editing Definito saves nothing; it just resets the row position to 0.
        If nome_colonna Like "Definito" Then
            PosDgv1 = 0
            Exit Sub
        End If


        Exit Sub
Continua1:
        Dim Campovariante As String
        Dim ErroreQuantita As Exception = Nothing

        ' For Quantita, an entry that IsNt flags is stored as SQL NULL directly; anything else is
        ' written through the recordset.
        If nome_colonna = "Quantita" Then
            Campovariante = DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value
            If IsNt(Campovariante) Then

                sql = " Update PartitaDoppia SET " & nome_colonna & " = NULL"
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                cn.Execute(sql)
                SalvaValore = ""
                Exit Sub
            End If
            Dim rrcd As Recordset
            rrcd = rrcd1
            sql = "Select  " & nome_colonna & " from PartitaDoppia "
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            ' Errors from here to the reset are routed to Quantita_Errore, which closes rrcd1 and
            ' rethrows, so the recordset is never left open.
            On Error GoTo Quantita_Errore
            ' The keyset cursor with pessimistic locking gives an updatable single-row recordset,
            ' and Fields(0) is the selected column.
            rrcd.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd.Fields(0).Value = DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value
            rrcd.Update()
            rrcd.Close()
            On Error GoTo 0
            rrcd = Nothing
        End If

        ' A cell emptied to DBNull is treated as a cancelled edit and restored.
        If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value) Then
            DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        Dim VEr_Stringa As String
        VEr_Stringa = ""
        VEr_Stringa = DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value
        ' A numeric entry outside the text columns is normalised by converting it to Double and
        ' back under the current culture. For example, "007" is saved as "7".
        If IsNumeric(VEr_Stringa) And Not (nome_colonna Like "Description" Or nome_colonna Like "Ref_Nr" Or nome_colonna Like "NrPr" Or nome_colonna Like "NumeroFatturaAcquisto") Then
            Dim vv As Double = VEr_Stringa
            VEr_Stringa = vv
        End If

        If nome_colonna Like "Datareport" Or nome_colonna Like "DataFattura" Then

            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value) Then
                DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            If IsNt(VEr_Stringa) Then
                DataGrid2.Rows(PosDgv1).Cells(nome_colonna).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If


            ' Formatta_data reports through Conv_Ok; a failed conversion of non-empty text puts
            ' the old value back.
            Val_Data = VEr_Stringa
            Formatta_data(Val_Data, Conv_Ok)
            If Conv_Ok = False And Not IsNt(Val_Data) Then
                DataGrid2.Rows(PosDgv1).Cells(ColumnIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            Dim DataReport_testo As String
            ' Validation always uses the row's dataReport cell, even when DataFattura was the
            ' column edited, and it needs the site and project values to be set.
            DataReport_testo = DataGrid2.Rows(PosDgv1).Cells("dataReport").Value
            If IsNt(DataReport_testo) Or IsNt(C_SedeCompetenza) Or IsNt(C_ProgettoRendiconto) Then
                DataGrid2.Rows(PosDgv1).Cells(ColumnIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            If Not (IsDate(DataReport_testo)) Then
                MsgBox(S_WrongDate, vbCritical)
                DataGrid2.Rows(PosDgv1).Cells(ColumnIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            ' The report date is checked against the form's Data date twice: once for the current
            ' project and site, then with project 0 for the global site. Either failure shows
            ' S_WrongDate and reverts the cell.
            If ControllaDate(CDate(Data.Text), CDate(DataReport_testo), C_ProgettoRendiconto, C_SedeCompetenza) = False Then
                MsgBox(S_WrongDate, vbCritical)
                DataGrid2.Rows(PosDgv1).Cells(ColumnIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If


            If ControllaDate(CDate(Data.Text), CDate(DataReport_testo), 0, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, vbCritical)
                DataGrid2.Rows(PosDgv1).Cells(ColumnIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If


            If nome_colonna Like "DataFattura" Then
                DataFattura.Text = VEr_Stringa
                ' This UPDATE targets every PartitaDoppia row with the same NumeroTransazione and
                ' idsede, not just the edited row, so all lines of the transaction share one
                ' invoice date.
                sql = "Update PartitaDoppia Set "
                sql = sql & vbCrLf & " DataFattura = " & StringaData(Val_Data)
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " partitadoppia.NumeroTransazione=" & N_transizione
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " partitadoppia.idsede=" & Sede_Passaggio

                cn.Execute(sql)
            End If

            If nome_colonna Like "Datareport" Then
                ' Datareport is written from the cell's text, and as with DataFattura the UPDATE
                ' covers the whole transaction.
                Val_Data = DataReport_testo
                Data_report.Text = VEr_Stringa
                sql = "Update PartitaDoppia Set "
                sql = sql & vbCrLf & " Datareport = " & StringaData(Val_Data)
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " partitadoppia.NumeroTransazione=" & N_transizione
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " partitadoppia.idsede=" & Sede_Passaggio
                cn.Execute(sql)

            End If
        End If

        ' From this point failed database calls are skipped rather than raised, so a failed Open
        ' or Update still lets the handler reach the recalculation at the end.
        On Error Resume Next
        If nome_colonna Like "Description" Then
            ' Text is cut to 60 characters before trimming; for example, a 75-character
            ' description keeps its first 60, minus any trailing spaces.
            Val_Data = Trim(Microsoft.VisualBasic.Left(VEr_Stringa, 60))
            Dim rrcd As Recordset

            rrcd = rrcd1
            sql = "Select  " & nome_colonna & " from PartitaDoppia"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd.Fields(0).Value = Val_Data
            rrcd.Update()
            rrcd.Close()
            rrcd = Nothing
        End If
        If nome_colonna Like "Ref_Nr" Then
            ' Ref_Nr keeps at most 50 characters and NrPr, below, at most 20; both are written to
            ' the single edited row.
            Val_Data = Trim(Microsoft.VisualBasic.Left(VEr_Stringa, 50))
            Dim rrcd As Recordset

            rrcd = rrcd1
            sql = "Select  " & nome_colonna & " from PartitaDoppia"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If IsDBNull(Val_Data) Then Val_Data = ""
            rrcd.Fields(0).Value = Val_Data
            rrcd.Update()
            rrcd.Close()
            rrcd = Nothing

        End If
        If nome_colonna Like "NrPr" Then
            Val_Data = Trim(Microsoft.VisualBasic.Left(VEr_Stringa, 20))
            Dim rrcd As Recordset

            rrcd = rrcd1
            sql = "Select  " & nome_colonna & " from PartitaDoppia"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If IsDBNull(Val_Data) Then Val_Data = ""
            rrcd.Fields(0).Value = Val_Data
            rrcd.Update()
            rrcd.Close()
            rrcd = Nothing
        End If

        If nome_colonna Like "NumeroFatturaAcquisto" Then
            ' The invoice number keeps at most 15 characters. Single quotes are doubled for the
            ' SQL literal, so A'B is sent as 'A''B'. The change is applied to the whole
            ' transaction, like the date columns.
            Val_Data = Trim(Microsoft.VisualBasic.Left(VEr_Stringa, 15))
            sql = "Update PartitaDoppia  Set "

            sql = sql & vbCrLf & " NumeroFatturaAcquisto = '" & Replace(Val_Data, "'", "''") & "'"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " partitadoppia.NumeroTransazione=" & N_transizione
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " partitadoppia.idsede=" & Sede_Passaggio

            cn.Execute(sql)

        End If


        ' NrRes and the four amount columns are written as VEr_Stringa, which the numeric step
        ' above has already normalised.
        If nome_colonna Like "NrRes" Then

            Dim rrcd As Recordset
            rrcd = rrcd1
            sql = "Select  " & nome_colonna & " from PartitaDoppia"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd.Fields(0).Value = VEr_Stringa
            rrcd.Update()
            rrcd.Close()
            rrcd = Nothing

        End If
        If nome_colonna Like "ImportoDepositi" Or nome_colonna Like "ImportoPrelievi" Or nome_colonna Like "euroDepositi" Or nome_colonna Like "euroPrelievi" Then
            Dim rrcd As Recordset
            rrcd = rrcd1
            sql = "Select  " & nome_colonna & " from PartitaDoppia"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd.Fields(0).Value = VEr_Stringa
            rrcd.Update()
            rrcd.Close()
            rrcd = Nothing
        End If
        ' Each path that reaches here has saved a value, so the layout and the balance are
        ' refreshed before SalvaValore is cleared.
        Ridimensiona()
        Calcola_balance()
        SalvaValore = ""
        Exit Sub

Quantita_Errore:
        ' The exception is captured before Resume, because Resume clears the Err state.
        ErroreQuantita = Err.GetException()
        Resume Quantita_Chiudi
Quantita_Chiudi:
        On Error Resume Next
        ' rrcd refers to the same object as rrcd1, so cancelling and closing rrcd1 releases the
        ' row opened for Quantita; errors are ignored here in case it never opened.
        rrcd1.CancelUpdate()
        rrcd1.Close()
        On Error GoTo 0
        ' The original exception is thrown again so the caller sees why the Quantita write failed.
        Throw ErroreQuantita

    End Sub
    Private Sub DataGrid2_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError
        Dim Errore As String


        Errore = e.ToString
        ' Setting ThrowException to False stops the grid from raising its own exception or dialog
        ' when a cell value cannot be formatted or parsed.
        e.ThrowException = False

    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If DataGrid2 Is Nothing Then Exit Sub
        On Error Resume Next

        ' 123 is Keys.F12. It sets the height of the rows shown and of rows the grid creates later.
        If KeyCode = 123 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

    End Sub

    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick

        If IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If

        On Error Resume Next

        ' The scroll position and current row are saved into PosStart1 and PosDgv1 before
        ' Visualizza runs.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index
        Me.Cursor = Cursors.AppStarting
        ' The option, badge text and DataCombo2 text are reset before the view is rebuilt.
        Option12.Checked = True
        TestoBadge.Text = ""

        DataCombo2.Text = ""
        ' Visualizzazione is True only while Visualizza runs, which lets other code tell this
        ' reload apart from user input.
        Visualizzazione = True
        Visualizza()
        Me.Cursor = Cursors.Default
        DcBItem.Focus()
        Visualizzazione = False

    End Sub
End Class
