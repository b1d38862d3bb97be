' Lets the user choose an account and a date range, totals the double-entry movements of the
' current account, and works out a reporting amount for a chosen account. Calcola_totali sums the
' movements of Id_conto in partitadoppia that pass every active filter. Calcola_Totale adds the
' matching partitadoppiaextra balance of C_Conto to the rows ticked in the grid, scaled by the
' percentage in Perc. Ticking a grid cell writes Seleziona to the database before Calcola_Totale
' runs. The methods share the sql string, the rrcd1 and rrcd2 recordsets and the connection cn.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Movimenti_contoImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that DataGrid1_CellMouseClick can bind to it through its Handles
    ''' clause.
    ''' </summary>
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView

    Private Sub Command1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Enter
        ' Any failure while looking up the account name is ignored, so the combo keeps its earlier
        ' text.
        On Error Resume Next
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("Conti", "nomeconto", "idconto", C_Conto)
    End Sub

    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        ' Id_conto is set to 0 before closing, so any code that reads it after the form closes
        ' gets 0, not the account used here.
        Id_conto = 0
        Me.Close()
    End Sub
    Private Sub Command8_Click()
        Me.EsportaInExcel()
    End Sub
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' SelectedValue is Nothing when no list item was committed, so C_Conto keeps its old value
        ' and no totals are recomputed.
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Conto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Calcola_Totale()
    End Sub
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter

        With DataCombo2
            ' Selects the whole text when the control gets focus, so typing replaces it.
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter

        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Data As String
        Dim FlagErrore As Boolean

        ' Only the Enter key (13) triggers reformatting and Ridimensiona; other keys pass through
        ' unchanged.
        If KeyAscii = 13 Then
            If IsNt(DataFine.Text) = True Then
            Else

                Data = DataFine.Text
                Formatta_data(Data, FlagErrore)
                ' The reformatted text from Formatta_data is written back only when it sets
                ' FlagErrore to True.
                If FlagErrore = True Then
                    DataFine.Text = Data

                    Data = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
                End If
            End If
            Ridimensiona()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Calcola_Totale()
        ' C_Conto must be set before any SQL is built; an empty value leaves both totals as they
        ' were.
        If IsNt(C_Conto) = True Then
            Exit Sub
        End If

        S_budget.Text = "0,00"
        S_budget.Text = FormatNumber(Valore_budget(Id_Progetto, C_Conto), 2)
        Rendiconto.Text = "0,00"

        ' Sums deposits minus withdrawals for C_Conto in partitadoppiaextra. It skips every
        ' transaction (same number and site) that has a leg on the opening, closing or surplus
        ' accounts.
        sql = "select sum (eurodepositi-europrelievi) As Saldo from partitadoppiaextra p where idconto = " & C_Conto
        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppiaextra b"
        sql = sql & vbCrLf & " where b.numerotransazione = P.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = P.idsede "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql & vbCrLf & "))"

        ' With both dates the range is inclusive. With only an end date the upper bound comes from
        ' MinoreStringaData. With only a start date the bound is the day before the start, and
        ' DateSerial rolls back across months, so 01/03 gives the last day of February.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and (p.datatransazione between " & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ")"
        Else
            If IsNt(DataFine.Text) = False Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " p.datatransazione < " & MinoreStringaData(DataFine.Text)
            Else
                If IsNt(DataInizio.Text) = False Then
                    InizioPeriodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
                    periodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
                    sql = sql & vbCrLf & " and p.datatransazione > " & StringaData(periodo)
                End If
            End If
        End If

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = False Then
            If IsNt(rrcd1("saldo").Value) = False Then
                Rendiconto.Text = FormatNumber(rrcd1("saldo").Value, 2)
            End If
        End If
        rrcd1.Close()

        ' Only grid rows with a non-zero Seleziona count here, which is why ticking a cell is
        ' followed by a call to this method.
        rrcd1.Open("select sum (eurodepositi-europrelievi) As Saldo from partitadoppia where not seleziona = 0 and  idconto = " & Id_conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Try
            If rrcd1.EOF = False Then
                If IsNt(rrcd1("saldo").Value) = False Then
                    ' Adds the ticked balance scaled by Perc. With an extra balance of 1000, a
                    ' ticked balance of 200 and Perc 50, the result is 1000 + 200*50/100 = 1100.
                    Rendiconto.Text = FormatNumber(CDbl(Rendiconto.Text) + 0 + (rrcd1("saldo").Value * CDbl(Perc.Text)) / 100, 2)
                End If
            End If
        Finally
            rrcd1.Close()
        End Try
    End Sub
    Private Sub Calcola_totali()
        'stampa le somme 
        On Error Resume Next
        ' The display and all running totals are reset first, so a failed query leaves zeros
        ' rather than stale figures.
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)
        Ricevuto_euro = 0
        Pagato_euro = 0

        Ricevuto_locale = 0
        Pagato_locale = 0

        Saldo_euro = 0
        Saldo_locale = 0


        sql = " SELECT"
        sql = sql & vbCrLf & " Sum(P.ImportoDepositi) as ImportoDepositi, "
        sql = sql & vbCrLf & " Sum(P.ImportoPrelievi) as ImportoPrelievi,"

        sql = sql & vbCrLf & " Sum(P.EuroDepositi) as EuroDepositi,"
        sql = sql & vbCrLf & " Sum(P.EuroPrelievi) as EuroPrelievi"


        ' Rend is the partitadoppiaextra balance of each origin transaction, joined to the
        ' movement it came from.
        sql = sql & vbCrLf & ",  sum (PE.Rend) as Rend   "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia AS P left Join (select IdOrigine, sum(Eurodepositi-europrelievi) as Rend from partitadoppiaextra group by IdOrigine) PE on PE.IdOrigine = p.IDTransazione"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " P.idconto = " & Id_conto
        sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & " where b.numerotransazione = P.numerotransazione "
        sql = sql & vbCrLf & " and b.idsede = P.idsede "
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql & vbCrLf & " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql & vbCrLf & "))"

        ' Check3 keeps only transactions with a leg on an account whose idmastro is 1, and Check4
        ' drops them. Check3 wins if both are ticked, and the other box is cleared so only one
        ' stays checked.
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " and exists (select numerotransazione from partitadoppia d inner join conti K on k.idconto=d.idconto"
            sql = sql & vbCrLf & " where d.numerotransazione = P.numerotransazione "
            sql = sql & vbCrLf & " and d.idsede = P.idsede "
            sql = sql & vbCrLf & " and K.idmastro = 1 "
            sql = sql & vbCrLf & ")"
            Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
        ElseIf Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " and not exists (select numerotransazione from partitadoppia d inner join conti K on k.idconto=d.idconto"
            sql = sql & vbCrLf & " where d.numerotransazione = P.numerotransazione "
            sql = sql & vbCrLf & " and d.idsede = P.idsede "
            sql = sql & vbCrLf & " and K.idmastro = 1 "
            sql = sql & vbCrLf & ")"
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        ' Skips movements already carried into partitadoppiaextra for this project, unless the
        ' carried deposit amount differs from the original.
        sql = sql & vbCrLf & " and (not exists (select idorigine from partitadoppiaExtra E"
        sql = sql & vbCrLf & " where E.idorigine = P.idtransazione"
        sql = sql & vbCrLf & " and E.idprogettorendiconto =" & Id_Progetto
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " OR exists (select idorigine from partitadoppiaExtra E"
        sql = sql & vbCrLf & " where E.idorigine = P.idtransazione"
        sql = sql & vbCrLf & " and E.idprogettorendiconto =" & Id_Progetto
        sql = sql & vbCrLf & " and not  E.eurodepositi = P.eurodepositi "
        sql = sql & vbCrLf & "))"

        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and (p.datatransazione between " & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & " and " & StringaData(DataFine.Text) & ")"
        Else
            If IsNt(DataFine.Text) = False Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " p.datatransazione < " & MinoreStringaData(DataFine.Text)
            Else
                If IsNt(DataInizio.Text) = False Then
                    InizioPeriodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
                    periodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
                    sql = sql & vbCrLf & " and p.datatransazione > " & StringaData(periodo)
                End If
            End If
        End If

        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " p.idValuta = " & C_Valuta
        End If
        ' Both sides are compared after multiplying by 100. Entering 12.5 gives 1250, so any of
        ' the four amount columns equal to 12.5 matches.
        If IsNt(Europrelievi.Text) = False Then
            SVal = CDbl(Europrelievi.Text) * 100
            sql = sql & vbCrLf & " and (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal
            sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
        End If

        If Not IsNt(Text1.Text) Then
            ' Apostrophes are doubled so the text stays inside the SQL literal. It is matched as a
            ' substring of description, Ref_Nr or badge.
            Dim Testo As String = Replace(Text1.Text, "'", "''")
            sql = sql & vbCrLf & "  and (P.description like '%" & Testo & "%' or P.Ref_Nr like '%" & Testo & "%' or P.badge like '%" & Testo & "%')"
        End If

        On Error GoTo errdeposito
        ' If Open fails, the handler shows the message and resumes on the next line with rrcd2
        ' still closed. The loop then never runs and the totals stay at zero.
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim C_Rend As Double

        C_Rend = 0
        ' The query has only aggregates and no GROUP BY, so it returns one row and the loop runs
        ' once. NULL sums, from no matching rows, are skipped.
        Do Until rrcd2.State = ObjectStateEnum.adStateClosed OrElse rrcd2.EOF = True

            If IsNt(rrcd2("eurodepositi").Value) = False Then
                Ricevuto_euro = Ricevuto_euro + rrcd2("eurodepositi").Value
            End If
            If IsNt(rrcd2("europrelievi").Value) = False Then
                Pagato_euro = Pagato_euro + rrcd2("europrelievi").Value
            End If

            If IsNt(rrcd2("importodepositi").Value) = False Then
                Ricevuto_locale = Ricevuto_locale + rrcd2("importodepositi").Value
            End If
            If IsNt(rrcd2("importoprelievi").Value) = False Then
                Pagato_locale = Pagato_locale + rrcd2("importoprelievi").Value
            End If
            If IsNt(rrcd2("Rend").Value) = False Then
                C_Rend = C_Rend + rrcd2("Rend").Value
            End If


            rrcd2.MoveNext()
        Loop

        ' Balance is received minus paid. For example, 500 deposited and 200 withdrawn gives 300.
        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale
        If rrcd2.State <> ObjectStateEnum.adStateClosed Then rrcd2.Close()

        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        SRend.Text = FormatNumber(C_Rend, 2)


        Exit Sub

errdeposito:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        Dim Flag As Integer
        ' A header click gives a RowIndex of -1 and is ignored.
        If IsNt(DataGrid1.Rows.Count) Or e.RowIndex < 0 Then
            Exit Sub
        End If


        Select Case DataGrid1.Columns(e.ColumnIndex).Name
            Case "seleziona"


                ' The new tick state is stored in Seleziona for the clicked transaction. Scroll
                ' position and current row are saved in PosStart1 and PosDgv1 before Ridimensiona
                ' runs.
                Flag = ControllaCheckCell(DataGrid1, e.ColumnIndex)
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index

                sql = "update partitadoppia set Seleziona = " & Flag & "  where IDtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                EseguiSqlComm(sql)
                On Error Resume Next
                Ridimensiona()


                ' Recomputes Rendiconto, which depends on the Seleziona values just written.
                Calcola_Totale()
        End Select
    End Sub
End Class
