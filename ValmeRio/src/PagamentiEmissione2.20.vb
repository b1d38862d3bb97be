' Handles the editing of two grids on the payment-issue form. DataGridCVS cells are validated and
' written back, one row at a time, to the FornitoriEmettiPagamenti table through ADO recordsets.
' Clicks on DataGrid4 cells start editing or call RidimensionaEmissione. The begin-edit handlers
' store the row index, the scroll position, the row's IdAutonumber in VariabiliComuni.N_riga and
' the original cell value in SalvaValore. The end-edit handler uses this state to find the row and
' to put the old value back when validation or saving fails.
Imports System.Data.SqlClient
Partial Friend Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Columns are addressed by position, so the grid needs at least 27 columns before this runs,
    ''' or setting column 26 raises an error. Columns 0–14 and 27 onward are yellow and read-only;
    ''' columns 15–26 are white and editable. For example, in a 30-column grid columns 27–29 are
    ''' locked.
    ''' </summary>
    Private Sub FormattaDataGridCVS()

        ' colora le colonne
        With DataGridCVS
            ' The loops share the counter VariabiliComuni.i rather than using a local variable, so
            ' any other code reading it afterwards sees the last loop's final value.
            For VariabiliComuni.i = 0 To .ColumnCount - 1
                .Columns(VariabiliComuni.i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For VariabiliComuni.i = 15 To 26
                .Columns(VariabiliComuni.i).DefaultCellStyle.BackColor = Color.White
            Next
        End With
        ' The grid itself is made editable here so that the per-column ReadOnly flags below decide
        ' which cells can be changed.
        DataGridCVS.ReadOnly = False
        With DataGridCVS

            For VariabiliComuni.i = 0 To 14
                .Columns(VariabiliComuni.i).ReadOnly = True
            Next
            For VariabiliComuni.i = 15 To 26
                .Columns(VariabiliComuni.i).ReadOnly = False
            Next
            For VariabiliComuni.i = 27 To .ColumnCount - 1

                .Columns(VariabiliComuni.i).ReadOnly = True

            Next

        End With

    End Sub


    Private Sub DataGridCVS_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridCVS.DoubleClick
        ' Errors are ignored, so a missing current row does not stop the handler; it only leaves
        ' the stored positions unchanged.
        On Error Resume Next
        Me.Cursor = Cursors.Default
        If IsNothing.IsNt(DataGridCVS.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' These save the scroll position and row index, and N_riga below records which database
        ' row was picked.
        PosStart1 = DataGridCVS.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridCVS.CurrentRow.Index
        If IsNothing.IsNt(DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("IdAutonumber").Value) Then Exit Sub
        VariabiliComuni.N_riga = CType(DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("IdAutonumber").Value, Double)
    End Sub

    Private Sub DataGridCVS_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCVS.CellClick
        On Error Resume Next
        If DataGridCVS Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGridCVS.Rows.Count) Then Exit Sub
        ' A negative column index means a header or row-header click, and nothing is edited.
        If IsDBNull(e.ColumnIndex) Or e.ColumnIndex < 0 Then Exit Sub
        Select Case DataGridCVS.Columns(e.ColumnIndex).Name
            Case Is = "NumCVS"
                ' BeginEdit(True) enters edit mode at once with the cell text selected, so one
                ' click is enough to start typing. Columns not listed here stay out of edit mode.
                DataGridCVS.BeginEdit(True)
            Case Is = "BancaCVS"
                DataGridCVS.BeginEdit(True)
            Case Is = "TipoDocS"
                DataGridCVS.BeginEdit(True)
            Case Is = "CausCVS"
                DataGridCVS.BeginEdit(True)
            Case Is = "ImpScaricoCVS"
                DataGridCVS.BeginEdit(True)
            Case Is = "IndDechiarazione"
                DataGridCVS.BeginEdit(True)
            Case Is = "TipoResa"
                DataGridCVS.BeginEdit(True)
            Case Is = "SpeseCif"
                DataGridCVS.BeginEdit(True)
            Case Is = "SWIFT"
                DataGridCVS.BeginEdit(True)
            Case Is = "PaeseBen"
                DataGridCVS.BeginEdit(True)
            Case Is = "DataDocCVS"
                DataGridCVS.BeginEdit(True)

            Case Is = "TipoDocS"
                DataGridCVS.BeginEdit(True)
            Case Is = "DataDogana"
                DataGridCVS.BeginEdit(True)
            Case Else

        End Select
    End Sub

    Private Sub DataGridCVS_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridCVS.DataError
        Dim displayErrorDialogIfNoHandler As String = e.ToString()
        ' Setting ThrowException to False stops the grid from raising an exception or showing its
        ' default error dialog when a cell value cannot be converted.
        e.ThrowException = False
    End Sub

    Private Sub DataGridCVS_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridCVS.CellBeginEdit
        ' Row index and scroll position are saved for CellEndEdit, which reads PosDgvCvs before it
        ' refreshes it.
        PosStartCvs = DataGridCVS.FirstDisplayedScrollingRowIndex
        PosDgvCvs = 0
        PosDgvCvs = DataGridCVS.CurrentRow.Index
        PosStartCvs = DataGridCVS.FirstDisplayedScrollingRowIndex
        PosDgvCvs = DataGridCVS.CurrentRow.Index
        If IsNothing.IsNt(DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("IdAutonumber").Value) Then Exit Sub
        VariabiliComuni.N_riga = CType(DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("IdAutonumber").Value, Double)

        Dim Campo As String = DataGridCVS.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ' The value before the edit is kept in SalvaValore. Every rejection path in CellEndEdit
        ' writes it back into the cell, so this must run before the user changes anything.
        SalvaValore = DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value
    End Sub

    Private Sub DataGridCVS_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCVS.CellEndEdit
        Dim Chk As Boolean

        If DataGridCVS Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGridCVS.Rows.Count) Then Exit Sub
        ' This check uses the row index saved by CellBeginEdit, because the current row may
        ' already have moved by the time editing ends.
        If IsNothing.IsNt(DataGridCVS.Rows(PosDgvCvs).Cells("IdAutonumber").Value) Then Exit Sub
        PosStartCvs = DataGridCVS.FirstDisplayedScrollingRowIndex
        PosDgvCvs = DataGridCVS.CurrentRow.Index
        VariabiliComuni.N_riga = CType(DataGridCVS.Rows(PosDgvCvs).Cells("IdAutonumber").Value, Double)

        Dim Campo As String = DataGridCVS.Columns(e.ColumnIndex).Name
        Dim ColInd As Integer = e.ColumnIndex
        Dim ValoreAppoggio As String = ""
        If IsDBNull(DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value) = False Then
            ValoreAppoggio = DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value
        End If
        ' The new text is trimmed and line breaks are removed. If nothing is left, the original
        ' value is restored and nothing is written to the database.
        ValoreAppoggio = Trim(ValoreAppoggio)
        ValoreAppoggio = Replace(ValoreAppoggio, vbCrLf, "")
        If IsNothing.IsNt(ValoreAppoggio) Then
            DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        Dim Valore_cvs2 As Double

        ' From here on, any runtime error jumps to DoError, for example a failed conversion or a
        ' database error. DoError puts the old value back and closes the recordset.
        On Error GoTo DoError


        ' Numeric input is normalised through Double, so "007" is stored as "7". BancaCVS is
        ' skipped so that a code such as "00123" keeps its leading zeros.
        If IsNumeric(ValoreAppoggio) = True And Campo <> "BancaCVS" Then
            Valore_cvs2 = CType(ValoreAppoggio, Double)
            ValoreAppoggio = CType(Valore_cvs2, String)
        End If

        ' Each field has its own maximum length. A value that is too long is rejected with a
        ' message and the saved value is restored.
        If Campo = "NumCVS" Then
            If Len(ValoreAppoggio) > 5 Then
                MsgBox(S_WrongValue() & vbCrLf & "Lunghezza massima 5")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        If Campo = "BancaCVS" Then
            If Len(ValoreAppoggio) > 5 Then
                MsgBox(S_WrongValue() & vbCrLf & "Lunghezza massima 5, è l'ABI della banca")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        If Campo = "CausCVS" Then
            If Len(ValoreAppoggio) > 5 Then
                MsgBox(S_WrongValue() & vbCrLf & "Lunghezza massima 5")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        If Campo = "IndDechiarazione" Then
            If Len(ValoreAppoggio) > 1 Then
                MsgBox(S_WrongValue() & vbCrLf & "Lunghezza massima 1")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' Only S, D, N or Y is accepted here. An empty entry has already been handled earlier
            ' by restoring the old value.
            If ValoreAppoggio Like "S" = False And ValoreAppoggio Like "D" = False And ValoreAppoggio Like "N" = False And ValoreAppoggio Like "Y" = False Then
                MsgBox(S_WrongValue() & vbCrLf & "Scegliere S, D,Y,N oppure blank")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If

        If Campo = "TipoResa" Then
            If Len(ValoreAppoggio) > 1 Then
                MsgBox(S_WrongValue() & vbCrLf & "Lunghezza massima 1")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' TipoResa must be C or F.
            If ValoreAppoggio Like "C" = False And ValoreAppoggio Like "F" = False Then
                MsgBox(S_WrongValue() & vbCrLf & "Scegliere C per C.I.F. oppure F per F.O.B.")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        If Campo = "PaeseBen" Then
            If Len(ValoreAppoggio) > 3 Then
                MsgBox(S_WrongValue() & vbCrLf & "Lunghezza massima 3")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            With rrcd0

                ' Single quotes are doubled before the code is placed inside the SQL literal. An
                ' empty result (EOF) means the country code is not in the stati table, and the
                ' value is rejected.
                sql = "select  " & "IdNazionaleStato" & " From stati where  " & "IdNazionaleStato" & "  = '" & Replace(ValoreAppoggio, "'", "''") & "'"

                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If .EOF Then
                    .Close()
                    MsgBox(S_WrongValue() & vbCrLf & "Codice ISO dello Stato errato")
                    DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub


                Else
                    .Close()
                End If
            End With
        End If

        If Campo = "TipoDocS" Then
            If Len(ValoreAppoggio) > 3 Then
                MsgBox(S_WrongValue() & vbCrLf & "Lunghezza massima 3")
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
        End If
        ' Date columns do not use the recordset path below. They are checked, written with a
        ' direct UPDATE, and the handler exits without calling RidimensionaCsv.
        If Campo = "DataDocCVS" Or Campo = "DataDogana" Then
            If IsDBNull(DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value) = True Then
                DataGridCVS.Rows(PosDgvCvs).Cells(Campo).Value = SalvaValore
                SalvaValore = ""

                Exit Sub
            End If

            VariabiliComuni.Val_Data = ValoreAppoggio
            ' Formatta_data receives the shared Val_Data. Chk is then read as the validity flag,
            ' and the possibly reformatted Val_Data is used in the UPDATE.
            Call Formatta_data(VariabiliComuni.Val_Data, Chk)

            If Chk = False And IsNothing.IsNt(VariabiliComuni.Val_Data) = False Then
                DataGridCVS.Rows(PosDgvCvs).Cells(ColInd).Value = SalvaValore
                PosStartCvs = DataGridCVS.FirstDisplayedScrollingRowIndex
                PosDgvCvs = 0
                PosDgvCvs = DataGridCVS.CurrentRow.Index
                SalvaValore = ""
                VariabiliComuni.N_riga = 0
                Exit Sub
            End If

            VariabiliComuni.sql = "Update FornitoriEmettiPagamenti Set "

            ' StringaData builds the date expression for the SET clause. The row is identified by
            ' the IdAutonumber stored in N_riga.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & Campo & " = " & StringaData(VariabiliComuni.Val_Data)

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "where IdAutonumber = " & VariabiliComuni.N_riga

            cn.Execute(VariabiliComuni.sql)
            SalvaValore = ""
            ValoreAppoggio = 0
            VariabiliComuni.N_riga = 0
            Exit Sub
        End If


        ' For these two amount fields the value is written here first. Execution then carries on
        ' into the general write below, which sets the same field on the same row again.
        If Campo = "ImpScaricoCVS" Or Campo = "SpeseCif" Then
            With rrcd1

                sql = "Select  " & Campo & " from FornitoriEmettiPagamenti"

                sql = sql & vbCrLf & " where  " & "IdAutonumber=" & DataGridCVS.Rows(PosDgvCvs).Cells("IdAutonumber").Value

                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = ValoreAppoggio
                .Update()
                .Close()
            End With


        End If
        ' This is the general save. A keyset recordset with pessimistic locking is opened on just
        ' the edited column of the row with this IdAutonumber, and the single field is assigned
        ' and updated.
        With rrcd1

            sql = "Select  " & Campo & " from FornitoriEmettiPagamenti"

            sql = sql & vbCrLf & " where  " & "IdAutonumber=" & DataGridCVS.Rows(PosDgvCvs).Cells("IdAutonumber").Value

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Fields(0).Value = ValoreAppoggio
            .Update()
            .Close()
        End With
        ' RidimensionaCsv is called only after a successful recordset write. Date edits and every
        ' rejection path exit before reaching this point.
        Call RidimensionaCsv()
        ValoreAppoggio = ""
        SalvaValore = ""

        Exit Sub
