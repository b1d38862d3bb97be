' Saves one edited cell of DataGrid2 to the database when its edit ends, and stops grid data
' errors from being raised. The row is found by its idTransazione cell. Quantita and NrPr are
' written to the NomeContabilità table, while dates, text, amounts and the exchange rate go to the
' NomeTemp table. Writes use either the shared recordset rrcd1, opened on a single column with a
' keyset cursor and pessimistic lock, or a statement built in the shared sql string and run with
' cn.Execute. Lookup columns, rejected edits and writes that fail into ErroreSalvataggio all get
' the previous value back from SalvaValore.
Imports VB = Microsoft.VisualBasic

Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Works on the current row rather than e.RowIndex. Every later cell access goes through the
    ''' shared PosDgv1 set below, so the current row must be the edited one.
    ''' </summary>
    Private Sub DataGrid2_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit
        Dim bx As Boolean
        If DataGrid2 Is Nothing Then Return
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        ' Most later queries filter on idTransazione, so a row where IsNt holds for it is left
        ' alone.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub
        PosDgv1 = DataGrid2.CurrentRow.Index
        Dim NomeColonna As String = DataGrid2.Columns(e.ColumnIndex).Name
        ' The column index of the edited cell. The date checks use it to put SalvaValore back, and
        ' it addresses the same cell as NomeColonna.
        Dim BadgeIndice As Integer = e.ColumnIndex


        ' *********************************************************************************'
        '  scarta cio che non è comunque importante                                        '
        '**********************************************************************************'
        If NomeColonna Like "budgetitem" Then
            ' Like with no wildcard in the pattern matches only the whole name. Lookup columns are
            ' never saved here; the edit is undone by writing back SalvaValore.
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        If NomeColonna Like "NomeConto" Then
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If NomeColonna Like "idContatto" Then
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


        ' *********************************************************************************'
        '   recupera nome colonna e valore cella                                           '
        '**********************************************************************************'
        If NomeColonna Like "tassoCambio" Then
        Else
            ' Each GoTo lands on Esci, which follows straight after this block. So only Definito
            ' leaves early, and every other name, tassoCambio included, reaches Esci.
            If NomeColonna Like "Description" Then GoTo Esci
            If NomeColonna Like "Ref_Nr" Then GoTo Esci
            If NomeColonna Like "ImportoDepositi" Then GoTo Esci
            If NomeColonna Like "ImportoPrelievi" Then GoTo Esci
            If NomeColonna Like "EuroDepositi" Then GoTo Esci
            If NomeColonna Like "EuroPrelievi" Then GoTo Esci
            If NomeColonna Like "DataReport" Then GoTo Esci
            If NomeColonna Like "numerofatturaacquisto" Then GoTo Esci
            If NomeColonna Like "DataFattura" Then GoTo Esci
            If NomeColonna Like "NrRes " Or NomeColonna = "NrPr" Then GoTo Esci
            If NomeColonna Like "Definito" Then
                ' Definito resets the shared row position to 0 and leaves without saving the cell
                ' or restoring it.
                PosDgv1 = 0

                Exit Sub
            End If
        End If
