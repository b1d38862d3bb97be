' Handles the edit, error, double-click and key events of the DataGrid2 grid, and the Check1
' click, on the I_PD form. When a cell edit ends, the column name decides what happens. Lookup
' columns are put back to SalvaValore. Text, amount and date columns are checked and written to
' the table TempLgg plus NomePc, matching the row by idTransazione, either through a keyset
' recordset with pessimistic locking or through a direct Update. Any other column sets the
' Definito flag. PosDgv1 and SalvaValore are form state shared by these handlers, and a successful
' save ends with a grid resize and a balance recalculation.
Option Strict Off
Option Explicit On
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads the column name K of the edited cell and branches on it with Like. Most rejection
    ''' paths write SalvaValore back into the cell and clear it, so the grid shows the value it held
    ''' before the edit.
    ''' </summary>
    Private Sub DataGrid2_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit
        Dim K As String
        Dim BW As Boolean
        Dim Col As Integer
        Dim S As String
        Dim Definitivo As Integer
        If DataGrid2 Is Nothing Then Exit Sub


        If IsNothing.IsNt(DataGrid2.Rows.Count) Then Exit Sub
        If IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub

        ' PosDgv1 is the row index used by every write below and by the ErrSalva restore.
        PosDgv1 = DataGrid2.CurrentRow.Index
        K = DataGrid2.Columns(e.ColumnIndex).Name

        Col = e.ColumnIndex
        ' These lookup columns, up to badge, are never saved from here: the typed value is
        ' replaced by SalvaValore and the handler leaves.
        If K Like "budgetitem" Then
            DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If K Like "NomeConto" Then
            DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        If K Like "idContatto" Then
            DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        If K Like "idsedecompetenza" Then
            DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        If K Like "idconto" Or K Like "IdValuta" Or K Like "idprogetto" Or K Like "idProgettoRendiconto" Then
            DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        If K Like "Idprogettoadmin" Or K Like "Badge " Then
            DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        If K Like "badge" Then
            DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        ' The listed columns fall through to the save code below, except Definito, which resets
        ' PosDgv1 to 0 and leaves. Every column not listed takes the Else branch.
        If K Like "Description" Then
        ElseIf K Like "Ref_Nr" Or K = "NrPr" Or K = "Quantita" Then
        ElseIf K Like "ImportoDepositi" Then
        ElseIf K Like "ImportoPrelievi" Then
        ElseIf K Like "euroDepositi" Then
        ElseIf K Like "euroPrelievi" Then
        ElseIf K Like "DataReport" Then
        ElseIf K Like "numerofatturaacquisto" Then
        ElseIf K Like "DataFattura" Then
        ElseIf K Like "NrRes" Then
        ElseIf K Like "Definito" Then
            PosDgv1 = 0
            Exit Sub
        Else
            ' A nonzero result from ControllaCheckCell checks Check3, and CStr turns it into the
            ' SQL literal, e.g. 1 becomes "1". The Update has no WHERE clause, so Definito is set
            ' on every row of the temporary table.
            Definitivo = ControllaCheckCell(DataGrid2, e.ColumnIndex)
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            If Definitivo Then Check3.CheckState = System.Windows.Forms.CheckState.Checked
            sql = "update TempLgg" & NomePc & " set Definito= " & CStr(Definitivo)
            cn.Execute(sql)
            Exit Sub
        End If


        On Error GoTo ErrSalva
        If K = "Quantita" Then
            S = DataGrid2.Rows(PosDgv1).Cells(K).Value

            ' An empty Quantita is stored as NULL with a direct Update. Any other value goes
            ' through a recordset that selects only that column for this idTransazione, so
            ' Fields(0) is the column itself.
            If IsNothing.IsNt(S) Then
                sql = " Update Templgg" & NomePc & " SET " & K & " = NULL"
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                cn.Execute(sql)
                SalvaValore = ""
            Else
                sql = "Select  " & K & " FROM TempLgg" & NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                rrcd1.Fields(0).Value = DataGrid2.Rows(PosDgv1).Cells(K).Value
                rrcd1.Update()
                rrcd1.Close()
            End If

        End If

        ' The typed badge is trimmed and looked up in contatti, with single quotes doubled for the
        ' SQL literal. No match restores the cell. A match shows that contact's nomeSocietà with
        ' the S_AskRimpiazzo question, and only Yes writes the badge to the row.
        If LCase(K) Like "*badge*" Then
            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(K).Value) Then
                DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            Dim sb As String = CStr(DataGrid2.Rows(PosDgv1).Cells(K).Value)
            sb = Trim(sb)
            sql = "select * FROM contatti where Badge='" & Replace(sb, "'", "''") & "'"
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF Then
                DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
                SalvaValore = ""
                rrcd0.Close()
                PosDgv1 = DataGrid2.CurrentRow.Index
                SalvaValore = ""
                Exit Sub
            Else
                If MsgBox(rrcd0.Fields("nomeSocietà").Value & vbCrLf & S_AskRimpiazzo(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    sql = "Select  " & K & " FROM TempLgg" & NomePc & ""
                    sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                    rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    rrcd1.Fields(0).Value = sb
                    rrcd1.Update()
                    rrcd1.Close()
                    SalvaValore = ""
                Else
                    DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
                    SalvaValore = ""
                    rrcd0.Close()
                    Exit Sub
                End If
            End If
            rrcd0.Close()
            Exit Sub
        End If
        ' A DBNull cell value is treated as an empty entry and the previous value is restored.
        If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(K).Value) Then
            DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        S = ""
        S = DataGrid2.Rows(PosDgv1).Cells(K).Value
        ' A numeric entry in an amount column is normalised through Double in the current culture,
        ' so "12,50" is saved as "12,5" under a comma-decimal setting.
        If IsNumeric(S) And (K Like "ImportoDepositi" Or K Like "ImportoPrelievi" Or K Like "euroDepositi" Or K Like "euroPrelievi") Then
            Dim I4 As Double
            I4 = CDbl(S)
            S = CStr(I4)
        End If
        ' Date entries are first rejected if empty, then rejected when Formatta_data leaves BW
        ' False while Val_Data is still not empty.
        If K Like "Datareport" Or K Like "DataFattura" Then

            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(K).Value) Then
                DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            If IsNothing.IsNt(S) Then
                DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            Val_Data = CStr(S)
            Formatta_data(Val_Data, BW)
            If Not BW And Not IsNothing.IsNt(Val_Data) Then

                DataGrid2.Rows(PosDgv1).Cells(Col).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' The Update has no WHERE clause, so every row of the temporary table gets this
            ' invoice date, and the DataFattura box shows the entry.
            If K Like "DataFattura" Then
                DataFattura.Text = S
                sql = "Update TempLgg" & NomePc & " Set "
                sql = sql & vbCrLf & " DataFattura = " & StringaData(Val_Data)
                cn.Execute(sql)
            End If
            ' Both date columns are validated against this row's dataReport cell, not against the
            ' value just typed into the DataFattura column.
            Dim tmp As String = CStr(DataGrid2.Rows(PosDgv1).Cells("dataReport").Value)

            Dim SedeCom As Double = PD_SedeCom
            Dim progr As Double = PD_ProgR


            ' A missing report date, or a PD_SedeCom or PD_ProgR value that IsNothing.IsNt flags,
            ' restores the cell without a message.
            If IsNothing.IsNt(tmp) Or IsNothing.IsNt(SedeCom) Or IsNothing.IsNt(progr) Then
                DataGrid2.Rows(PosDgv1).Cells(Col).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            If Not IsDate(tmp) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)

                DataGrid2.Rows(PosDgv1).Cells(Col).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            Dim dataDiRiferimento1 As Date
            Dim dataProgetto As Date

            ' Data.Text is converted to Date implicitly under Option Strict Off. A text that is
            ' not a date raises an error, which ErrSalva handles by restoring the cell.
            dataDiRiferimento1 = Data.Text
            dataProgetto = tmp

            ' Both ControllaDate calls pass Data.Text first and the report date second. The first
            ' uses PD_ProgR and PD_SedeCom, the second uses 0 and Id_SedeGlobale, and either
            ' failure shows S_WrongDate and restores the cell.
            If Not ControllaDate(dataDiRiferimento1, dataProgetto, progr, SedeCom) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)

                DataGrid2.Rows(PosDgv1).Cells(Col).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            dataProgetto = Data.Text
            dataDiRiferimento1 = tmp
            If Not ControllaDate(dataProgetto, dataDiRiferimento1, 0, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)

                DataGrid2.Rows(PosDgv1).Cells(Col).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' Datareport is written from tmp, the cell's current value, to every row of the table,
            ' since this Update has no WHERE clause. Data_report shows S.
            If K Like "Datareport" Then
                Val_Data = tmp

                Data_report.Text = S

                sql = "Update TempLgg" & NomePc & " Set "    'datareport
                sql = sql & vbCrLf & " Datareport = " & StringaData(Val_Data)
                cn.Execute(sql)
            End If
        End If
        ' From here on, an error in an Open or Update closes the recordset and restores the
        ' previous value of the cell.
        On Error GoTo ErrSalva

        ' The text is cut to its first 60 characters before trimming, e.g. "  Rent   " is stored
        ' as "Rent". Ref_Nr, NumeroFatturaAcquisto and NrPr below follow the same pattern with
        ' limits of 50, 15 and 20.
        If K Like "Description" Then
            Dim S5 As String
            S5 = Trim(Strings.Left(S, 60))

            sql = "Select  " & K & " FROM TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            rrcd1.Fields(0).Value = S5
            rrcd1.Update()
            rrcd1.Close()

        End If
        If K Like "Ref_Nr" Then
            Dim S5 As String
            S5 = Trim(Strings.Left(S, 50))

            sql = "Select  " & K & " FROM TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If IsDBNull(S5) Then S5 = ""
            rrcd1.Fields(0).Value = S5
            rrcd1.Update()
            rrcd1.Close()
        End If
        ' This column goes through a direct Update with quotes doubled, so a'b is sent as 'a''b'.
        If K Like "NumeroFatturaAcquisto" Then
            Dim S5 As String
            S5 = Trim(Strings.Left(S, 15))

            sql = "Update TempLgg" & NomePc & " Set "
            sql = sql & vbCrLf & " NumeroFatturaAcquisto = '" & Replace(S5, "'", "''") & "'"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            cn.Execute(sql)
        End If
        If K Like "NrPr" Then
            Dim S5 As String
            S5 = Trim(Strings.Left(S, 20))

            sql = "Select  " & K & " FROM TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If IsDBNull(S5) Then S5 = ""
            rrcd1.Fields(0).Value = S5
            rrcd1.Update()
            rrcd1.Close()
        End If
        If K Like "NrRes" Then
            sql = "Select  " & K & " FROM TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.Fields(0).Value = S
            rrcd1.Update()
            rrcd1.Close()
        End If

        ' Amounts are stored as S, which for numeric input is the Double-normalised text from
        ' above.
        If K Like "ImportoDepositi" Or K Like "ImportoPrelievi" Or K Like "euroDepositi" Or K Like "euroPrelievi" Then

            sql = "Select  " & K & " FROM TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.Fields(0).Value = S
            rrcd1.Update()
            rrcd1.Close()
        End If
        ' Reached only after a save path: the grid is resized and the balance recalculated from
        ' the updated data.
        RidimensionaBasePD(DataGrid2)
        Calcola_balance()
        SalvaValore = ""
        Exit Sub
' A pending edit is cancelled before Close, because ADO raises an error when a recordset is closed
' during an edit. Both recordsets are closed so the next Open on them can succeed.
ErrSalva:
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
        DataGrid2.Rows(PosDgv1).Cells(K).Value = SalvaValore
        SalvaValore = ""
    End Sub
    ''' <summary>
    ''' Stops the grid from throwing when a cell value cannot be formatted or parsed. The failed
    ''' value is dropped without any message.
    ''' </summary>
    Private Sub DataGrid2_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError
        Dim Message As String
        Message = e.ToString()
        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' Remembers the first visible row in PosStart1 and the current row in PosDgv1, shows the row
    ''' through Visualizza, and moves focus to DCBItem. Under On Error Resume Next, if there is no
    ''' current row, PosDgv1 stays 0.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        If IsNothing.IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index

        Me.Cursor = Cursors.Default
        Visualizza()
        Me.Cursor = Cursors.Default

        DCBItem.Focus()

    End Sub

    ''' <summary>
    ''' Only F12 is acted on; every other key is ignored.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp

        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub
	
	''' <summary>
	''' Copies the checkbox state into ScadenziarioYN: True only when Checked, and False for
	''' Unchecked or Indeterminate.
	''' </summary>
	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			ScadenziarioYN = True
		Else
			ScadenziarioYN = False
		End If
	End Sub
	
End Class