' The old value is restored by column index. If rrcd1 is still open, its pending change is
' cancelled and it is closed, because ADO will not open a recordset that is already open.
DoError:
        MsgBox(S_WrongValue())
        DataGridCVS.Rows(PosDgvCvs).Cells(ColInd).Value = SalvaValore
        SalvaValore = ""
        VariabiliComuni.N_riga = 0
        On Error Resume Next
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
    End Sub

    Private Sub DataGrid4_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid4.CellMouseClick
        On Error Resume Next
        If DataGrid4 Is Nothing Then Exit Sub
        ' Errors are ignored in this handler, so a click that does not map to a valid column does
        ' nothing.
        If IsNothing.IsNt(DataGrid4.Rows.Count) Then Exit Sub

        Select Case DataGrid4.Columns(e.ColumnIndex).Name

            Case Is = "CCorrente"
                DataGrid4.BeginEdit(True)
            Case Is = "Swift"
                DataGrid4.BeginEdit(True)
            ' Both spellings of the SWIFT column are listed so that either one starts editing.
            Case Is = "SWIFT"
                DataGrid4.BeginEdit(True)
            Case Is = "Banca"
                DataGrid4.BeginEdit(True)
            Case Is = "Intestatario"
                DataGrid4.BeginEdit(True)
            Case Is = "NumeroFattura"
                DataGrid4.BeginEdit(True)
            Case Is = "Sportello"
                DataGrid4.BeginEdit(True)
            Case Is = "MaxDataFatt"
                DataGrid4.BeginEdit(True)
            Case Is = "TipoDocS"
                DataGrid4.BeginEdit(True)
            Case Is = "MaxNumFatt"
                DataGrid4.BeginEdit(True)
            Case Is = "ImportoRitenuta"
                DataGrid4.BeginEdit(True)
            Case Is = "Description"
                DataGrid4.BeginEdit(True)
            Case Is = "Note"
                DataGrid4.BeginEdit(True)
            Case Else
                ' Clicking a column named "emetti", in any letter case, calls
                ' RidimensionaEmissione instead of starting an edit.
                If LCase(DataGrid4.Columns(e.ColumnIndex).Name) = "emetti" Then
                    Call RidimensionaEmissione()
                End If

        End Select
    End Sub

    Private Sub DataGrid4_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid4.DataError
        Dim displayErrorDialogIfNoHandler As String = e.ToString()
        e.ThrowException = False
    End Sub

    Private Sub DataGrid4_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid4.CellBeginEdit

        ' This mirrors DataGridCVS_CellBeginEdit, but uses PosStart4 and PosDgv4 and looks up the
        ' key column under the name "idautonumber". The pre-edit value goes into the same
        ' SalvaValore that the CVS grid uses.
        PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv4 = 0
        PosDgv4 = DataGrid4.CurrentRow.Index
        PosStart4 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv4 = DataGrid4.CurrentRow.Index
        If IsNothing.IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells("idautonumber").Value) Then Exit Sub
        VariabiliComuni.N_riga = CType(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells("idautonumber").Value, Double)

        Dim Campo As String = DataGrid4.Columns(e.ColumnIndex).Name
        On Error Resume Next
        SalvaValore = DataGrid4.Rows(PosDgv4).Cells(Campo).Value
    End Sub

End Class
