' Shows the selected row of the yearly forecast grid in the detail controls, recomputes the annual
' total from the twelve month boxes, and works out the row's currency and exchange rate. It then
' sums the same account, office and currency over earlier and later years with two queries.
' VisualizzaDettaglio fills the shared C_ variables from the grid before the queries read them, so
' their order matters. Calcola_totali writes the budget total and the rate-converted activity
' total, then calls CalcolaQuote.
Imports Microsoft.VisualBasic.VariabiliComuni
Imports Microsoft.VisualBasic.CaricaValoriControlli
Imports Microsoft.VisualBasic.PuliziaVariabili
Imports Microsoft.VisualBasic.StringaSql


Partial Friend Class Gestione_PrevisionaleAnno
    Inherits System.Windows.Forms.Form

    Public WithEvents DCSede As ComboBox
    Public WithEvents DCAttivita As ComboBox
    Public WithEvents DCBItem As ComboBox
    Public WithEvents DCTipoContributo As ComboBox
    Public WithEvents DCValute As ComboBox

    Private Sub VisualizzaDettaglio()

        If IsNothing.IsNt(anno.Text) = True Then Exit Sub
        If IsNothing.IsNt(DataGridAtt.Rows.Count) = True Then Exit Sub

        If IsNothing.IsNt(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells(0).Value) = True Then Exit Sub

        ' From here any failing grid read or lookup is skipped, so a missing column leaves its
        ' control or variable with its previous value.
        On Error Resume Next

        ' The scroll position and the row index are kept, presumably so the grid can be put back
        ' on the same row after a reload.
        C_Autonumber = DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("IdAutonumber").Value
        PosStartt = DataGridAtt.FirstDisplayedScrollingRowIndex
        PosDgvt = 0
        PosDgvt = DataGridAtt.CurrentRow.Index

        DCAttivita.Text = DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("DescrizioneAttività").Value
        C_Conto = DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("idconto").Value
        C_ContoRec = DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("idcontoRec").Value
        C_Valuta = DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("IdValuta").Value
        Mese0.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese1").Value, 2)
        Mese1.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese2").Value, 2)
        Mese2.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese3").Value, 2)
        Mese3.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("mese4").Value, 2)
        Mese4.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese5").Value, 2)
        Mese5.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese6").Value, 2)
        Mese6.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese7").Value, 2)
        Mese7.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese8").Value, 2)
        Mese8.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese9").Value, 2)
        Mese9.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese10").Value, 2)
        Mese10.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese11").Value, 2)
        Mese11.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Mese12").Value, 2)
        ' Precedente and Successivo are first shown from the grid, then overwritten by the two
        ' queries further down.
        Precedente.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Precedente").Value, 2)
        Successivo.Text = FormatNumber(DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("Successivo").Value, 2)
        C_tipocontributo = DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("idRisorsa").Value

        C_SedeCompetenza = DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("idsedecompetenza").Value

        C_Valuta = DataGridAtt.Rows(DataGridAtt.CurrentRow.Index).Cells("IdValuta").Value


        TotaleAnno.Text = 0


        '****************** Ricalcola Totale dopo la modifica 
        TotaleAnno.Text = 0
        ' Adding 0 makes each text box be treated as a number, so these lines add values instead
        ' of joining strings: twelve months of 10 give 120.
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese0.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese1.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese2.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese3.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese4.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese5.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese6.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese7.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese8.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese9.Text + 0)
        TotaleAnno.Text = TotaleAnno.Text + 0 + (Mese10.Text + 0)
        ' Only the last step is formatted to two decimals, so the running total stays unformatted
        ' until the end.
        TotaleAnno.Text = FormatNumber(TotaleAnno.Text + 0 + (Mese11.Text + 0), 2)


        '*****  cerca valuta
        If IsNothing.IsNt(C_Valuta) = True Then C_Valuta = F_ValutaReport(Id_Progetto)

        If IsNothing.IsNt(C_Valuta) = False Then
            Combo5.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

            ' A row in the project's report currency uses the project budget rate, id 1001 gets a
            ' rate of 1, and any other currency gets a rate for that year and currency
            ' description.
            If C_Valuta = F_ValutaReport(Id_Progetto) Then
                TCambio = F_TassoBudget(Id_Progetto)
            Else
                If C_Valuta = 1001 Then
                    TCambio = 1
                Else
                    TCambio = F_CambioMaxDataInforEuro(0, CDbl(anno.Text), (DCValute.Text))
                End If
            End If
        End If
        If IsNothing.IsNt(C_tipocontributo) = False Then
            With DCTipoContributo

                .Text = CaricaValore("tipocontributo", "TipoContributo", "IDtipocontributo", C_tipocontributo)

            End With
        End If


        '**************************** DCBItem ************************
        If IsNothing.IsNt(C_Conto) = False Then
            With DCBItem

                .Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
            End With
        End If

        '**************************** DcBitemOng ************************
        If IsNothing.IsNt(C_ContoRec) = False Then
            With DcBitemOng

                .Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoRec)

            End With
        End If
        If IsNothing.IsNt(C_SedeCompetenza) = False Then
            With DCSede

                .Text = CaricaValore("elencosedi", "città", "IDsede", C_SedeCompetenza)
            End With
        End If
        ' Repeats the currency lookup outside the If, so both combos are set even when C_Valuta is
        ' still empty after the fallback.
        Combo5.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        '***********************  Calcolo i Pregressi ***********************************
        '*************************In arrivo anni precedenti *****************************
        Dim rrSC3 As ADODB.Recordset = rrcd1
        sql = "Select sum("
        sql = sql & vbCrLf & " A.Mese1+ "
        sql = sql & vbCrLf & " A.Mese2+ "
        sql = sql & vbCrLf & " A.Mese3+ "
        sql = sql & vbCrLf & " A.Mese4+ "
        sql = sql & vbCrLf & " A.Mese5+ "
        sql = sql & vbCrLf & " A.Mese6+ "
        sql = sql & vbCrLf & " A.Mese7+ "
        sql = sql & vbCrLf & " A.Mese8+ "
        sql = sql & vbCrLf & " A.Mese9+ "
        sql = sql & vbCrLf & " A.Mese10+ "
        sql = sql & vbCrLf & " A.Mese11+ "
        sql = sql & vbCrLf & " A.Mese12) as Totale "
        sql = sql & vbCrLf & " from previsionaleanno A"
        ' Earlier years only, for the same project, account, office and currency as the selected row. The
        ' later-years query below uses the same filter with anno greater than the year.
        sql = sql & vbCrLf & " where anno < " & CLng(anno.Text)
        sql = sql & vbCrLf & " and idproposta = " & Id_Progetto
        sql = sql & vbCrLf & " and idconto = " & C_Conto
        sql = sql & vbCrLf & " and idsedecompetenza  = " & C_SedeCompetenza
        sql = sql & vbCrLf & " and idValuta  = " & C_Valuta
        ' From here a failing query shows its error message and carries on with the next statement
        ' instead of leaving the method.
        On Error GoTo Errore
        rrSC3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A SUM with no matching rows still returns one row holding Null, so the Null check below
        ' is what turns "no earlier years" into 0.
        If rrSC3.EOF = True Then
            Precedente.Text = 0
        Else
            '******** Precedenti ***********
            If IsNothing.IsNt(rrSC3("Totale").Value) = True Then
                Precedente.Text = 0
            Else
                Precedente.Text = FormatNumber(rrSC3("Totale").Value, 2)
            End If
        End If

        ' Closing is required before the same recordset opens the later-years query.
        rrSC3.Close()
        '*************************In arrivo anni successivi *****************************
        sql = "Select sum("
        sql = sql & vbCrLf & " A.Mese1+ "
        sql = sql & vbCrLf & " A.Mese2+ "
        sql = sql & vbCrLf & " A.Mese3+ "
        sql = sql & vbCrLf & " A.Mese4+ "
        sql = sql & vbCrLf & " A.Mese5+ "
        sql = sql & vbCrLf & " A.Mese6+ "
        sql = sql & vbCrLf & " A.Mese7+ "
        sql = sql & vbCrLf & " A.Mese8+ "
        sql = sql & vbCrLf & " A.Mese9+ "
        sql = sql & vbCrLf & " A.Mese10+ "
        sql = sql & vbCrLf & " A.Mese11+ "
        sql = sql & vbCrLf & " A.Mese12) as Totale "
        sql = sql & vbCrLf & " from previsionaleanno A"
        ' Same filter as the earlier-years query, but for years after the shown one: with year
        ' 2024, rows for 2025 onward are summed.
        sql = sql & vbCrLf & " where anno > " & CLng(anno.Text)
        sql = sql & vbCrLf & " and idproposta = " & Id_Progetto
        sql = sql & vbCrLf & " and idconto = " & C_Conto
        sql = sql & vbCrLf & " and idsedecompetenza  = " & C_SedeCompetenza
        sql = sql & vbCrLf & " and idValuta  = " & C_Valuta
        rrSC3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrSC3.EOF = True Then
            Successivo.Text = 0
        Else
            '******** Successivi ***********
            If IsNothing.IsNt(rrSC3("Totale").Value) = True Then
                Successivo.Text = 0
            Else
                Successivo.Text = FormatNumber(rrSC3("Totale").Value, 2)
            End If
        End If

        rrSC3.Close()
        rrSC3 = Nothing
      ' Leaves before the error label so the normal path never runs the handler.
      Exit Sub
