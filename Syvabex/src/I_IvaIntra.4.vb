' Handles cell edits and row deletion in the DataGrid2 grid of the I_IvaIntra form, writing each
' accepted change straight to the database over the shared ADO connection cn. When a cell edit
' ends, lookup-style columns are reset to the value in SalvaValore, while editable columns are
' normalised, checked and saved either to the NomeContabilità table (Quantita, NrPr) or to the
' NomeTemp table; totals and layout are then refreshed. SalvaValore, PosDgv1, sql and rrcd1 are
' form-level state shared with other handlers. Every rejected edit writes SalvaValore back into
' the cell and then clears it, so it is expected to hold the cell's value from before the edit.
' Deleting a row removes it from the TempLgg table named with NomePc, recomputes contra entries
' and totals, and then either offers to save a balanced entry or prepares the form for a new one.
Partial Class I_IvaIntra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Routes the finished edit by column name, then checks, saves and refreshes. None of the
    ''' patterns compared with Like contain wildcards, so each one matches a single whole column
    ''' name, with case handled according to the Option Compare setting.
    ''' </summary>
    Private Sub DataGrid2_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit

        Dim convalida As Boolean


        If DataGrid2 Is Nothing Then Exit Sub


        ' With no rows, or a current row that has no idTransazione, there is no database record to
        ' update, so the edit is dropped unsaved.
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub


        ' PosDgv1 stays set after the handler returns, so it also records for other code which row
        ' was last edited.
        PosDgv1 = DataGrid2.CurrentRow.Index
        Dim NomeColonna As String = DataGrid2.Columns(e.ColumnIndex).Name

        Dim PosCol As Integer = e.ColumnIndex

        ' Lookup and key columns are not saved from here: whatever was typed is replaced by the
        ' saved value, so these cells effectively cannot be edited by hand.
        If NomeColonna Like "budgetitem" Then
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""

            Exit Sub

        End If
        If NomeColonna Like "NomeConto" Then
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub

        End If
        If NomeColonna Like "idContatto " Then
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub

        End If
        If NomeColonna Like "idsedecompetenza" Then
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub

        End If
        If NomeColonna Like "idconto" Or NomeColonna Like "IdValuta" Or NomeColonna Like "idprogetto" Or NomeColonna Like "idProgettoRendiconto" Then
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub

        End If

        If NomeColonna Like "Idprogettoadmin" Or NomeColonna Like "Badge " Then
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        If NomeColonna Like "badge" Then
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        ' Columns named in this chain, and any name not listed, fall through to be saved. Only
        ' "Definito" leaves here, after resetting PosDgv1 to 0.
        If NomeColonna Like "tassoCambio" Then

        Else
            If NomeColonna Like "Description" Then
            Else
                If NomeColonna Like "Ref_Nr" Then
                Else
                    If NomeColonna Like "ImportoDepositi" Then
                    Else
                        If NomeColonna Like "ImportoPrelievi" Then
                        Else
                            If NomeColonna Like "euroDepositi" Then
                            Else
                                If NomeColonna Like "euroPrelievi" Then
                                Else
                                    If NomeColonna Like "DataReport" Then
                                    Else
                                        If NomeColonna Like "numerofatturaacquisto" Then
                                        Else
                                            If NomeColonna Like "DataFattura" Then
                                            Else
                                                If NomeColonna Like "NrRes" Or NomeColonna = "NrPr" Then
                                                Else
                                                    If NomeColonna Like "Definito" Then PosDgv1 = 0 : Exit Sub
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If




        Dim ValoreCella As String = ""
        Dim ValoreCellaDbl As Double

        ' A DBNull cell leaves ValoreCella empty. A numeric text is passed through Double and back
        ' to text, so "007" is saved as "7", using the current culture's number format.
        If Not IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then ValoreCella = DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value
        If IsNumeric(ValoreCella) Then
            ValoreCellaDbl = CDbl(ValoreCella)
            ValoreCella = ValoreCellaDbl
        End If

        Dim NrDbl As Double

        If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) = False Then
            ValoreCella = DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value

            If IsNumeric(ValoreCella) Then
                NrDbl = CDbl(ValoreCella)
                ValoreCella = NrDbl
            End If


        End If

        ' Quantita is saved to NomeContabilità, not NomeTemp, and Prezzo is recomputed from it in
        ' the same step.
        If NomeColonna = "Quantita" Then

            Dim rst1 As ADODB.Recordset

            rst1 = rrcd1
            ' Clearing the quantity also clears the price, because a unit price cannot be derived
            ' without a quantity.
            If IsNt(ValoreCella) Then
                sql = "Update " & NomeContabilità & " Set Quantita = NULL, Prezzo = NULL"
                sql &= vbCrLf & " where  idTransazione="
                sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                cn.Execute(sql)
                ValoreCella = ""
                SalvaValore = ""
                Exit Sub
            End If


            ' Writes the new value through a keyset recordset with pessimistic locking. Selecting
            ' only the edited column makes Fields(0) that column.
            sql = "Select  " & NomeColonna & " from " & NomeContabilità & ""
            sql &= vbCrLf & " where  idTransazione="
            sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rst1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            rst1.Fields(0).Value = ValoreCella
            rst1.Update()

            rst1.Close()

            ' Example: DareRendiconto 100, AvereRendiconto 0 and Quantita 4 give Prezzo 25. The
            ' filter skips a zero or NULL quantity, so there is no division by zero.
            sql = "Update " & NomeContabilità & " Set Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"
            sql &= vbCrLf & " where  idTransazione="
            sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            sql &= vbCrLf & " and not (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)

            ' Covers the rows skipped by the previous update, so a zero quantity never leaves an
            ' old price behind.
            sql = "Update " & NomeContabilità & " Set Prezzo = NULL"
            sql &= vbCrLf & " where  idTransazione="
            sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            sql &= vbCrLf & " and (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)

            Ridimensiona()
            Exit Sub

        End If

        ' NrPr is optional: an empty cell is saved as an empty string rather than being rejected.
        If NomeColonna = "NrPr" Then
            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then   ' è facoltativo
                ValoreCella = ""
            End If

            Dim rst1 As ADODB.Recordset
            Dim VValore As String = ""
            ' Trimmed after being cut to its first 20 characters.
            VValore = Trim(Strings.Left(ValoreCella, 20))
            rst1 = rrcd1

            sql = "Select  " & NomeColonna & " from " & NomeContabilità & ""
            sql &= vbCrLf & " where  idTransazione="
            sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rst1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            rst1.Fields(0).Value = VValore
            rst1.Update()

            rst1.Close()
            rst1 = Nothing

            ' After the row is saved, P_AggiornaNrPr receives the row's transaction number and
            ' site id.
            Dim N As Double = DataGrid2.Rows(PosDgv1).Cells("NumeroTransazione").Value
            Dim S_sede As Double = DataGrid2.Rows(PosDgv1).Cells("IdSede").Value
            P_AggiornaNrPr(N, S_sede)


            SalvaValore = ""
            ValoreCella = ""
        Else
            ' Every other column rejects a DBNull cell by putting back the pre-edit value.
            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then
                DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            If NomeColonna Like "Datareport" Or NomeColonna Like "DataFattura" Then
                If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then
                    DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                Else

                    If IsNt(ValoreCella) Then
                        DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                        SalvaValore = ""
                        Exit Sub
                    End If
                    Val_Data = ValoreCella
                    ' Formatta_data sets convalida. A value that fails validation and is not empty
                    ' is rejected.
                    Formatta_data(Val_Data, convalida)

                    If convalida = False And IsNt(Val_Data) = False Then
                        DataGrid2.Rows(PosDgv1).Cells(PosCol).Value = SalvaValore
                        SalvaValore = ""
                        Exit Sub

                    End If

                    Dim DatadaveriferB As String = ""
                    If Not IsDBNull(DataGrid2.Rows(PosDgv1).Cells("dataReport").Value) Then DatadaveriferB = DataGrid2.Rows(PosDgv1).Cells("dataReport").Value

                    ' A date is only checked when the report date, the competence site and the
                    ' reporting project are all present; otherwise the edit is undone.
                    Dim sedecompetenza As Double = C_SedeCompetenza
                    Dim progettorendiconto As Double = C_ProgettoRendiconto
                    If IsNt(DatadaveriferB) Or IsNt(sedecompetenza) Or IsNt(progettorendiconto) Then

                        DataGrid2.Rows(PosDgv1).Cells(PosCol).Value = SalvaValore
                        SalvaValore = ""
                        Exit Sub
                    End If


                    If IsDate(DatadaveriferB) = False Then ' controllo correttezza  data fattura con le date definitive + progetto
                        ' messaggio data errata
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        DataGrid2.Rows(PosDgv1).Cells(PosCol).Value = SalvaValore
                        SalvaValore = ""
                        Exit Sub
                    End If


                    ' The date in the Data text box and the row's report date are checked with
                    ' ControllaDate twice: first against the reporting project and site, then in
                    ' reverse order against project 0 and Id_SedeGlobale. Both checks must pass.
                    Dim d1 As Date = CDate(Data.Text)
                    Dim d2 As Date = CDate(DatadaveriferB)

                    If ControllaDate(d1, d2, progettorendiconto, sedecompetenza) = False Then
                        ' messaggio data errata
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        DataGrid2.Rows(PosDgv1).Cells(PosCol).Value = SalvaValore
                        SalvaValore = ""
                        Exit Sub
                    End If


                    d2 = CDate(Data.Text)

                    d1 = CDate(DatadaveriferB)
                    Dim Idprogettoglobale As Double = 0


                    If ControllaDate(d2, d1, Idprogettoglobale, Id_SedeGlobale) = False Then
                        ' messaggio data errata
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        DataGrid2.Rows(PosDgv1).Cells(PosCol).Value = SalvaValore
                        SalvaValore = ""
                        Exit Sub
                    End If

                    If NomeColonna Like "DataFattura" Then

                        DataFattura.Text = ValoreCella
                        ' The UPDATE has no WHERE clause, so every row of NomeTemp gets this date,
                        ' matching the single value shown in the DataFattura text box.
                        sql = "Update " & NomeTemp & " Set "
                        sql &= vbCrLf & " DataFattura = " & StringaData(Val_Data)
                        cn.Execute(sql)
                    End If

                    If NomeColonna Like "Datareport" Then
                        ' For the report date, the value saved is the row's dataReport cell read
                        ' above, not the formatted Val_Data.
                        Val_Data = DatadaveriferB
                        Data_report.Text = ValoreCella
                        sql = "Update " & NomeTemp & " Set "
                        sql &= vbCrLf & " Datareport = " & StringaData(Val_Data)
                        cn.Execute(sql)
                    End If
                End If
            End If


            ' From here to the end of the handler, runtime errors in the saves are skipped
            ' silently and execution carries on with the next statement.
            On Error Resume Next

            If NomeColonna Like "Description" Then
                ' Description is cut to 60 characters and Ref_Nr to 50, each trimmed, before being
                ' written through a recordset on NomeTemp.
                Dim VariVariVal As String = Trim(Strings.Left(ValoreCella, 60))

                Dim rst1 As ADODB.Recordset

                rst1 = rrcd1

                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione="
                sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value

                rst1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                rst1.Fields(0).Value = VariVariVal
                rst1.Update()

                rst1.Close()

                rst1 = Nothing

            End If


            If NomeColonna Like "Ref_Nr" Then
                Dim VariVariVal As String = Trim(Strings.Left(ValoreCella, 50))

                Dim rst1 As ADODB.Recordset

                rst1 = rrcd1
                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione="
                sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                rst1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If IsDBNull(VariVariVal) Then VariVariVal = ""
                rst1.Fields(0).Value = VariVariVal
                rst1.Update()

                rst1.Close()
                rst1 = Nothing

            End If

            If NomeColonna Like "NumeroFatturaAcquisto" Then
                ' Cut to 15 characters. Single quotes are doubled so the value stays a valid SQL
                ' string literal. With no WHERE clause, every row of NomeTemp takes this invoice
                ' number.
                Dim VariVariVal As String = Trim(Strings.Left(ValoreCella, 15))


                sql = "Update " & NomeTemp & "  Set "
                sql &= vbCrLf & " NumeroFatturaAcquisto = '" & Replace(VariVariVal, "'", "''") & "'"
                cn.Execute(sql)

            End If

            If NomeColonna Like "NrRes" Then


                Dim rst1 As ADODB.Recordset

                rst1 = rrcd1
                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione="
                sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                rst1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                rst1.Fields(0).Value = ValoreCella
                rst1.Update()

                rst1.Close()
                rst1 = Nothing

            End If
            ' Changing an amount affects the balancing entries, so contra entries and PCP totals
            ' are recalculated right after the save.
            If NomeColonna Like "ImportoDepositi" Or NomeColonna Like "ImportoPrelievi" Or NomeColonna Like "euroDepositi" Or NomeColonna Like "euroPrelievi" Then

                Dim rst1 As ADODB.Recordset

                rst1 = rrcd1

                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione="
                sql &= DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                rst1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                rst1.Fields(0).Value = ValoreCella
                rst1.Update()

                rst1.Close()
                rst1 = Nothing
                CalcolaContropartite()

                CalcolaTotaliPCP()


            End If
            If NomeColonna Like "tassoCambio" Then
                If IsNumeric(ValoreCella) Then
                    ' Str always uses a period as the decimal separator, so an entry of "1,25"
                    ' under an Italian culture becomes the literal " 1.25". Every NomeTemp row
                    ' gets the rate. A non-numeric entry is not saved.
                    sql = " UPDATE " & NomeTemp & " SET " & " " & NomeColonna & " = " & Str(CDbl(ValoreCella))
                    cn.Execute(sql)
                End If
            End If
            ' Refreshes the grid layout and clears SalvaValore, ready for the next edit.
            Ridimensiona()
            SalvaValore = ""
        End If

    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising its own exception when a cell
    ''' value cannot be parsed or formatted, so the bad value produces no error message.
    ''' </summary>
    Private Sub DataGrid2_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError
        Dim s As String

        s = e.ToString
        e.ThrowException = False

    End Sub
    ''' <summary>
    ''' Deletes the current grid row after a Yes/No confirmation, then rebalances the entry.
    ''' </summary>
    Private Sub Command3_Click(eventSender As Object, eventArgs As EventArgs) Handles Command3.Click

        If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        On Error Resume Next
        ' The first visible row and the current row index are stored in PosStart1 and PosDgv1
        ' before the delete, so they can be used when the grid is refreshed.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0

        PosDgv1 = DataGrid2.CurrentRow.Index
        ' The row is identified by the value in the first grid column, which is used as its
        ' idtransazione.
        sql = "delete  from TempLgg" & NomePc & " where idtransazione=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value
        EseguiSqlComm(sql)


        On Error Resume Next
        ' Contra entries, totals and layout are rebuilt after the delete, so the balance text
        ' boxes read below hold up-to-date values.
        CalcolaContropartite()

        CalcolaTotaliPCP()

        Ridimensiona()


        ' When both balances are zero and there is a nonzero debit or euro credit, the remaining
        ' lines form a balanced entry, and the user is asked whether to save it through
        ' Command1_Click before a new entry is prepared.
        If saldoeuro.Text = 0 And saldo.Text = 0 Then
            If Dare.Text > 0 Or Euroavere.Text > 0 Then

                Risposta = MsgBox(S_SalvoPn, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If Risposta = vbYes Then
                    Cursor = Cursors.Default
                    Command1_Click(Command1, New EventArgs())
                    Prepara_inserimento()
                    Cursor = Cursors.Default
                End If
            End If
        Else
            ' An unbalanced entry is not saved: the form goes straight to preparing input, and the
            ' remaining rows stay in the temp table.
            Prepara_inserimento()
        End If

    End Sub


End Class
