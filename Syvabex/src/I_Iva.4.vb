' Handles the end of a cell edit in DataGrid2 by writing the new value to the database through the
' shared ADODB connection cn and recordset rrcd1. The column name picks the path. Lookup and
' identifier columns are reverted, amount and text columns are saved to the table named by
' NomeTemp, and NrPr goes to NomeContabilità. Date columns are checked before being copied to the
' form's date boxes and the table. Every path depends on the form-level row index PosDgv1 and on
' SalvaValore, which is put back into the cell when an edit is rejected and cleared once the edit
' is handled.
Imports ADODB
Partial Friend Class I_Iva
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after each committed cell edit; every database write below is keyed on the row's
    ''' idTransazione value, so a row without one is left alone.
    ''' </summary>
    Private Sub DataGrid2_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit


        Dim NomeColonna As String
        Dim ColIndex As Integer

        Dim DatamgBox As Boolean

        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub


        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub
        ' PosDgv1 is form-level state; the writes and the error handler at the end all address the
        ' row through it rather than through e.RowIndex.
        PosDgv1 = DataGrid2.CurrentRow.Index

        NomeColonna = DataGrid2.Columns(e.ColumnIndex).Name
        ColIndex = e.ColumnIndex

        ' Edits to these lookup and identifier columns are not saved here: the cell gets
        ' SalvaValore back and the handler ends.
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


        ' The listed columns fall through to the save logic below, as does any column not matched
        ' so far; only Definito stops here, resetting PosDgv1 to 0.
        If NomeColonna Like "tassoCambio" Then

        ElseIf NomeColonna Like "Description" Then

        ElseIf NomeColonna Like "Ref_Nr" Then
        ElseIf NomeColonna Like "ImportoDepositi" Then
        ElseIf NomeColonna Like "ImportoPrelievi" Then
        ElseIf NomeColonna Like "EuroDepositi" Then
        ElseIf NomeColonna Like "EuroPrelievi" Then
        ElseIf NomeColonna Like "DataReport" Then
        ElseIf NomeColonna Like "numerofatturaacquisto" Then
        ElseIf NomeColonna Like "DataFattura" Then
        ElseIf NomeColonna Like "NrRes" Then
        ElseIf NomeColonna Like "NrPr" Then

        ElseIf NomeColonna Like "Definito" Then
            PosDgv1 = 0
            Exit Sub
        End If

        Dim ValoreInserito As String = ""
        Dim k As Double


        ' A DBNull cell leaves ValoreInserito as the empty string, which the Quantita and date
        ' paths treat as a cleared value.
        If Not (IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value)) Then

            ValoreInserito = DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value
            ' Numeric text in value columns is round-tripped through Double so it is stored in one
            ' form, e.g. "007" becomes "7"; reference and number columns keep the text as entered.
            If IsNumeric(ValoreInserito) And Not (LCase(NomeColonna) Like "ref_nr" Or LCase(NomeColonna) Like "numerofatturaacquisto" Or LCase(NomeColonna) Like "nrres" Or LCase(NomeColonna) Like "nrpr" Or LCase(NomeColonna) Like "description") Then
                k = ValoreInserito
                ValoreInserito = k
            End If
        End If

        If NomeColonna = "Quantita" Then

            With rrcd1

                ' Clearing the quantity also clears Prezzo, because the price is derived from it
                ' below.
                If IsNt(ValoreInserito) Then
                    sql = "Update " & NomeTemp & " Set Quantita = NULL, Prezzo = NULL"
                    sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value

                    cn.Execute(sql)
                    ValoreInserito = ""
                    SalvaValore = ""
                    Exit Sub
                End If


                ' The value is written through a recordset opened with cursor type 1 (keyset) and
                ' lock type 2 (pessimistic), so ADO handles the field type instead of the value
                ' being spliced into SQL text.
                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, 1, 2)
                .Fields(0).Value = ValoreInserito
                .Update()


                .Close()


                ' Price is the row total divided by quantity, e.g. DareRendiconto 120,
                ' AvereRendiconto 0 and Quantita 4 give Prezzo 30; the extra condition keeps a
                ' zero quantity from being used as a divisor.
                sql = "Update " & NomeTemp & " Set Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"

                sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value

                sql &= vbCrLf & " and not (Quantita = 0 or Quantita is null)"
                cn.Execute(sql)

                ' Complement of the previous statement: a zero or null quantity leaves no price.
                sql = "Update " & NomeTemp & " Set Prezzo = NULL"

                sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                sql &= vbCrLf & " and (Quantita = 0 or Quantita is null)"

                cn.Execute(sql)

            End With
            Ridimensiona()

            Exit Sub
        End If


        ' NrPr is stored in NomeContabilità rather than in NomeTemp and cut to 20 characters.
        ' P_AggiornaNrPr is then called with the row's transaction number and site, and the
        ' handler ends, so NrPr never reaches the shared NrRes/NrPr block further down.
        If NomeColonna = "NrPr" Then

            Dim NrprMv As String

            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then ValoreInserito = ""


            NrprMv = Trim(Strings.Left(ValoreInserito, 20))


            Dim NumeroTransazione  As Double
            Dim ID_Sede   As Double
            With rrcd1


                sql = "Select  " & NomeColonna & " from " & NomeContabilità & ""
                sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                .Open(sql, cn, 1, 2)

                .Fields(0).Value = NrprMv

                .Update()

                .Close()

            End With

            NumeroTransazione = DataGrid2.Rows(PosDgv1).Cells("NumeroTransazione").Value
            ID_Sede  = DataGrid2.Rows(PosDgv1).Cells("IdSede").Value 
            P_AggiornaNrPr(NumeroTransazione, ID_Sede  )
            SalvaValore = ""
            ValoreInserito = ""

            Exit Sub
        End If

        ' Any other column whose cell ended up DBNull is reverted instead of written.
        If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then

            DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        If LCase(NomeColonna) Like "datareport" Or NomeColonna Like "DataFattura" Then

            If IsDBNull(DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value) Then
                DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            If IsNt(ValoreInserito) Then

                DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If


            Val_Data = ValoreInserito
            ' The edit is rejected when DatamgBox comes back False while Val_Data still holds
            ' text.
            Formatta_data(Val_Data, DatamgBox)
            If Not DatamgBox And Not IsNt(Val_Data) Then
                'sbagliato
                DataGrid2.Rows(PosDgv1).Cells(ColIndex).Value = SalvaValore
                SalvaValore = ""

                Exit Sub
            End If


            ' An invoice date is mirrored into the DataFattura box. The Update has no where
            ' clause, so it sets DataFattura on every row of NomeTemp.
            If NomeColonna Like "DataFattura" Then

                DataFattura.Text = ValoreInserito

                With rrcd1
                    sql = "Update " & NomeTemp & " Set "
                    sql &= vbCrLf & " DataFattura = " & StringaData(Val_Data)

                    cn.Execute(sql)

                End With


            End If
            Dim SalvaDatareport As String

            ' The checks below always use the row's dataReport value, even when the edited column
            ' is DataFattura.
            SalvaDatareport = DataGrid2.Rows(PosDgv1).Cells("dataReport").Value

            Dim C_SedeCompetenza1 As Double
            Dim C_ProgettoRendiconto1 As Double

            C_SedeCompetenza1 = C_SedeCompetenza
            C_ProgettoRendiconto1 = C_ProgettoRendiconto


            ' A missing report date, site or project reverts the cell without a message.
            If IsNt(SalvaDatareport) Or IsNt(C_SedeCompetenza1) Or IsNt(C_ProgettoRendiconto1) Then
                DataGrid2.Rows(PosDgv1).Cells(ColIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If


            If Not IsDate(SalvaDatareport) Then
                MsgBox(S_WrongDate, 16)
                DataGrid2.Rows(PosDgv1).Cells(ColIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            ' The date pair must pass ControllaDate twice: once for the current project and site
            ' of competence, then with project 0 for the global site Id_SedeGlobale. Either
            ' failure shows S_WrongDate and reverts.
            If Not ControllaDate(CDate(Data.Text), CDate(SalvaDatareport), C_ProgettoRendiconto1, C_SedeCompetenza1) Then
                MsgBox(S_WrongDate(), 16)
                DataGrid2.Rows(PosDgv1).Cells(ColIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If

            If Not ControllaDate(CDate(Data.Text), CDate(SalvaDatareport), 0, Id_SedeGlobale) Then
                MsgBox(S_WrongDate(), 16)
                DataGrid2.Rows(PosDgv1).Cells(ColIndex).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            ' A report date is mirrored into the Data_report box and, with no where clause,
            ' applied to every row of NomeTemp.
            If LCase(NomeColonna) Like "datareport" Then
                Val_Data = SalvaDatareport
                Data_report.Text = ValoreInserito
                With rrcd1
                    sql = "Update " & NomeTemp & " Set "
                    sql &= vbCrLf & " Datareport = " & StringaData(Val_Data)

                    cn.Execute(sql)

                End With


            End If

        End If
        ' From here on, an error in the writes below reverts the cell and skips the rest.
        On Error GoTo ErroreScrittura
        If NomeColonna Like "Description" Then
            Dim DescrMV As String

            ' Descriptions are trimmed and cut to 60 characters before saving.
            DescrMV = Trim(Strings.Left(ValoreInserito, 60))

            With rrcd1

                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value


                .Open(sql, cn, 1, 2)
                .Fields(0).Value = DescrMV

                .Update()

                .Close()


            End With


        End If


        If NomeColonna Like "Ref_Nr" Then
            Dim RefNrMV As String

            ' Reference numbers are cut to 50 characters.
            RefNrMV = Trim(Strings.Left(ValoreInserito, 50))


            With rrcd1

                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value


                .Open(sql, cn, 1, 2)
                If IsDBNull(RefNrMV) Then
                    RefNrMV = ""
                End If
                .Fields(0).Value = RefNrMV

                .Update()

                .Close()


            End With
        End If

        If LCase(NomeColonna) Like "numerofatturaacquisto" Then

            Dim SalvaRefNr As String
            ' The invoice number is cut to 15 characters, and single quotes are doubled so it
            ' stays a valid SQL literal, e.g. O'Neil becomes O''Neil. The statement has no where
            ' clause, so every row of NomeTemp gets it.
            SalvaRefNr = Trim(Strings.Left(ValoreInserito, 15))


            sql = "Update " & NomeTemp & "  Set "

            sql &= vbCrLf & " NumeroFatturaAcquisto = '" & Replace(SalvaRefNr, "'", "''") & "'"

            cn.Execute(sql)
        End If

        If NomeColonna Like "NrRes" Or NomeColonna Like "NrPr" Then
            With rrcd1


                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value

                .Open(sql, cn, 1, 2)

                .Fields(0).Value = ValoreInserito

                .Update()

                .Close()
            End With

        End If


        ' After any deposit or withdrawal amount changes, the counterpart and total calculations
        ' are run again so they reflect the new value.
        If NomeColonna Like "ImportoDepositi" Or NomeColonna Like "ImportoPrelievi" Or NomeColonna Like "EuroDepositi" Or NomeColonna Like "EuroPrelievi" Then
            With rrcd1


                sql = "Select  " & NomeColonna & " from " & NomeTemp & ""
                sql &= vbCrLf & " where  idTransazione=" & DataGrid2.Rows(PosDgv1).Cells("idTransazione").Value
                .Open(sql, cn, 1, 2)

                .Fields(0).Value = ValoreInserito

                .Update()

                .Close()

            End With

            CalcolaContropartite()
            CalcolaTotaliPCP()

        End If


        If NomeColonna Like "tassoCambio" Then

            If IsNumeric(ValoreInserito) Then
                ' Invariant culture writes the rate with a dot separator whatever the user's
                ' locale, e.g. 1,25 entered on an Italian system becomes 1.25 in the SQL. The rate
                ' is applied to every row, and non-numeric input is ignored.
                sql = " UPDATE " & NomeTemp & " SET  " & NomeColonna & " = " & CDbl(ValoreInserito).ToString(System.Globalization.CultureInfo.InvariantCulture)
                cn.Execute(sql)
            End If

        End If

        Ridimensiona()

        SalvaValore = ""
        Exit Sub
' Reached on any error from the writes after On Error. A pending recordset edit is cancelled and
' rrcd1 is closed so the next Open on the shared recordset starts from a closed state. The error
' text is shown and the cell reverts to SalvaValore.
ErroreScrittura:
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        MsgBox(Err.Description, 16)
        DataGrid2.Rows(PosDgv1).Cells(ColIndex).Value = SalvaValore
        SalvaValore = ""


    End Sub


    Private Sub DataGrid2_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError

        Dim ErroreDati As String
        ErroreDati = e.ToString

        ' Grid parsing and formatting errors are swallowed so the grid does not raise them; the
        ' value checks are done in CellEndEdit instead.
        e.ThrowException = False

    End Sub

    Private Sub I_Iva_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors from Back_Form are ignored so closing the form always completes.
        On Error Resume Next
        Back_Form()
    End Sub
End Class
