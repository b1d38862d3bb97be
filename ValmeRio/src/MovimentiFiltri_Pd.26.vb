' Handles in-cell editing of the DataGridAICS grid and writes accepted edits back to the database
' through the shared ADODB connection cn. CellBeginEdit records the scroll position, current row,
' transaction number, site and the cell's previous value in form-level fields. CellEndEdit then
' validates the edited column, updates the matching database row and, on rejection, puts the saved
' value back in the cell. CellEndEdit relies on N_transizione, Sede_Passaggio and SalvaValore
' having been set by CellBeginEdit for the same cell, and it clears them again on most exit paths.
' Double-clicking opens the editor only on the editable columns, and grid data errors are silenced
' rather than thrown.
Imports ADODB

Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    '*************************************** Gestori dgv

    Private Sub DataGridAICS_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridAICS.CellBeginEdit

        ' The scroll position and row index are captured before any early exit, so they are stored
        ' even for rows that are not edited further.
        PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
        PosDgvAICS = 0
        PosDgvAICS = DataGridAICS.CurrentRow.Index

        PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
        PosDgvAICS = DataGridAICS.CurrentRow.Index
        ' C_rig gets a copy of the edited row index.
        C_rig = PosDgvAICS

        ' When the IsNothing.IsNt check on the transaction number succeeds, or the number is
        ' negative, the handler leaves before N_transizione, Sede_Passaggio and SalvaValore are
        ' refreshed, so they keep whatever they held before.
        If IsNothing.IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value) Then
            Exit Sub
        Else
            If DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value < 0 Then Exit Sub
        End If

        ' The transaction number and site stored here are what the DataFattura, Datareport and
        ' NumeroFatturaAcquisto updates later use in their WHERE clauses.
        N_transizione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_Passaggio = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

        Dim st = DataGridAICS.Columns(e.ColumnIndex).Name

        ' If reading the column value fails, the error is skipped and SalvaValore keeps its prior
        ' content.
        On Error Resume Next
        ' SalvaValore holds the pre-edit value so that CellEndEdit can restore the cell whenever
        ' an edit is rejected.
        SalvaValore = DataGridAICS.Rows(PosDgvAICS).Cells(st).Value

    End Sub

    Private Sub DataGridAICS_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridAICS.CellEndEdit

        Dim Badg As String
        Dim Lcolumn As String
        Dim Mcolumn As Integer
        Dim Fd1 As ADODB.Recordset
        Dim Ri As Boolean

        If DataGridAICS Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGridAICS.Rows.Count) Then Exit Sub

        ' Rows without an idTransazione are left untouched, because every write below finds its
        ' record by that key or by the transaction number.
        If IsNothing.IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idTransazione").Value) Then
            Exit Sub
        End If
        PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
        PosDgvAICS = DataGridAICS.CurrentRow.Index

        Lcolumn = DataGridAICS.Columns.Item(e.ColumnIndex).Name
        Mcolumn = e.ColumnIndex

        ' The three branches with no body list the editable columns, which go on to the code after
        ' End If. Every other column is handled in the Else branch, and only columns whose names
        ' contain "badge" are saved there.
        If Lcolumn = "Datareport" Or Lcolumn = "Description" Then

        ElseIf Lcolumn = "Ref_Nr" Or Lcolumn = "DataFattura" Or Lcolumn = "NumeroFatturaAcquisto" Then

        ElseIf Lcolumn = "NrRes" Or Lcolumn = "NrPr" Then

        Else
            If LCase(Lcolumn) Like "*badge*" Then

                ' A cleared badge cell is not accepted; the previous value is put back.
                If IsDBNull(DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value) = True Then
                    DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                End If
                Badg = DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value
                Badg = Trim(Badg)

                ' Single quotes in the badge are doubled before being placed in the SQL literal.
                ' For example, O'Neil is sent as O''Neil.
                sql = "select * from contatti where Badge='" & Replace(Badg, "'", "''") & "'"
                Fd1 = rrcd0
                Fd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' A badge that matches no record in contatti is rejected, and the cell gets its
                ' previous value back.
                If Fd1.EOF = True Then
                    DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
                    SalvaValore = ""
                    Fd1.Close()
                    PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
                    PosDgvAICS = 0
                    PosDgvAICS = DataGridAICS.CurrentRow.Index
                    SalvaValore = ""
                    Exit Sub
                End If

                ' The user is shown the contact's company name and asked to confirm. Only a Yes
                ' answer writes the trimmed badge to the PartitaDoppia column with the same name
                ' as the grid column.
                If MsgBox(Fd1.Fields("nomeSocietà").Value & (vbCrLf) & S_AskRimpiazzo, vbYesNo) = MsgBoxResult.Yes Then
                    sql = "Select  " & Lcolumn & " from PartitaDoppia"
                    sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.Fields(0).Value = Badg
                    rrcd1.Update()
                    rrcd1.Close()
                Else
                    DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value = SalvaValore
                    SalvaValore = ""
                    If rrcd1.State = ObjectStateEnum.adStateOpen Then rrcd1.Close()
                End If
                Fd1.Close()
                Fd1 = Nothing

            End If
            ' Every non-badge column outside the editable list, and each badge edit that gets this
            ' far, ends here with the shared state reset and no database write.
            PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
            PosDgvAICS = 0
            PosDgvAICS = DataGridAICS.CurrentRow.Index
            SalvaValore = ""
            N_transizione = 0
            Sede_Passaggio = 0
            Exit Sub
        End If

        Dim LaStr As String = ""
        Dim rspr As Double
        Dim rspesp1 As Double
        Dim Valore As Double


        ' Numeric text is passed through CDbl and CStr before it is stored, so "007" becomes "7".
        ' Ref_Nr and invoice numbers are kept as typed, so their leading zeros are preserved.
        If IsDBNull(DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value) = False Then
            LaStr = DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value
        End If
        ' Ref_Nr and NumeroFatturaAcquisto are excluded from numeric normalisation so that their
        ' text stays as typed.
        If IsNumeric(LaStr) And Lcolumn <> "Ref_Nr" And Lcolumn <> "NumeroFatturaAcquisto" Then
            Valore = CDbl(LaStr)
            LaStr = CStr(Valore)
        End If
        If Lcolumn = "Quantita" Then

            Fd1 = rrcd1
            If IsNothing.IsNt(LaStr) = True Then

                ' An empty quantity clears both Quantita and Prezzo in the table named by
                ' NomeContabilità.
                sql = "Update " & NomeContabilità & " Set Quantita = NULL, Prezzo = NULL"
                sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
                cn.Execute(sql)
                LaStr = ""
                SalvaValore = ""
                Exit Sub
            End If
            sql = "Select  " & Lcolumn & " from " & NomeContabilità & ""
            sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
            Fd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Fd1.Fields(0).Value = LaStr
            Fd1.Update()
            Fd1.Close()
            ' The price is derived as (DareRendiconto + AvereRendiconto) / Quantita. For example,
            ' 100 + 0 over a quantity of 4 gives 25. The next statement sets Prezzo to NULL where
            ' the quantity is zero or null, so no division by zero takes place.
            sql = "Update " & NomeContabilità & " Set Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"
            sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
            sql = sql + vbCrLf + " and not (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)
            sql = "Update " & NomeContabilità & " Set Prezzo = NULL"
            sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
            sql = sql + vbCrLf + " and (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)
            Ridimensiona()
            Exit Sub

        ElseIf Lcolumn = "NrPr" Then

            If IsDBNull(DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value) = True Then
                LaStr = ""
            End If
            ' The NrPr text is cut to its first 20 characters and trimmed before being stored in
            ' the NomeContabilità table.
            Dim SchedaCon As String = Trim(Strings.Left(LaStr, 20))
            Fd1 = rrcd1
            sql = "Select  " & Lcolumn & " from " & NomeContabilità & ""
            sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.Fields(0).Value = SchedaCon
            rrcd1.Update()
            rrcd1.Close()
            Fd1 = Nothing
            rspr = DataGridAICS.Rows(PosDgvAICS).Cells("NumeroTransazione").Value
            rspesp1 = DataGridAICS.Rows(PosDgvAICS).Cells("IdSede").Value
            ' After the write, P_AggiornaNrPr is called with the row's NumeroTransazione and
            ' IdSede.
            P_AggiornaNrPr(rspr, rspesp1)

            SalvaValore = ""
            LaStr = ""
            Exit Sub

        ElseIf Lcolumn = "Datareport" Or Lcolumn = "DataFattura" Then


            ' A date cell cleared to DBNull is not saved; the previous value is restored.
            If IsDBNull(DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value) = True Then
                DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value = SalvaValore
                SalvaValore = ""

                Exit Sub

            End If

            ' When LaStr fails the IsNothing.IsNt check, the handler only resets the shared state
            ' and writes nothing.
            If IsNothing.IsNt(LaStr) = True Then
                PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
                PosDgvAICS = 0
                PosDgvAICS = DataGridAICS.CurrentRow.Index
                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub
            End If

            Val_Data = LaStr
            Formatta_data(Val_Data, Ri)
            ' A date is rejected, and the cell restored, when Formatta_data leaves Ri False while
            ' Val_Data still passes as non-empty.
            If Ri = False And IsNothing.IsNt(Val_Data) = False Then
                DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
                PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
                PosDgvAICS = 0
                PosDgvAICS = DataGridAICS.CurrentRow.Index
                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub

            End If
            If Lcolumn = "DataFattura" Then
                sql = "Update Partitadoppia Set "
                ' The cell is set back to SalvaValore before and after the update. The new invoice
                ' date reaches only the PartitaDoppia rows matched by the transaction number and
                ' site captured in CellBeginEdit.
                DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
                PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
                PosDgvAICS = 0
                PosDgvAICS = DataGridAICS.CurrentRow.Index
                sql = sql & vbCrLf & " DataFattura = " & StringaData(Val_Data)
                sql = sql & vbCrLf & "where Numerotransazione = " & N_transizione
                sql = sql & vbCrLf & "AND IdSede = " & Sede_Passaggio
                cn.Execute(sql)
                DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
                PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
                PosDgvAICS = 0
                PosDgvAICS = DataGridAICS.CurrentRow.Index
                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                RidimensionaAICS()
                Exit Sub
            End If

            Dim DataReport As Object = DataGridAICS.Rows(PosDgvAICS).Cells("dataReport").Value
            Dim DataRegistrazione As Object = DataGridAICS.Rows(PosDgvAICS).Cells("datatransazione").Value
            Dim SedeDare As Object = DataGridAICS.Rows(PosDgvAICS).Cells("IdSedeCompetenza").Value

            Dim ProgettoRip As Object = DataGridAICS.Rows(PosDgvAICS).Cells("IdProgettoRendiconto").Value
            ' A report date can be checked only when the row has a report date, a registration
            ' date, a competence site and a reporting project. If any of them is missing, the edit
            ' is undone.
            If IsNothing.IsNt(DataReport) Or IsNothing.IsNt(DataRegistrazione) Or IsNothing.IsNt(SedeDare) Or IsNothing.IsNt(ProgettoRip) Then

                DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
                PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
                PosDgvAICS = 0
                PosDgvAICS = DataGridAICS.CurrentRow.Index
                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub
            End If
            ' LaDataDefProgetto gives the earliest date allowed for the row's project. A report
            ' date earlier than that date is rejected, even if it is a valid date.
            Dim LaDataDef As Date = LaDataDefProgetto(ProgettoRip)

            If IsDate(DataReport) = False Or IsDate(DataRegistrazione) = False Then
                MsgBox(S_WrongDate, vbCritical)
                DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
                PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
                PosDgvAICS = 0
                PosDgvAICS = DataGridAICS.CurrentRow.Index
                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub
            Else
                If CDate(DataReport) < LaDataDef Then
                    MsgBox(S_WrongDate, vbCritical)
                    DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
                    PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
                    PosDgvAICS = 0
                    PosDgvAICS = DataGridAICS.CurrentRow.Index
                    SalvaValore = ""
                    N_transizione = 0
                    Sede_Passaggio = 0
                    Exit Sub
                End If
            End If
            If Lcolumn = "Datareport" Then
                ' The value written is the grid's report date, which by this point holds the newly
                ' edited value.
                Val_Data = DataReport
                sql = "Update Partitadoppia Set "
                sql = sql & vbCrLf & " Datareport = " & StringaData(Val_Data)
                sql = sql & vbCrLf & "where Numerotransazione = " & N_transizione
                sql = sql & vbCrLf & "AND IdSede = " & Sede_Passaggio
                cn.Execute(sql)
            End If

            ' The Datareport and DataFattura paths that get this far do not exit here. They carry
            ' on through the blocks below, which match none of their column names, and reach the
            ' final reset.
            PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
            PosDgvAICS = 0
            PosDgvAICS = DataGridAICS.CurrentRow.Index
            RidimensionaAICS()
            SalvaValore = ""
            N_transizione = 0
            Sede_Passaggio = 0
        End If

        ' From here on, any runtime error moves on to the next statement. A failed write is
        ' reported and the cell gets its previous value back before the final state reset.
        On Error Resume Next


        If Lcolumn = "Description" Then

            If IsDBNull(DataGridAICS.Rows(PosDgvAICS).Cells(Lcolumn).Value) = True Then
                DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' Descriptions are cut to 60 characters and trimmed. For example, a 75-character entry
            ' is stored as its first 60 characters.
            Dim LaDesc As String = Trim(Strings.Left(LaStr, 60))
            Fd1 = rrcd1
            sql = "Select  " & Lcolumn & " from PartitaDoppia"
            sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.Fields(0).Value = LaDesc
            rrcd1.Update()
            rrcd1.Close()
            Fd1 = Nothing

        End If
        If Lcolumn = "Ref_Nr" Then

            ' Ref_Nr is cut to 50 characters. It keeps its leading zeros, because it skipped the
            ' numeric conversion above.
            Dim LaRef As String = Trim(Strings.Left(LaStr, 50))
            Fd1 = rrcd1
            sql = "Select  " & Lcolumn & " from PartitaDoppia"
            sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If IsDBNull(LaRef) = True Then
                LaRef = ""
            End If
            rrcd1.Fields(0).Value = LaRef
            rrcd1.Update()
            rrcd1.Close()
            Fd1 = Nothing

        End If
        If Lcolumn = "NumeroFatturaAcquisto" Then
            ' The invoice number is cut to 15 characters and its quotes are doubled before being
            ' placed in the SQL literal.
            Dim NumeroFatturaAcquisto As String = Trim(Strings.Left(LaStr, 15))
            sql = "Update Partitadoppia Set "
            sql = sql & vbCrLf & " NumeroFatturaAcquisto = '" & Replace(NumeroFatturaAcquisto, "'", "''") & "'"
            sql = sql & vbCrLf & "where Numerotransazione = " & N_transizione
            sql = sql & vbCrLf & "AND IdSede = " & Sede_Passaggio
            cn.Execute(sql)
        End If
        If (Lcolumn = "NrRes") Or (Lcolumn = "NrPr") Then
            Fd1 = rrcd1
            sql = "Select  " & Lcolumn & " from PartitaDoppia"
            sql = sql + vbCrLf + " where  idTransazione=" & DataGridAICS.Rows(PosDgvAICS).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.Fields(0).Value = LaStr
            rrcd1.Update()
            rrcd1.Close()
            Fd1 = Nothing
        End If
        ' Any error raised since On Error Resume Next is reported in a message box. The cell gets
        ' its previous value back, and a recordset left open by the failed write is closed.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Critical)
            DataGridAICS.Rows(PosDgvAICS).Cells(Mcolumn).Value = SalvaValore
            If rrcd1.State <> ObjectStateEnum.adStateClosed Then rrcd1.Close()
            Err.Clear()
        End If
        ' The final reset clears the values captured by CellBeginEdit, so a later edit cannot
        ' reuse them.
        PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
        PosDgvAICS = 0
        PosDgvAICS = DataGridAICS.CurrentRow.Index
        SalvaValore = ""
        N_transizione = 0
        Sede_Passaggio = 0
    End Sub

    ''' <summary>
    ''' The editor opens only on the same columns that CellEndEdit accepts. On any other column, a
    ''' double-click does nothing.
    ''' </summary>
    Private Sub DataGridAICS_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridAICS.CellDoubleClick
        Dim LaColonna As String = DataGridAICS.Columns.Item(e.ColumnIndex).Name
        If LaColonna = "Datareport" Or LaColonna = "Description" Then
            DataGridAICS.BeginEdit(True)
        ElseIf LaColonna = "Ref_Nr" Or LaColonna = "DataFattura" Or LaColonna = "NumeroFatturaAcquisto" Then
            DataGridAICS.BeginEdit(True)
        ElseIf LaColonna = "NrRes" Or LaColonna = "NrPr" Then
            DataGridAICS.BeginEdit(True)
        ElseIf LCase(LaColonna) Like "*badge*" Then
            DataGridAICS.BeginEdit(True)
        End If
    End Sub

    Private Sub DataGridAICS_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridAICS.DataError

        Dim ty As String = e.ToString
        ' Setting ThrowException to False stops the grid from raising an exception when a cell
        ' value cannot be converted or displayed.
        e.ThrowException = False

    End Sub

End Class
