' Saves edits to a payment-batch grid and prepares the batch when the user opens an emission tab,
' writing straight to the database through the shared connection cn and recordset rrcd1. A cell
' edit is written both to the supplier's record in Contatti and to the batch row in
' FornitoriEmettiPagamenti. IBAN edits are validated first and also copy the bank fields. The two
' tab handlers take opposite states of CheckBox1, so only one of them does work for a given
' setting. Each stamps dates and the company IBAN on unpresented rows of batch Id_Distinta, fills
' IdContoRF where it is zero, then reloads totals and layout.
Imports System.Windows.Forms
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class PagamentiEmissione2
	Inherits System.Windows.Forms.Form

	Private Sub DataGrid1_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' Leaves when the current row has no idAutonumber, since every later update is keyed on
        ' that row's IdFornitore or IdAutonumber.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idAutonumber").Value) Then Exit Sub
        ' Saves the scroll position and edited row index; PosDgv1 is the row read and written from
        ' here on.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        Dim NomeCampo As String
        NomeCampo = DataGrid1.Columns(e.ColumnIndex).Name
        Dim tt As Integer
        tt = e.ColumnIndex
        ' Only CCorrente, Iban, SWIFT, Banca, Intestatario, NumeroFattura and Sportello reach the
        ' save code at GGG; any other column just records the position, clears SalvaValore and
        ' leaves without writing anything.
        If NomeCampo = "CCorrente" Or NomeCampo = "Iban" Then
        Else

            If NomeCampo = "SWIFT" Or NomeCampo = "Banca" Or NomeCampo = "Intestatario" Then GoTo GGG

            If NomeCampo = "NumeroFattura" Then GoTo GGG

            If NomeCampo = "Sportello" Then GoTo GGG

            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            SalvaValore = ""
            Exit Sub
        End If
