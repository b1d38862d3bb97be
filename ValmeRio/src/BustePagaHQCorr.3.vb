' Saves edits made in the DGBustaPaga grid back to the TempLggBusta table whose name ends with
' ApriDbSede.NomePc, then refreshes the dependent lines, the balance and the layout. The
' CellEndEdit handler takes the target column from the edited grid column and keys each write on
' the row's idTransazione. It writes through the shared rrcd1 recordset and cn connection, or
' through a direct UPDATE for a blank quantity. When an edit is refused or fails, the cell gets
' back the form-level SalvaValore, which is then cleared. The other handlers silence grid data
' errors, reset row heights on F12 and copy a check box into ScadenziarioYN.
Option Strict Off
Option Explicit On
Partial Friend Class BustePagaHQCorr
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Writes one edited cell to the temporary table, and only after a successful write
	''' recalculates through AggiornaBLines, BPNCalcola_balance and BPNRidimensiona, in that order.
	''' </summary>
	Private Sub DGBustaPaga_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGBustaPaga.CellEndEdit

        If DGBustaPaga Is Nothing Then
            Exit Sub
        End If
        If IsNothing.IsNt(DGBustaPaga.Rows.Count) = True Then Exit Sub

        ' Each write below finds its table row by idTransazione, so a row without one is never
        ' saved.
        If IsNothing.IsNt(DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) = True Then Exit Sub


        ' PosDgv1 holds the edited row's index, and every later cell read and restore uses it.
        PosDgv1 = DGBustaPaga.CurrentRow.Index


        Dim C_ind As String
        Dim C_colonna As Integer

        C_ind = DGBustaPaga.Columns(e.ColumnIndex).Name
        C_colonna = e.ColumnIndex

        If C_ind = "Description" Then
        End If

        ' Only Ref_Nr, Dare, Avere, NrRes, Quantita, NrPr and Description get past this chain.
        If C_ind = "Ref_Nr" Then
            ' va bene così
        Else

            If C_ind = "Dare" Then
                'ImportoDepositi
                sql = sql & vbCrLf & " , B.ImportoDepositi AS Dare"
            Else
                If C_ind = "Avere" Then
                    'ImportoPrelievi

                    sql = sql & vbCrLf & " , B.ImportoPrelievi AS Avere"
                Else
                    If C_ind = "NrRes" Then
                    ElseIf C_ind = "Quantita" Then
                    ElseIf C_ind = "NrPr" Then
                    ElseIf C_ind Like "Description" Then
                    Else
                        ' Any other column is left as edited, and nothing is saved.
                        Exit Sub
                    End If
                End If
            End If
        End If

        Dim C_quantita As Object

        If C_ind = "Quantita" Then

            C_quantita = DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value
            ' Quantity can be edited only on rows whose Ordine is 10, 1 or 2; on a row with Ordine
            ' 5 the cell is reset to SalvaValore.
            If Not DGBustaPaga.Rows(PosDgv1).Cells("Ordine").Value = 10 And Not DGBustaPaga.Rows(PosDgv1).Cells("Ordine").Value = 1 And Not DGBustaPaga.Rows(PosDgv1).Cells("Ordine").Value = 2 Then
                DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' A blank quantity becomes 1, both in the cell and in the table.
            If IsNothing.IsNt(C_quantita) = True Then
                DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value = 1
                sql = " Update TempLggBusta" & ApriDbSede.NomePc & " SET " & C_ind & " = 1"
                sql = sql & vbCrLf & " where  idTransazione=" & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value
                cn.Execute(sql)
                SalvaValore = ""
            Else

                ' The row is found by C_riga and the cell value is written through the recordset,
                ' opened with arguments 1 and 2 so that its field can be updated.
                With rrcd1
                sql = "Select  " & C_ind & " from TempLggBusta" & ApriDbSede.NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & C_riga

                .Open(sql, cn, 1, 2)

                    .Fields(0).Value = DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value
                    .Update()
                    .Close()

                End With
            End If

        End If
        ' A DBNull cell, for example a cleared Dare amount, is never saved and the previous value
        ' comes back.
        If IsDBNull(DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value) Then
            DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        Dim C_rif As String = ""
        C_rif = DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value
        ' Numeric text is passed through Decimal before saving, except for Description, Ref_Nr and
        ' NrPr, so a reference typed as "007" is saved as typed.
        If IsNumeric(C_rif) And Not (C_ind = "Description" Or C_ind = "Ref_Nr" Or C_ind = "NrPr") Then
            Dim lValore As Decimal
            ' Passing the text through Decimal drops leading zeros, so "007.5" typed in Dare is
            ' saved as "7.5".
            lValore = C_rif
            C_rif = lValore
        End If
        If IsDBNull(C_rif) = True Then
            DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value = SalvaValore
            SalvaValore = ""

            Exit Sub
        End If
        'Comunque
        If C_ind <> "Dare" And C_ind <> "Avere" Then
            'x ora metto solo controllo
            If IsDBNull(C_rif) = True Then
                DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value = SalvaValore
                SalvaValore = ""

                Exit Sub
            End If
        End If
        ' Dare is stored in the ImportoDepositi column.
        If C_ind = "Dare" Then

            sql = sql & vbCrLf & " , B.ImportoDepositi AS Dare"


            With rrcd1
                sql = "Select  ImportoDepositi from TempLggBusta" & ApriDbSede.NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, 1, 2)
                .Fields(0).Value = C_rif
                .Update()
                .Close()

            End With

        End If

        ' Avere is stored in the ImportoPrelievi column.
        If C_ind = "Avere" Then

            sql = sql & vbCrLf & " , B.ImportoPrelievi AS Avere"
            With rrcd1
                sql = "Select  ImportoPrelievi from TempLggBusta" & ApriDbSede.NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, 1, 2)
                .Fields(0).Value = C_rif
                .Update()
                .Close()

            End With

        End If
        ' From here on, errors let execution go on, and a failed open or update on the text
        ' columns is checked before recalculation.
        On Error Resume Next
        If C_ind Like "Description" Then
            Dim C_Dscr As String
            ' Descriptions are cut to 60 characters and trimmed, so a 75-character text keeps only
            ' its first 60.
            C_Dscr = Trim(Microsoft.VisualBasic.Left(C_rif, 60))
            With rrcd1
                sql = "Select  " & C_ind & " from TempLggBusta" & ApriDbSede.NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, 1, 2)
                .Fields(0).Value = C_Dscr
                .Update()
                .Close()

            End With

        End If
        If C_ind Like "Ref_Nr" Then
            Dim C_NrRef As String
            ' References are cut to 50 characters, and NrPr below to 20, before saving.
            C_NrRef = Trim(Microsoft.VisualBasic.Left(C_rif, 50))

            With rrcd1
                sql = "Select  " & C_ind & " from TempLggBusta" & ApriDbSede.NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, 1, 2)
                If IsDBNull(C_NrRef) = True Then C_NrRef = ""
                .Fields(0).Value = C_NrRef
                .Update()
                .Close()

            End With

        End If

        If C_ind Like "NrPr" Then
            Dim C_NrPr As String
            C_NrPr = Trim(Microsoft.VisualBasic.Left(C_rif, 20))

            With rrcd1
                sql = "Select  " & C_ind & " from TempLggBusta" & ApriDbSede.NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, 1, 2)
                If IsDBNull(C_NrPr) = True Then C_NrPr = ""
                .Fields(0).Value = C_NrPr
                .Update()
                .Close()

            End With

        End If

        ' NrRes is saved with the value left by the Decimal step, without truncation.
        If C_ind Like "NrRes" Then

            With rrcd1
                sql = "Select  " & C_ind & " from TempLggBusta" & ApriDbSede.NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, 1, 2)
                .Fields(0).Value = C_rif
                .Update()
                .Close()

            End With

        End If
        ' The error is shown, and the cell is restored so that grid and table still agree, and no
        ' recalculation runs.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Err.Clear()
            DGBustaPaga.Rows(PosDgv1).Cells(C_ind).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        ' This point is reached only when every write above raised no error.
        AggiornaBLines()
        BPNCalcola_balance()
        BPNRidimensiona()

        SalvaValore = ""
    End Sub
	
	Private Sub DGBustaPaga_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGBustaPaga.DataError
		Dim Display As String
		Display = e.ToString()
		' No data error in this grid throws an exception.
		e.ThrowException = False
		
	End Sub
	
	Private Sub DGBustaPaga_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DGBustaPaga.KeyUp
        On Error Resume Next

        If DGBustaPaga Is Nothing Then
            Exit Sub
        End If

        ' Only F12 acts, and it sets every existing row and the template for new rows to height
        ' 19.
        If eventArgs.KeyCode = Keys.F12 Then
			' The rows shown, and rows created after this, take the new height.
			DGBustaPaga.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DGBustaPaga.Rows
				r.Height = 19
			Next
		Else
		End If
	End Sub
	
	
	''' <summary>
	''' ScadenziarioYN follows the check box, so Indeterminate also counts as False.
	''' </summary>
	Private Sub BPNCheck1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNCheck1.Click
        If Me.BPNCheck1.CheckState = CheckState.Checked Then
            ScadenziarioYN = True
        Else
            ScadenziarioYN = False
        End If
    End Sub
	
End Class
