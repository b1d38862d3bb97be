' Saves an in-grid edit back to the database as soon as a cell leaves edit mode, choosing the
' write by column name. Single-row fields are written through rrcd1: it opens a one-column keyset
' recordset on the row's idTransazione, sets Fields(0) and calls Update. Report and invoice dates
' and the purchase invoice number are written with UPDATE statements that match every
' PartitaDoppia row sharing N_transizione and Sede_Passaggio. Rejected input usually puts
' SalvaValore back into the cell. Most exits after a column is matched clear SalvaValore, and many
' also reset N_transizione and Sede_Passaggio to 0, so those values are expected to hold the row's
' data before the edit ends.
Imports ADODB

Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    Private Sub DataGrid1_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit

        If DataGrid1 Is Nothing Then Exit Sub

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Dim value As String

        ' The row's idTransazione keys every single-row write below, so a row without one is left
        ' untouched.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub

        ' The scroll offset and current row index go into shared fields here. They are captured
        ' again on most exit paths, from the grid's state at that moment.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Dim Nome_Campo = DataGrid1.Columns(e.ColumnIndex).Name
        Dim Col_Index = e.ColumnIndex
        Dim DataValida As Boolean

        ' Only these seven columns reach the code up to the On Error section. Any other column
        ' jumps to VediBadge, which acts only on columns whose lowercased name contains "badge",
        ' so edits to other columns write nothing.
        Select Case Nome_Campo
            Case "Datareport"
            Case "Description"
            Case "Ref_Nr"
            Case "DataFattura"
            Case "NumeroFatturaAcquisto"
            Case "NrRes"
            Case "NrPr"
            Case Else
                GoTo VediBadge
        End Select

        ' A DBNull cell becomes an empty string, so the later Left, Trim and IsNt calls always get
        ' text.
        value = ""
        If Not IsDBNull(DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value) Then
            value = DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value
        End If

        Dim ValoreNumerico As Double
        ' Numeric text is round-tripped through Double only for Quantita; other fields keep the
        ' text as typed, so a reference typed as "0042" is stored as "0042".
        If IsNumeric(value) AndAlso Nome_Campo = "Quantita" Then
            ValoreNumerico = value
            value = ValoreNumerico
        End If
        If Nome_Campo = "Quantita" Then
            With rrcd1
                If IsNt(value) Then
                    sql = "Update " & NomeContabilità & " Set Quantita = NULL, Prezzo = NULL"
                    sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value
                    cn.Execute(sql)
                    value = ""
                    SalvaValore = ""

                    Exit Sub
                End If

                sql = "Select  " & Nome_Campo & " from " & NomeContabilità & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                .Fields(0).Value = value
                .Update()
                .Close()

            End With

            sql = "Update " & NomeContabilità & " Set Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value
            sql = sql & vbCrLf & " and not (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)

            sql = "Update " & NomeContabilità & " Set Prezzo = NULL"
            sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value
            sql = sql & vbCrLf & " and (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)
            If CheckErrT.CheckState = 1 Or CheckErr1.CheckState = 1 Or CheckErr2.CheckState = 1 Or
       CheckErr3.CheckState = 1 Or CheckErr4.CheckState = 1 Or CheckErr5.CheckState = 1 Or
       CheckErr6.CheckState = 1 Or CheckErr7.CheckState = 1 Or CheckErr8.CheckState = 1 Or
       CheckErr9.CheckState = 1 Or CheckErr11.CheckState = 1 Or CheckErr10.CheckState = 1 Then
                RidimensionaErr()
            Else
                Ridimensiona()
            End If

            Exit Sub

        End If
        ' NrPr keeps its first 20 characters and is then trimmed, so "  PR-12  " is stored as
        ' "PR-12". It goes to the table named by NomeContabilità, while Description and Ref_Nr go
        ' to PartitaDoppia.
        If Nome_Campo = "NrPr" Then
            If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value) Then
                value = ""
            End If
            Dim ValuePre As String = Trim(Microsoft.VisualBasic.Left(value, 20))

            With rrcd1
                sql = "Select  " & Nome_Campo & " from " & NomeContabilità & ""
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                .Fields(0).Value = ValuePre
                .Update()
                .Close()

            End With

            ' P_AggiornaNrPr gets the row's own NumeroTransazione and IdSede cells, not
            ' N_transizione and Sede_Passaggio, and this path never calls Ridimensiona or
            ' RidimensionaErr.
            Dim xt As Double = DataGrid1.Rows(PosDgv1).Cells("NumeroTransazione").Value
            Dim xs As Double = DataGrid1.Rows(PosDgv1).Cells("IdSede").Value
            P_AggiornaNrPr(xt, xs)
            SalvaValore = ""
            value = ""

            Exit Sub

        End If

        ' Both date columns share the first checks. A cell cleared to DBNull gets SalvaValore
        ' back. Empty text exits without writing anything. Text that Formatta_data rejects is
        ' replaced by SalvaValore.
        If Nome_Campo = "Datareport" Or
            Nome_Campo = "DataFattura" Then
            If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value) Then
                DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value = SalvaValore
                SalvaValore = ""

                Exit Sub
            End If
            If IsNt(value) Then
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index

                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub
            End If
            ' Formatta_data receives the typed text through Val_Data and reports its verdict
            ' through DataValida, which is read straight after the call.
            Val_Data = value

            Formatta_data(Val_Data, DataValida)


            If DataValida = False And IsNt(Val_Data) = False Then

                DataGrid1.Rows(PosDgv1).Cells(Col_Index).Value = SalvaValore


                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index

                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0

                Exit Sub
            End If

            ' DataFattura is written with no further checks, in the form StringaData builds, to
            ' every PartitaDoppia row with this Numerotransazione and IdSede.
            If Nome_Campo = "DataFattura" Then
                sql = "Update Partitadoppia Set "

                sql = sql & vbCrLf & " DataFattura = " & StringaData(Val_Data)
                sql = sql & vbCrLf & "where Numerotransazione = " & N_transizione
                sql = sql & vbCrLf & "AND IdSede = " & Sede_Passaggio
                cn.Execute(sql)
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index

                ' Twelve CheckErr boxes are tested here. If any of them is checked,
                ' RidimensionaErr runs; otherwise Ridimensiona runs. The Datareport path ends with
                ' the same test.
                If CheckErrT.CheckState = 1 Or CheckErr1.CheckState = 1 Or CheckErr2.CheckState = 1 Or
               CheckErr3.CheckState = 1 Or CheckErr4.CheckState = 1 Or CheckErr5.CheckState = 1 Or
               CheckErr6.CheckState = 1 Or CheckErr7.CheckState = 1 Or CheckErr8.CheckState = 1 Or
               CheckErr9.CheckState = 1 Or CheckErr11.CheckState = 1 Or CheckErr10.CheckState = 1 Then
                    RidimensionaErr()
                Else
                    Ridimensiona()
                End If
                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub
            End If

            ' Datareport needs more data from the row: its report and transaction dates and the
            ' ids of its competence site and reporting project. A DBNull id becomes 0 before the
            ' IsNt test.
            Dim datareport As String = Convert.ToString(DataGrid1.Rows(PosDgv1).Cells("dataReport").Value)
            Dim datatransazione As String = Convert.ToString(DataGrid1.Rows(PosDgv1).Cells("datatransazione").Value)

            Dim IdSedeCompetenza As Double = If(IsDBNull(DataGrid1.Rows(PosDgv1).Cells("IdSedeCompetenza").Value), 0, DataGrid1.Rows(PosDgv1).Cells("IdSedeCompetenza").Value)
            Dim IdProgettoRendiconto As Double = If(IsDBNull(DataGrid1.Rows(PosDgv1).Cells("IdProgettoRendiconto").Value), 0, DataGrid1.Rows(PosDgv1).Cells("IdProgettoRendiconto").Value)

            If IsNt(datareport) Or IsNt(datatransazione) Or IsNt(IdSedeCompetenza) Or IsNt(IdProgettoRendiconto) Then
                DataGrid1.Rows(PosDgv1).Cells(Col_Index).Value = SalvaValore


                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index

                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub
            End If

            ' LaDataDefProgetto supplies the earliest report date accepted for the row's reporting
            ' project.
            Dim Data_minima As DateTime = LaDataDefProgetto(IdProgettoRendiconto)

            ' The IsDate checks come first, so the comparison below only sees text that converts
            ' to a date. Failing either check shows S_WrongDate and restores the cell.
            If Not IsDate(datareport) Or Not IsDate(datatransazione) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)

                DataGrid1.Rows(PosDgv1).Cells(Col_Index).Value = SalvaValore

                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index

                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub
            End If
            ' datareport is a string converted to a date for this comparison. A report date equal
            ' to Data_minima passes; one day earlier shows S_WrongDate and restores the cell.
            If datareport < Data_minima Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)

                DataGrid1.Rows(PosDgv1).Cells(Col_Index).Value = SalvaValore

                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index

                SalvaValore = ""
                N_transizione = 0
                Sede_Passaggio = 0
                Exit Sub
            End If


            If Nome_Campo = "Datareport" Then
                ' The stored value is the cell text read into datareport, replacing whatever
                ' Formatta_data left in Val_Data. Like DataFattura, it is written to all rows of
                ' this transaction and site.
                Val_Data = datareport

                sql = "Update Partitadoppia Set "

                sql = sql & vbCrLf & " Datareport = " & StringaData(Val_Data)
                sql = sql & vbCrLf & "where Numerotransazione = " & N_transizione
                sql = sql & vbCrLf & "AND IdSede = " & Sede_Passaggio
                cn.Execute(sql)

            End If
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index

            If CheckErrT.CheckState = 1 Or CheckErr1.CheckState = 1 Or CheckErr2.CheckState = 1 Or
           CheckErr3.CheckState = 1 Or CheckErr4.CheckState = 1 Or CheckErr5.CheckState = 1 Or
           CheckErr6.CheckState = 1 Or CheckErr7.CheckState = 1 Or CheckErr8.CheckState = 1 Or
           CheckErr9.CheckState = 1 Or CheckErr11.CheckState = 1 Or CheckErr10.CheckState = 1 Then
                RidimensionaErr()
            Else
                Ridimensiona()
            End If

            SalvaValore = ""
            N_transizione = 0
            Sede_Passaggio = 0
            Exit Sub

        End If


        ' From here on, errors are skipped rather than raised. A failed write to Description,
        ' Ref_Nr, the invoice number or NrRes is reported and the cell gets its previous value
        ' back before the cleanup below runs.
        On Error Resume Next

        ' Description keeps at most 60 characters and is then trimmed: a 75-character text keeps
        ' its first 60, minus any leading or trailing spaces. A cell cleared to DBNull gets its
        ' previous value back and nothing is written.
        If Nome_Campo = "Description" Then

            If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value) Then
                DataGrid1.Rows(PosDgv1).Cells(Col_Index).Value = SalvaValore
                SalvaValore = ""

                Exit Sub
            End If

            Dim ValuePre As String = Trim(Microsoft.VisualBasic.Left(value, 60))

            With rrcd1
                sql = "Select  " & Nome_Campo & " from PartitaDoppia"
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                .Fields(0).Value = ValuePre
                .Update()
                .Close()

            End With

        End If

        ' Ref_Nr keeps at most 50 characters. Unlike Description, a cleared cell is not restored;
        ' an empty string is written instead.
        If Nome_Campo = "Ref_Nr" Then
            Dim ValuePre As String = Trim(Microsoft.VisualBasic.Left(value, 50))

            With rrcd1
                sql = "Select  " & Nome_Campo & " from PartitaDoppia"
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If IsDBNull(ValuePre) Then
                    ValuePre = ""
                End If
                .Fields(0).Value = ValuePre
                .Update()
                .Close()
            End With
        End If
        ' The purchase invoice number keeps 15 characters, and its single quotes are doubled for
        ' the SQL literal. Like the dates, it is set on every row of this transaction and site.
        If Nome_Campo = "NumeroFatturaAcquisto" Then
            Dim ValuePre As String = Trim(Microsoft.VisualBasic.Left(value, 15))

            sql = "Update Partitadoppia Set "
            sql = sql & vbCrLf & " NumeroFatturaAcquisto = '" & Replace(ValuePre, "'", "''") & "'"
            sql = sql & vbCrLf & "where Numerotransazione = " & N_transizione
            sql = sql & vbCrLf & "AND IdSede = " & Sede_Passaggio
            cn.Execute(sql)

        End If

        If Nome_Campo = "NrRes" Or Nome_Campo = "NrPr" Then

            With rrcd1
                sql = "Select  " & Nome_Campo & " from PartitaDoppia"
                sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                .Fields(0).Value = value
                .Update()
                .Close()
            End With
        End If

        ' An open rrcd1 is closed here so that the next Open on it does not find a recordset left
        ' open by a failed Update.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Critical)
            DataGrid1.Rows(PosDgv1).Cells(Col_Index).Value = SalvaValore
            If rrcd1.State <> ObjectStateEnum.adStateClosed Then rrcd1.Close()
            Err.Clear()
        End If

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        SalvaValore = ""
        N_transizione = 0
        Sede_Passaggio = 0
        Exit Sub