Errore:
    MsgBox(Err.Description)
    ' Resume Next continues after the failed statement, so a failed Open is followed by reads and
    ' a Close on the unopened recordset, each of which shows its own message.
    Resume Next

    End Sub
    ''' <summary>
    ''' Fills the budget total and the activity total for the project, then hands on to
    ''' CalcolaQuote.
    ''' </summary>
    Private Sub Calcola_totali()
        Dim rrSC9 As New ADODB.Recordset
        sql = "Select Sum("

        ' Revisions 1 to 5 sum the matching BudgetRevised column. Any other value sums
        ' BudgetApproved when the project's report currency is 1001, and Budgetproposal otherwise.
        Select Case N_revisione
            Case 1
                sql = sql & NomeTabellaBudget & ".BudgetRevised1 "
            Case 2
                sql = sql & NomeTabellaBudget & ".BudgetRevised2  "
            Case 3
                sql = sql & NomeTabellaBudget & ".BudgetRevised3  "
            Case 4
                sql = sql & NomeTabellaBudget & ".BudgetRevised4 "
            Case 5
                sql = sql & NomeTabellaBudget & ".BudgetRevised5  "
            Case Else

                If F_ValutaReport(Id_Progetto) = 1001 Then
                    sql = sql & NomeTabellaBudget & ".BudgetApproved  "
                Else
                    sql = sql & NomeTabellaBudget & ".Budgetproposal  "
                End If
        End Select
        ' No where clause is added, so the sum covers every row in the table named by
        ' NomeTabellaBudget.
        sql = sql & vbCrLf & ") As Budget from " & NomeTabellaBudget
        rrSC9.Open(sql, cn, 3, 3)
        ' A Null sum, when there are no rows, shows the literal "0,00" instead of a formatted
        ' number.
        If Not IsNothing.IsNt(rrSC9(0).Value) Then s_budgetapproved.Text = FormatNumber(rrSC9(0).Value, 2) Else s_budgetapproved.Text = "0,00"
        rrSC9.Close()

        '********************PEr sopprimere una pecca *************************************
        On Error Resume Next
        ' Each row's yearly total is divided by its own tasso before summing. For example, 1200 at
        ' rate 1.2 and 500 at rate 1 give 1500.
        rrSC9.Open("SELECT sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/B.tasso) AS SommaDiExpenses_1_1 FROM Previsionaleanno as B where idproposta = " & Id_Progetto, cn, 3, 3)
        If Not IsNothing.IsNt(rrSC9(0).Value) Then s_budget_attività.Text = FormatNumber(rrSC9(0).Value, 2) Else s_budget_attività.Text = "0,00"
        rrSC9.Close()

        ' Runs only after both totals have been written to their text boxes.
        CalcolaQuote()

    End Sub

End Class