Esci:
        Dim ImportoTastiera As String = ""
        ' A numeric entry is normalised by a round trip through Double. For example, "007" becomes
        ' 7 and then "7", so the stored text carries no leading zeros.
        If Not IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then
            ImportoTastiera = DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value
            If IsNumeric(ImportoTastiera) Then
                Dim IT As Double = ImportoTastiera
                ImportoTastiera = CStr(IT)
            End If
        End If

        ' Quantita is stored in NomeContabilità, not NomeTemp, and Prezzo is derived from it
        ' there.
        If NomeColonna = "Quantita" Then
            ' Rs points to the same recordset object as rrcd1, so Rs.Fields reads the row that
            ' rrcd1.Open loads.
            Dim Rs As ADODB.Recordset = rrcd1
            ' An emptied quantity clears the price too, so no price computed from the old quantity
            ' is left behind.
            If IsNt(ImportoTastiera) Then
                sql = "Update " & NomeContabilità & " Set Quantita = NULL, Prezzo = NULL"
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                cn.Execute(sql)
                ImportoTastiera = ""
                SalvaValore = ""
                Exit Sub
            End If
            sql = "Select  " & NomeColonna & " from " & NomeContabilità & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            ' From here a failed open or update goes to ErroreSalvataggio, which restores the
            ' cell.
            On Error GoTo ErroreSalvataggio
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Rs.Fields(0).Value = ImportoTastiera
            Rs.Update()
            rrcd1.Close()
            ' The price is the total of the row divided by the quantity. For example, Dare 100
            ' plus Avere 20 with Quantita 4 gives Prezzo 30. The guard on Quantita keeps division
            ' by zero out of this statement.
            sql = "Update " & NomeContabilità & " Set Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            sql = sql & vbCrLf & " and not (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)

            ' This covers the complementary case of a zero or null quantity, so after both
            ' statements Prezzo is always either computed or NULL.
            sql = "Update " & NomeContabilità & " Set Prezzo = NULL"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            sql = sql & vbCrLf & " and (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)
            Ridimensiona()
            Exit Sub
        End If

        If NomeColonna = "NrPr" Then
            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then
                ImportoTastiera = ""
            End If
            ' The number is cut to its first 20 characters before trimming, so a 25-character
            ' entry keeps only its first 20.
            Dim NrPr As String = Trim(VB.Left(ImportoTastiera, 20))
            Dim Rs As ADODB.Recordset = rrcd1
            sql = "Select  " & NomeColonna & " from " & NomeContabilità & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Rs.Fields(0).Value = NrPr
            Rs.Update()
            Rs.Close()
            Rs = Nothing
            Dim Nr As Double = DataGrid2.Rows(PosDgv1).Cells("NumeroTransazione").Value
            Dim idSede As Double = DataGrid2.Rows(PosDgv1).Cells("IdSede").Value
            ' P_AggiornaNrPr receives the row's transaction number and site, both converted to
            ' Double.
            Call P_AggiornaNrPr(Nr, idSede)
            SalvaValore = ""
            ImportoTastiera = ""
            Exit Sub
        End If

        ' A cell left DBNull is not saved; the Else branch at the end puts SalvaValore back.
        If Not IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then

            If NomeColonna Like "Datareport" Or NomeColonna Like "DataFattura" Then
                If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then

                    DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                    SalvaValore = ""
                    Return
                End If

                ' An emptied date is refused, and the previous date returns to the cell.
                If IsNt(ImportoTastiera) Then
                    DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                    SalvaValore = ""

                    Return
                End If
                Val_Data = ImportoTastiera

                ' Formatta_data reports through bx. A false bx with a non-empty Val_Data means the
                ' text was not accepted as a date.
                Call Formatta_data(Val_Data, bx)
                If bx = False And Not IsNt(Val_Data) Then
                    DataGrid2.Rows(PosDgv1).Cells(BadgeIndice).Value = SalvaValore
                    SalvaValore = ""
                    Return
                End If
                ' The report date is read from the row's dataReport cell even when DataFattura is
                ' the edited column, and a DBNull becomes "".
                Dim ValDataReportstr As String = If(IsDBNull(DataGrid2.Rows(PosDgv1).Cells("dataReport").Value), "", DataGrid2.Rows(PosDgv1).Cells("dataReport").Value)
                Dim ValSede As Double = C_SedeCompetenza
                Dim VProgetto As Double = C_ProgettoRendiconto
                ' Both date checks below need a site and a project, so missing values reject the
                ' edit.
                If IsNt(ValDataReportstr) Or IsNt(ValSede) Or IsNt(VProgetto) Then
                    DataGrid2.Rows(PosDgv1).Cells(BadgeIndice).Value = SalvaValore
                    SalvaValore = ""
                    Return
                End If
                If IsDate(ValDataReportstr) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DataGrid2.Rows(PosDgv1).Cells(BadgeIndice).Value = SalvaValore
                    SalvaValore = ""
                    Return
                End If
                ' The date must pass two checks: one against the project and site of the
                ' competence, and the one below with project 0 and the global site.
                If ControllaDate(CDate(Data.Text), CDate(ValDataReportstr), VProgetto, ValSede) = False Then '? data definitiva 
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DataGrid2.Rows(PosDgv1).Cells(BadgeIndice).Value = SalvaValore
                    SalvaValore = ""
                    Return
                End If
                If ControllaDate(CDate(Data.Text), CDate(ValDataReportstr), 0, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DataGrid2.Rows(PosDgv1).Cells(BadgeIndice).Value = SalvaValore
                    SalvaValore = ""
                    Return
                End If
                If NomeColonna Like "DataFattura" Then
                    DataFattura.Text = ImportoTastiera
                    ' The statement has no where clause, so every row of NomeTemp gets the same
                    ' invoice date, matching the DataFattura box on the form.
                    sql = "Update " & NomeTemp & " Set "
                    sql = sql & vbCrLf & " DataFattura = " & StringaData(Val_Data)
                    cn.Execute(sql)
                End If
                If NomeColonna Like "Datareport" Then
                    ' The saved value is the grid's dataReport cell, not the output of
                    ' Formatta_data.
                    Val_Data = ValDataReportstr
                    Data_report.Text = ImportoTastiera
                    sql = "Update " & NomeTemp & " Set "
                    sql = sql & vbCrLf & " Datareport = " & StringaData(Val_Data)
                    cn.Execute(sql)
                End If

            End If

            ' From here a failing statement goes to ErroreSalvataggio, which tells the user and
            ' puts the old value back.
            On Error GoTo ErroreSalvataggio

            If NomeColonna Like "Description" Then
                ' Descriptions keep at most their first 60 characters.
                Dim Descrizione As String = Trim(VB.Left(ImportoTastiera, 60))
                Dim Rs As ADODB.Recordset = rrcd1
                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                Rs.Fields(0).Value = Descrizione
                Rs.Update()
                Rs.Close()
                Rs = Nothing
            End If

            If NomeColonna Like "Ref_Nr" Then
                ' References keep at most their first 50 characters.
                Dim Ref_Nr As String = Trim(VB.Left(ImportoTastiera, 50))
                Dim Rs As ADODB.Recordset = rrcd1
                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If IsDBNull(Ref_Nr) Then Ref_Nr = ""
                Rs.Fields(0).Value = Ref_Nr
                Rs.Update()
                Rs.Close()
                Rs = Nothing
            End If

            If NomeColonna Like "NumeroFatturaAcquisto" Then
                ' The number keeps 15 characters and its quotes are doubled, so O'1 is sent as
                ' 'O''1'. Like the invoice date, it is set on every row of NomeTemp.
                Dim NumeroFatturaAcquisto As String = Trim(VB.Left(ImportoTastiera, 15))
                sql = "Update " & NomeTemp & "  Set "
                sql = sql & vbCrLf & " NumeroFatturaAcquisto = '" & Replace(NumeroFatturaAcquisto, "'", "''") & "'"
                cn.Execute(sql)
            End If


            If NomeColonna Like "NrRes" Then
                Dim Rs As ADODB.Recordset = rrcd1
                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                Rs.Fields(0).Value = ImportoTastiera
                Rs.Update()
                Rs.Close()
                Rs = Nothing
            End If

            If NomeColonna Like "ImportoDepositi" Or NomeColonna Like "ImportoPrelievi" Or NomeColonna Like "EuroDepositi" Or NomeColonna Like "EuroPrelievi" Then

                Dim Rs As ADODB.Recordset = rrcd1
                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                Rs.Fields(0).Value = ImportoTastiera
                Rs.Update()
                Rs.Close()
                Rs = Nothing
                ' After an amount changes, the counter-entries and the totals are recomputed from
                ' the saved data.
                CalcolaContropartite()
                CalcolaTotaliPCP()
            End If

            If NomeColonna Like "tassoCambio" Then
                If IsNumeric(ImportoTastiera) Then
                    ' Str always writes a period as the decimal separator, whatever the locale, so
                    ' 1.25 becomes " 1.25" and stays a valid SQL number. Text that is not numeric
                    ' is silently ignored. The statement has no where clause, so the rate is set
                    ' on every row of NomeTemp.
                    sql = " UPDATE " & NomeTemp & " SET  " & NomeColonna & " = " & Str(CDbl(ImportoTastiera))
                    cn.Execute(sql)
                End If

            End If

            ' Runs after any save in this branch; the error path skips it.
            Ridimensiona()
            SalvaValore = ""
        Else
            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
        End If
        Exit Sub
ErroreSalvataggio:
        ' A failed write is reported, the recordset is released and the old value is put back.
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' rrcd1 is shared, and opening an ADO recordset that is already open raises an error. So
        ' any pending edit is cancelled and the recordset is closed before the handler finishes.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
        SalvaValore = ""
    End Sub

    Private Sub DataGrid2_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError
        Dim PROBLEMA As String
        PROBLEMA = e.ToString
        ' With ThrowException set to False, the grid neither raises the exception nor shows its
        ' default error dialog for a bad cell value.
        e.ThrowException = False

    End Sub

End Class
