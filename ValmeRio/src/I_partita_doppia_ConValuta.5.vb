' Saves edits made in the DataGrid2 transaction grid back to a per-computer work table, named
' TempLgg followed by NomePc, and handles the grid's other events and two navigation buttons. On
' end of edit, the column name decides the path: lookup columns are restored, free text and
' amounts are written to the row matching idTransazione, and dates are validated before storing.
' SalvaValore is shared state holding the value put back into a cell when an edit is refused, and
' most exits clear it. The handlers also share the connection cn, the recordsets rrcd0 and rrcd1,
' the sql buffer and the row index PosDgv1. The other handlers open a row on double-click, reset
' row heights on F12, mirror Check1 into ScadenziarioYN, and zero shared ids before switching to
' another form.
Imports ADODB
Imports ValmeRio.ModuliUniversali
Imports ValmeRio.VariabiliComuni

Partial Friend Class I_partita_doppia_ConValuta
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each row-level save is keyed by the idTransazione cell of the current row. When a save of
	''' Description, Ref_Nr, NrPr, NrRes, an amount or Quantita finishes without error, the handler
	''' ends by calling Ridimensiona and Calcola_balance.
	''' </summary>
	Private Sub DataGrid2_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit
        Dim DataOk As Boolean

        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If
        ' A row without idTransazione has no matching row in the work table, so nothing is saved.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub
        PosDgv1 = DataGrid2.CurrentRow.Index


        Dim Campo As String
        Dim CC As Integer

        Campo = DataGrid2.Columns(e.ColumnIndex).Name

        CC = e.ColumnIndex

        ' For lookup columns the typed value is discarded and SalvaValore is written back, so
        ' these cells cannot be changed by typing.
        If Campo Like "budgetitem" Then
            DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If Campo Like "NomeConto" Then
            DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If Campo Like "idContatto" Then
            DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If Campo Like "idsedecompetenza" Then
            DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        If Campo Like "idconto" Or Campo Like "IdValuta" _
         Or Campo Like "idprogetto" Or Campo Like "idProgettoRendiconto" Then
            DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        ' The pattern "Badge " ends with a space, so it matches a column name only if that name
        ' also ends with a space.
        If Campo Like "Idprogettoadmin" Or Campo Like "Badge " Then
            DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        If Campo Like "badge" Then
            DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        ' The empty branches list every column that may be edited here. Any other column name
        ' reaches the innermost branch, which treats the cell as the Definito check state.
        If Campo Like "Description" Then
        Else
            If Campo Like "Ref_Nr" Or Campo = "NrPr" Or Campo = "Quantita" Then
            Else

                If Campo Like "ImportoDepositi" Then
                Else
                    If Campo Like "ImportoPrelievi" Then
                    Else
                        If Campo Like "euroDepositi" Then
                        Else
                            If Campo Like "euroPrelievi" Then
                            Else
                                If Campo Like "DataReport" Then
                                Else
                                    If Campo Like "numerofatturaacquisto" Then
                                    Else
                                        If Campo Like "DataFattura" Then
                                        Else
                                            If Campo Like "NrRes" Then
                                            Else
                                                If Campo Like "Definito" Then
                                                    ' PosDgv1 is reset to 0, and SalvaValore is not
                                                    ' cleared on this path.
                                                    PosDgv1 = 0
                                                    Exit Sub
                                                End If
                                                Dim V As Integer

                                                ' A nonzero V checks Check3. The update has no where
                                                ' clause, so it sets Definito on every row of the
                                                ' work table.
                                                V = ControllaCheckCell(DataGrid2, e.ColumnIndex)

                                                Check3.CheckState = Windows.Forms.CheckState.Unchecked
                                                If V Then
                                                    Check3.CheckState = Windows.Forms.CheckState.Checked
                                                End If

                                                sql = "update TempLgg" & NomePc & " set Definito= " & V

                                                cn.Execute(sql)

                                                Exit Sub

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


        ' After Quantita is stored, the code does not exit and falls through to the general path
        ' below. There no branch matches, so it ends by recalculating the balance.
        If Campo = "Quantita" Then
            Dim stringa1 As String

            ' When the cell is DBNull, stringa1 stays unassigned and is then tested with IsNt.
            If Not IsDBNull(DataGrid2.Rows(PosDgv1).Cells(Campo).Value) Then stringa1 = DataGrid2.Rows(PosDgv1).Cells(Campo).Value

            If IsNt(stringa1) Then
                sql = " Update Templgg" & NomePc & " SET " & Campo & " = NULL"
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                cn.Execute(sql)
                SalvaValore = ""
                Exit Sub
            Else

                sql = "Select  " & Campo & " from TempLgg" & NomePc & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                ' A keyset recordset with pessimistic locking is opened on the single field, then
                ' assigned, updated and closed. The same pattern is used for each per-row save
                ' below.
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rrcd1.Fields(0).Value = DataGrid2.Rows(PosDgv1).Cells(Campo).Value

                rrcd1.Update()


                rrcd1.Close()
            End If
        End If

        ' Any column whose lowercased name contains "badge" is checked against the contatti table
        ' before the grid value is accepted.
        If LCase(Campo) Like "*badge*" Then
            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(Campo).Value) Then
                DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            Dim stringa As String = ""
            stringa = DataGrid2.Rows(PosDgv1).Cells(Campo).Value
            stringa = Trim(stringa)
            ' The trimmed badge is passed as a parameter of up to 255 wide characters rather than
            ' concatenated into the SQL.
            sql = "select * from contatti where Badge=?"
            Dim cmdBadge As New ADODB.Command
            cmdBadge.ActiveConnection = cn
            cmdBadge.CommandText = sql
            cmdBadge.Parameters.Append(cmdBadge.CreateParameter("Badge", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, stringa))
            With rrcd0
                .Open(cmdBadge, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' An unknown badge is refused, and the cell gets its previous value back.
                If .EOF Then
                    DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
                    SalvaValore = ""
                    .Close()
                    PosDgv1 = DataGrid2.CurrentRow.Index

                    SalvaValore = ""

                    Exit Sub

                Else
                    ' A known badge is stored only after the user confirms, in a prompt that shows
                    ' the contact's nomeSocietà. Choosing No restores the old value.
                    If MsgBox(.Fields("nomeSocietà").Value & vbCrLf & S_AskRimpiazzo,
                         MsgBoxStyle.YesNo) = vbYes Then
                        sql = "Select  " & Campo & " from TempLgg" & NomePc & ""
                        sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        rrcd1.Fields(0).Value = stringa
                        rrcd1.Update()


                        rrcd1.Close()

                        SalvaValore = ""
                        .Close()
                        Exit Sub

                    Else
                        DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
                        SalvaValore = ""
                        .Close()
                        Exit Sub
                    End If
                End If
            End With
        End If


        ' SalvaValore is cleared before the DBNull test, so a cell emptied by the user is set to
        ' "" rather than to its old value.
        SalvaValore = ""
        If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(Campo).Value) Then
            DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        Dim Mvalore As String = ""

        Mvalore = DataGrid2.Rows(PosDgv1).Cells(Campo).Value


        ' A numeric entry is rebuilt through Double, so "007" becomes "7". Description, Ref_Nr
        ' and NrPr text is kept as typed.
        If IsNumeric(Mvalore) And Not (Campo Like "Description" Or Campo Like "Ref_Nr" Or Campo = "NrPr") Then
            Dim NValoreN As Double
            NValoreN = CDbl(Mvalore)
            Mvalore = CStr(NValoreN)
        End If

        ' Date columns are first normalised by Formatta_data. A rejected date puts SalvaValore,
        ' already "" here, back into the cell by column index CC.
        If Campo Like "DataReport" Or Campo Like "DataFattura" Then

            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(Campo).Value) Then
                DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            If IsNt(Mvalore) Then
                DataGrid2.Rows(PosDgv1).Cells(Campo).Value = SalvaValore
                SalvaValore = ""
                Exit Sub

            End If

            Val_Data = CStr(Mvalore)
            Formatta_data(Val_Data, DataOk)

            ' Only a value that Formatta_data flags as invalid and still leaves non-empty is
            ' refused.
            If DataOk = False And IsNt(Val_Data) = False Then

                DataGrid2.Rows(PosDgv1).Cells(CC).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            ' DataFattura is written to every row of the work table, and this happens before the
            ' report-date checks below. A failure there resets only the grid cell.
            If Campo Like "DataFattura" Then
                DataFattura.Text = CStr(Mvalore)
                sql = "Update TempLgg" & NomePc & " Set "
                sql = sql & vbCrLf & " DataFattura = " & StringaData(Val_Data)

                cn.Execute(sql)
            End If

            ' Both date columns validate the row's dataReport cell together with C_SedeCompetenza
            ' and C_ProgettoRendiconto, so editing DataFattura also requires a valid report date.
            Dim nd As String = DataGrid2.Rows(PosDgv1).Cells("dataReport").Value
            Dim cs As Double = C_SedeCompetenza
            Dim CPr As Double = C_ProgettoRendiconto
            If IsNt(nd) Or IsNt(cs) Or IsNt(CPr) Then

                DataGrid2.Rows(PosDgv1).Cells(CC).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            If Not IsDate(nd) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)

                DataGrid2.Rows(PosDgv1).Cells(CC).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            ' The report date must pass ControllaDate twice against the Data field: once for the
            ' current project and office, then with project 0 and Id_SedeGlobale.
            If ControllaDate(CDate(Data.Text), CDate(nd), CPr, cs) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)


                DataGrid2.Rows(PosDgv1).Cells(CC).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            If ControllaDate(CDate(Data.Text), CDate(nd), 0, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)

                DataGrid2.Rows(PosDgv1).Cells(CC).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' Datareport is written only after both checks pass. It is stored from nd, the cell's
            ' value, and like DataFattura it has no where clause.
            If Campo Like "DataReport" Then
                Val_Data = CStr(nd)
                Data_report.Text = CStr(Mvalore)
                sql = "Update TempLgg" & NomePc & " Set "
                sql = sql & vbCrLf & " Datareport = " & StringaData(Val_Data)

                cn.Execute(sql)

            End If

        End If
        ' From here on, an error in the saves below is reported, and the balance is not
        ' recalculated.
        On Error GoTo ErroreSalvataggio
        If Campo Like "Description" Then
            Dim stringa As String

            ' The text is cut to 60 characters, then trimmed. For example, two leading spaces plus
            ' 70 letters keep the first 58 letters.
            stringa = Trim(Strings.Left(CStr(Mvalore), 60))

            sql = "Select  " & Campo & " from TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd1.Fields(0).Value = stringa
            rrcd1.Update()
            rrcd1.Close()

        End If

        If Campo Like "Ref_Nr" Then
            Dim stringa As String

            ' Ref_Nr is limited to 50 characters, and NrPr below to 20, each trimmed after
            ' cutting.
            stringa = Trim(Strings.Left(CStr(Mvalore), 50))

            sql = "Select  " & Campo & " from TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If IsDBNull(stringa) Then
                stringa = ""
            End If
            rrcd1.Fields(0).Value = stringa
            rrcd1.Update()
            rrcd1.Close()

        End If

        If Campo Like "numerofatturaacquisto" Then
            Dim stringa As String

            ' The invoice number is cut to 15 characters, which matches the parameter size, and is
            ' written to every row of the work table.
            stringa = Trim(Strings.Left(CStr(Mvalore), 15))

            sql = "Update TempLgg" & NomePc & " Set "
            sql = sql & vbCrLf & " NumeroFatturaAcquisto = ?"

            Dim cmdFattura As New ADODB.Command
            cmdFattura.ActiveConnection = cn
            cmdFattura.CommandText = sql
            cmdFattura.Parameters.Append(cmdFattura.CreateParameter("NumeroFatturaAcquisto", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 15, stringa))
            cmdFattura.Execute()


        End If

        If Campo Like "NrPr" Then
            Dim stringa As String

            stringa = Trim(Strings.Left(CStr(Mvalore), 20))

            sql = "Select  " & Campo & " from TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If IsDBNull(stringa) Then
                stringa = ""
            End If
            rrcd1.Fields(0).Value = stringa
            rrcd1.Update()
            rrcd1.Close()

        End If
        If Campo Like "NrRes" Then

            sql = "Select  " & Campo & " from TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' NrRes and the four amount columns store Mvalore as it is after the numeric
            ' normalisation above.
            rrcd1.Fields(0).Value = Mvalore
            rrcd1.Update()
            rrcd1.Close()

        End If
        If Campo Like "ImportoDepositi" Or Campo Like "ImportoPrelievi" _
            Or Campo Like "euroDepositi" Or Campo Like "euroPrelievi" Then

            sql = "Select  " & Campo & " from TempLgg" & NomePc & ""
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            rrcd1.Fields(0).Value = Mvalore
            rrcd1.Update()
            rrcd1.Close()

        End If
        ' Errors from resizing and from the balance recalculation are ignored.
        On Error Resume Next
        Ridimensiona()

        Calcola_balance()
        SalvaValore = ""
        Exit Sub

' Resume clears the error before cleanup. The cleanup runs with errors ignored, because rrcd1 may
' not be open or may have no pending edit.
ErroreSalvataggio:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Resume ChiudiSalvataggio
ChiudiSalvataggio:
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
        SalvaValore = ""
    End Sub


	''' <summary>
	''' Setting ThrowException to False stops the grid from raising its own exception for cell data
	''' errors.
	''' </summary>
	Private Sub DataGrid2_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError
		Dim Msg As String = e.ToString()
		e.ThrowException = False

	End Sub

	Private Sub DataGrid2_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid2.DoubleClick
		If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' If there is no current row, the error is skipped and PosDgv1 stays 0, so Visualizza is
        ' called for row 0.
        On Error Resume Next
        ' PosStart1 records the first visible row, so the scroll position can be taken back up
        ' later.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid2.CurrentRow.Index

		Cursor = System.Windows.Forms.Cursors.Default


		Visualizza()

		Cursor = System.Windows.Forms.Cursors.Default

		DCBItem.Focus()
	End Sub

	Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp

        ' Errors raised while resizing rows are ignored.
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next


        Else


        End If


    End Sub

	Private Sub Check1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Check1.Click


        ' Any state other than Checked, including Indeterminate, sets ScadenziarioYN to False.
        If Check1.CheckState = CheckState.Checked Then

            ScadenziarioYN = True
        Else

            ScadenziarioYN = False
        End If

    End Sub

	Private Sub ComContab11_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComContab11.Click



        ' The shared transfer, project, transaction and office ids are zeroed before the other
        ' form is loaded.
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        TreatForms.LoadForm("I_AnticipoExp", True)
        ' This form is hidden rather than closed, so its fields and grid keep their state.
        Me.Hide()

    End Sub

	''' <summary>
	''' This handler follows the same steps as ComContab11_Click but loads I_Prelievo.
	''' </summary>
	Private Sub ComContab14_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComContab14.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        TreatForms.LoadForm("I_Prelievo", True)
        Me.Hide()

    End Sub

End Class