' This label is reached only through the GoTo, which jumps past the On Error statement, so errors
' in the badge lookup are raised rather than skipped.
VediBadge:

        ' LCase plus Like "*badge*" matches any column whose name contains badge in any letter
        ' case, such as "IdBadge".
        If LCase(Nome_Campo) Like "*badge*" Then
            If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value) Then
                DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value = SalvaValore
                SalvaValore = ""

                Exit Sub
            End If
            ' The trimmed text is both the lookup key and the value later stored. Its quotes are
            ' doubled only inside the query.
            Dim tb As String = DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value
            tb = Trim(tb)

            'vedi se esiste badge
            sql = "select * from contatti where Badge='" & Replace(tb, "'", "''") & "'"


            With rrcd0
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' When no contact has this badge, the previous value is restored and nothing is
                ' written.
                If .EOF Then
                    DataGrid1.Rows(PosDgv1).Cells(Col_Index).Value = SalvaValore
                    SalvaValore = ""
                    rrcd0.Close()


                    PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                    PosDgv1 = 0
                    PosDgv1 = DataGrid1.CurrentRow.Index

                    SalvaValore = ""
                    Exit Sub

                End If


                ' Only the first matching contact's nomeSocietà is shown, followed by
                ' S_AskRimpiazzo. Yes writes the trimmed badge into the same-named PartitaDoppia
                ' column of this row; No restores SalvaValore.
                If MsgBox(rrcd0.Fields("nomeSocietà").Value & vbCrLf & S_AskRimpiazzo, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    sql = "Select  " & Nome_Campo & " from PartitaDoppia"
                    sql = sql & vbCrLf & " where  idTransazione=" & DataGrid1.Rows(PosDgv1).Cells("idTransazione").Value

                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    rrcd1.Fields(0).Value = tb
                    rrcd1.Update()
                    rrcd1.Close()
                Else

                    DataGrid1.Rows(PosDgv1).Cells(Nome_Campo).Value = SalvaValore
                    SalvaValore = ""
                    If rrcd1.State <> ObjectStateEnum.adStateClosed Then rrcd1.Close()

                End If


                ' rrcd0 is closed after either answer, so the next badge edit can open it again.
                rrcd0.Close()


            End With

        End If

        ' Columns that match neither list also arrive here, getting only the position refresh and
        ' the reset of shared state.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        SalvaValore = ""
        N_transizione = 0
        Sede_Passaggio = 0
        Exit Sub
    End Sub
End Class