GGG:
        Dim wNum70 As String = ""
        ' A DBNull cell leaves wNum70 empty, so an emptied cell is saved as an empty string rather
        ' than skipped.
        If Not IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value) Then
            wNum70 = DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value
        End If

        Dim A As String
        Dim A1 As String
        If IsNumeric(wNum70) And NomeCampo = "CCorrente" Then
            Dim l As Integer
            l = VB.Len(wNum70)
            l = 12 - l
            For i = 0 To l
                wNum70 = " " & wNum70
            Next
        End If
        If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value) Then wNum70 = ""

        ' Line breaks are stripped and the value is cut to a fixed maximum per column, e.g. a
        ' 70-character SWIFT value is saved as its first 50 characters, trimmed.
        A = Trim(wNum70)
        A = Trim(A)
        A = Replace(A, vbCrLf, "")
        If NomeCampo = "CCorrente" Then A = Trim(VB.Left(A, 30))
        If NomeCampo = "SWIFT" Then A = Trim(VB.Left(A, 50))
        If NomeCampo = "NomeConto" Then A = Trim(VB.Left(A, 60))
        If NomeCampo = "Intestatario" Then A = Trim(VB.Left(A, 50))
        If NomeCampo = "ABI" Then A = VB.Left(A, 5)
        If NomeCampo = "CAB" Then A = VB.Left(A, 5)
        If NomeCampo = "CIN" Then A = VB.Left(A, 3)

        ' IBAN edits follow their own path and exit before the generic single-column save below.
        If NomeCampo = "Iban" Then
            'Verifichiamo che L'Iban sia esatto 
            With rrcd1
                ' On a failed check the cell goes back to SalvaValore only when Errore is set;
                ' otherwise the rejected text stays in the grid and nothing is written.
                If Not VerificaIban(A) Then
                    If Errore Then
                        DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value = SalvaValore
                        SalvaValore = ""
                    End If
                Else
                    ' On success, the supplier's Contatti record gets the IBAN and P_Cin, plus
                    ' P_Abi, P_Cab and P_CCorr when IsNt does not reject them, as left after
                    ' VerificaIban returns.
                    C_IBAN = A
                    sql = "Select * from Contatti"
                    sql = sql & vbCrLf & " where  IdContatto=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
                    .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    .Fields("Iban").Value = C_IBAN
                    .Fields("Cin").Value = P_Cin
                    If Not IsNt(P_Abi) Then
                        .Fields("Abi").Value = P_Abi
                    End If
                    If Not IsNt(P_Cab) Then
                        .Fields("Cab").Value = P_Cab
                    End If
                    If Not IsNt(P_CCorr) Then .Fields("Ccorrente").Value = P_CCorr
                    .Update()
                    .Close()
                    ' The same values are copied to every FornitoriEmettiPagamenti row of this
                    ' supplier in batch Id_Distinta, not only the edited row; single quotes are
                    ' doubled so the text stays inside its SQL literal.
                    sql = "UPDATE FornitoriEmettiPagamenti Set Iban='" & Replace(C_IBAN, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)

                    sql = "UPDATE FornitoriEmettiPagamenti Set Cin='" & Replace(P_Cin, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                    cn.Execute(sql)

                    ' Abi, Cab and Ccorrente use the same IsNt tests as the Contatti write, so
                    ' both tables receive the same set of fields.
                    If Not IsNt(P_Abi) Then
                        sql = "UPDATE FornitoriEmettiPagamenti Set Abi='" & Replace(P_Abi, "'", "''") & "'"
                        sql = sql & vbCrLf & " where  idFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
                        sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                    End If

                    If Not IsNt(P_Cab) Then
                        sql = "UPDATE FornitoriEmettiPagamenti Set Cab='" & Replace(P_Cab, "'", "''") & "'"
                        sql = sql & vbCrLf & " where  idFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
                        sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                    End If

                    If Not IsNt(P_CCorr) Then
                        sql = "UPDATE FornitoriEmettiPagamenti Set Ccorrente='" & Replace(P_CCorr, "'", "''") & "'"
                        sql = sql & vbCrLf & " where  idFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
                        sql = sql & vbCrLf & " AND NumeroDistinta=" & Id_Distinta
                        cn.Execute(sql)
                    End If

                End If
            End With
            ' Layout is refreshed and the saved original value cleared even when the IBAN was
            ' rejected.
            Ridimensiona()
            SalvaValore = ""
            wNum70 = ""
            Exit Sub
        End If
        ''''''''Aggiorniamo i campi del Sql''''''''''''''
        '''''Aggiorniamo Il Fornitore

        A1 = NomeCampo
        If A1 = "NomeConto" Then A1 = "Banca"
        ' NumeroFattura is stored only on the batch row; the other saved columns also update the
        ' supplier master in Contatti.
        If A1 <> "NumeroFattura" Then
            With rrcd1
                ' The grid column name becomes the SQL column name, so grid column names must
                ' match the Contatti and FornitoriEmettiPagamenti columns.
                sql = "Select  " & A1 & " from Contatti"
                sql = sql & vbCrLf & " where  IdContatto=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Try
                    .Fields(0).Value = A
                    .Update()
                Finally
                    ' Runs whether or not Update succeeded: a pending edit is cancelled before
                    ' Close, so a failed write does not leave rrcd1 open. If no Contatti row
                    ' matches, the assignment to Fields(0) throws and only Close runs.
                    If Not .EOF AndAlso .EditMode <> EditModeEnum.adEditNone Then .CancelUpdate()
                    .Close()
                End Try
            End With
        End If
        ''''' Aggiorniamo Il Conto 
        With rrcd1
            ' This second write targets exactly one batch row through IdAutonumber, unlike the
            ' Contatti write, which is keyed on the supplier.
            sql = "Select  " & NomeCampo & " from FornitoriEmettiPagamenti"
            sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid1.Rows(PosDgv1).Cells("IdAutonumber").Value
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Try
                .Fields(0).Value = A
                .Update()
            Finally
                If Not .EOF AndAlso .EditMode <> EditModeEnum.adEditNone Then .CancelUpdate()
                .Close()
            End Try
        End With
        ' Same closing sequence as the IBAN path: re-layout, then clear SalvaValore so the next
        ' edit starts clean.
        Ridimensiona()
        SalvaValore = ""
        wNum70 = ""
    End Sub

	''' <summary>
	''' Runs only when CheckBox1 is checked; TabPage2_Enter covers the unchecked case, so the two
	''' preparations are alternatives.
	''' </summary>
	Private Sub TabPage3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage3.Enter
        If CheckBox1.Checked = False Then Exit Sub
        ' Both dates are required: an empty presentation date (TextBox2) or value date (TextBox1)
        ' shows a message, moves focus back and leaves with no update.
        If IsNt(TextBox2.Text) Then
            MsgBox(S_WrongData)
            TextBox2.Focus()
            Exit Sub
        End If
        If IsNt(TextBox1.Text) Then
            MsgBox(S_WrongData & vbCrLf & "Inserisci la Data Valuta")
            TextBox1.Focus()
            Exit Sub
        End If
        If Not IsNt(TextBox2.Text) Then
            ' Only rows with Presentata = 0 are stamped, so rows of the batch already presented
            ' keep their dates.
            sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            cn.Execute(sql)
            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            cn.Execute(sql)
        End If
        If Not IsNt(TextBox1.Text) Then
            sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            cn.Execute(sql)
        End If
        ' The company IBAN is written only when IbanSwift has text; otherwise MioIban stays as it
        ' was.
        If Not IsNt(IbanSwift.Text) Then
            sql = "Update PagamentiDistintaDefinitiva  SET MioIban='" & Replace(IbanSwift.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            cn.Execute(sql)
        End If

        '   Reimpostiamo in IdContoRF la Las Iban_iva PER gli addebiti RF
        sql = " UPDATE FornitoriEmettiPagamenti Set IdContoRF = "
        sql = sql & vbCrLf & " (Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriEmettiPagamenti.IdFornitore )"
        sql = sql & vbCrLf & " WHERE IdContoRF  =0"
        sql = sql & vbCrLf & " AND NOT(Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriEmettiPagamenti.IdFornitore ) IS NULL"
        sql = sql & vbCrLf & " AND   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND  Not Manuale = 2"
        cn.Execute(sql)


        ' Reload, totals, exchange rate and the two layouts run after the updates, so they work on
        ' the data just written.
        CaricaValoriDistinta()
        CalcolaTotale()
        AggiornaTassoCambio()
        RidimensionaEmissioneES()
        RidimensionaCsv()
    End Sub

	''' <summary>
	''' Mirror of TabPage3_Enter for the unchecked case: every update here is also limited to Sepa =
	''' 1 and Manuale other than 2.
	''' </summary>
	Private Sub TabPage2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage2.Enter
        If CheckBox1.Checked Then Exit Sub
        If IsNt(TextBox2.Text) Then
            MsgBox(S_WrongData)
            TextBox2.Focus()

            Exit Sub
        End If
        If IsNt(TextBox1.Text) Then
            MsgBox(S_WrongData & vbCrLf & "Inserisci la Data Valuta")
            TextBox1.Focus()

            Exit Sub
        End If
        If Not IsNt(TextBox2.Text) Then
            sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa =1"
            sql = sql & vbCrLf & " AND Presentata =0"
            sql = sql & vbCrLf & " AND  Not Manuale = 2"
            cn.Execute(sql)
            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa =1"
            sql = sql & vbCrLf & " AND Presentata =0"
            sql = sql & vbCrLf & " AND  Not Manuale = 2"
            cn.Execute(sql)
        End If
        If Not IsNt(TextBox1.Text) Then
            sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa =1"
            sql = sql & vbCrLf & " AND Presentata =0"
            sql = sql & vbCrLf & " AND  Not Manuale = 2"
            cn.Execute(sql)
        End If
        If Not IsNt(IbanSwift.Text) Then
            sql = "Update PagamentiDistintaDefinitiva  SET MioIban='" & Replace(IbanSwift.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            sql = sql & vbCrLf & " AND Sepa =1"
            sql = sql & vbCrLf & " AND  Not Manuale = 2"
            cn.Execute(sql)
        End If
        '' QUi Aggiorniamo a Conti Generale la Moneta Assegnata
        sql = "UPDATE   FornitoriEmettiPagamenti set  IdValuta = (Select IdValuta From Banchesedi where IdConto = FornitoriEmettiPagamenti.idBanca)"
        sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND Sepa =1"
        sql = sql & vbCrLf & " AND Presentata =0"
        sql = sql & vbCrLf & " AND  Not Manuale = 2"
        cn.Execute(sql)
        '  Reimpostiamo in IdContoRF la Las Iban_iva PER gli addebiti RF
        sql = " UPDATE FornitoriEmettiPagamenti Set IdContoRF = "
        sql = sql & vbCrLf & " (Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriEmettiPagamenti.IdFornitore )"
        sql = sql & vbCrLf & " WHERE IdContoRF  =0"
        sql = sql & vbCrLf & " AND NOT(Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriEmettiPagamenti.IdFornitore ) IS NULL"
        sql = sql & vbCrLf & " AND   numerodistinta = " & Id_Distinta
        ' Unlike the TabPage3 version, this IdContoRF fill skips the Presentata test and touches
        ' only SEPA, non-Manuale-2 rows.
        sql = sql & vbCrLf & " AND Sepa =1"
        sql = sql & vbCrLf & " AND  Not Manuale = 2"
        cn.Execute(sql)

        ' Ends with RidimensionaEmissione in place of the ES and CSV layouts used by
        ' TabPage3_Enter.
        CaricaValoriDistinta()
        CalcolaTotale()
        AggiornaTassoCambio()
        RidimensionaEmissione()
    End Sub
End Class
