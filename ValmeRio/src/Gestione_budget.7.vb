' Part of the budget management form. It backfills a project's archive and budget summary rows,
' recomputes exchange-rate-based budget figures when the form is confirmed, and handles grid
' selection, closing and field entry. Carica_Progetto reads the project with its seat, adds a
' ProgettiArchivio row when none exists, then sums the budget columns of the table named by
' Nome_tabella and writes the totals into ProgettiArchivio and BudgetRiepilogo. Command2_Click
' converts the TmpRevision rows for this machine by the typed rate, calls AggiornaBudgetChiudendo,
' then runs an ordered series of SQL updates on progettitermine and Conti before closing the form.
' The methods share the recordsets rrcd1, rrcd2 and rrcd25, the connection cn and the project
' identifiers C_Progetto and Id_Progetto.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class Gestione_budget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backfills the archive and summary rows of one project. The archive part is keyed by
    ''' C_Progetto, while the totals part reads and writes rows keyed by Id_Progetto.
    ''' </summary>
    Private Sub Carica_Progetto()
        'serve a creare i budget per i progetti creati prima della modifica che ha 
        'inserito il dovuto budget per ogni progetto
        ' Aggiorno budget
        TblInput = "Select *, elencosedi.idstato " & " from Progetti left join elencosedi on progetti.idsede = elencosedi.idsede where id =" & C_Progetto

        ' The left join keeps the project row even when its seat has no match in elencosedi;
        ' IdStato is then null.
        rrcd25.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no project row nothing is written, and only Close_rrcd runs at the end.
        If rrcd25.EOF Then
        Else
            rrcd25.MoveFirst()
            TblOutput = "select * from ProgettiArchivio where idprogetto =" & C_Progetto
            ' An archive row that already exists is left unchanged; only a missing one is created
            ' below.
            rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Dim IdProgettoArchivio As Integer
            While Not rrcd25.EOF
                tblinput1 = "select * from Finanziatore"
                tblinput1 = tblinput1 & " where idfinanziatore = " & rrcd25.Fields("IdFinanziatore").Value
                ' The funder row is opened per project row so that its sub-sector and funding line
                ' can be copied into a new archive row.
                rrcd2.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    rrcd1.Fields("IdFinanziatore").Value = rrcd25.Fields("IdFinanziatore").Value
                    ' IdStato is copied from the seat only when the new archive row does not
                    ' already hold a value that passes the IsNt check.
                    If IsNt(rrcd1.Fields("IdStato").Value) Then
                        rrcd1.Fields("IdStato").Value = rrcd25.Fields("IdStato").Value
                    End If
                    rrcd1.Fields("Type").Value = rrcd25.Fields("Type").Value
                    rrcd1.Fields("idprogetto").Value = C_Progetto
                    rrcd1.Fields("number").Value = rrcd25.Fields("number").Value
                    rrcd1.Fields("iddatestart").Value = rrcd25.Fields("iddatestart").Value
                    rrcd1.Fields("iddateend").Value = rrcd25.Fields("iddateend").Value
                    rrcd1.Fields("projectlocation").Value = rrcd25.Fields("projectlocation").Value
                    ' The archive column TipoProgetto takes its value from kindofproject, and
                    ' Description (below) takes its value from titolobreve.
                    rrcd1.Fields("TipoProgetto").Value = rrcd25.Fields("kindofproject").Value

                    rrcd1.Fields("idsede").Value = rrcd25.Fields("idsede").Value
                    ' Sub-sector and funding line are copied only when the funder row has them;
                    ' otherwise the new row keeps its own values.
                    If Not IsNt(rrcd2.Fields("idsottosettore").Value) Then
                        rrcd1.Fields("idsottosettore").Value = rrcd2.Fields("idsottosettore").Value
                    End If
                    If Not IsNt(rrcd2.Fields("LineaFinanziaria").Value) Then
                        rrcd1.Fields("LineaFinanziaria").Value = rrcd2.Fields("LineaFinanziaria").Value
                    End If
                    rrcd1.Fields("Description").Value = rrcd25.Fields("titolobreve").Value
                    rrcd1.Update()

                End If
                ' rrcd2 is closed on every pass so that it can be reopened for the next project
                ' row.
                rrcd2.Close()
                IdProgettoArchivio = rrcd1.Fields("idprogetto").Value
                rrcd25.MoveNext()
            End While
            Close_rrcd()
            ' The handler covers only the totals part; errors in the archive part above are not
            ' routed to Err_Carica_Progetto.
            On Error GoTo Err_Carica_Progetto
            Dim tabella As String = Nome_tabella
            TblInput = "Select "
            ' Each budget column is summed over the whole table named by Nome_tabella, giving a
            ' single row of totals.
            TblInput = TblInput & " sum(budgetProposal) as budgetProposal,"
            TblInput = TblInput & " sum(budgetapproved) as budgetapproved,"
            TblInput = TblInput & " sum(budgetrevised1) as budgetrevised1,"
            TblInput = TblInput & " sum(budgetrevised2) as budgetrevised2,"
            TblInput = TblInput & " sum(budgetrevised3) as budgetrevised3,"
            TblInput = TblInput & " sum(budgetrevised4) as budgetrevised4,"
            TblInput = TblInput & " sum(budgetrevised5) as budgetrevised5"
            TblInput = TblInput & " from "
            TblInput = TblInput & tabella

            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Dim BudgetEuro As Decimal = 0
            If Not rrcd1.EOF Then
                Dim BudgetValuta As Decimal = 0
                BudgetEuro = 0
                ' BudgetValuta holds the proposal total. BudgetEuro is overwritten by each later
                ' column that passes the IsNt check, so the latest revision present wins. For
                ' example, if approved is 1000, revised1 is 1200 and revised2 to revised5 fail the
                ' check, BudgetEuro ends as 1200.
                If Not IsNt(rrcd1.Fields("BudgetProposal").Value) Then ' BudgetValuta
                    BudgetValuta = rrcd1.Fields("BudgetProposal").Value
                End If
                If Not IsNt(rrcd1.Fields("BudgetApproved").Value) Then ' BudgetEuro
                    BudgetEuro = rrcd1.Fields("BudgetApproved").Value
                End If
                If Not IsNt(rrcd1.Fields("BudgetRevised1").Value) Then ' BudgetEuro
                    BudgetEuro = rrcd1.Fields("BudgetRevised1").Value
                End If
                If Not IsNt(rrcd1.Fields("BudgetRevised2").Value) Then ' BudgetEuro
                    BudgetEuro = rrcd1.Fields("BudgetRevised2").Value
                End If
                If Not IsNt(rrcd1.Fields("BudgetRevised3").Value) Then ' BudgetEuro
                    BudgetEuro = rrcd1.Fields("BudgetRevised3").Value
                End If
                If Not IsNt(rrcd1.Fields("BudgetRevised4").Value) Then ' BudgetEuro
                    BudgetEuro = rrcd1.Fields("BudgetRevised4").Value
                End If
                If Not IsNt(rrcd1.Fields("BudgetRevised5").Value) Then ' BudgetEuro
                    BudgetEuro = rrcd1.Fields("BudgetRevised5").Value
                End If
                rrcd1.Close()

                rrcd2.Open("Select * from progettiarchivio where idprogetto = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' Errors while filling the percentage fields are skipped so that a bad QuotaOng
                ' entry does not stop the update.
                On Error Resume Next
                If Not rrcd2.EOF Then
                    rrcd2.Fields("ammontareTotale").Value = BudgetEuro
                    ' An empty share field is treated as zero percent.
                    If IsNt(Me.QuotaOng.Text) Then Me.QuotaOng.Text = "0,00"
                    rrcd2.Fields("ContributoONG").Value = 0
                    rrcd2.Fields("PercOng").Value = Me.QuotaOng.Text
                    ' The contribution is the percentage of the total, rounded to two decimals.
                    ' For example, a total of 1200 at 5 percent gives 60.
                    rrcd2.Fields("ContributoONG").Value = Math.Round((rrcd2.Fields("ammontareTotale").Value * rrcd2.Fields("PercOng").Value) / 100, 2)
                    ' The error handler is restored before Update, so a failed save shows its
                    ' message instead of passing unnoticed.
                    On Error GoTo Err_Carica_Progetto
                    rrcd2.Update()
                End If
                rrcd2.Close()

                rrcd2.Open("Select * from BudgetRiepilogo where idprogetto = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' This upserts the summary: a new row is added only when the project has none, and
                ' otherwise the existing row is overwritten.
                If rrcd2.EOF Then rrcd2.AddNew()
                rrcd2.Fields("idprogetto").Value = Id_Progetto
                rrcd2.Fields("BudgetValuta").Value = BudgetValuta
                rrcd2.Fields("BudgetEuro").Value = BudgetEuro
                If Not IsNt(BudgetEuro) Then
                    ' The exchange rate is the proposal total divided by the euro total, rounded
                    ' to six places. For example, 1500 over 1000 gives 1.5.
                    rrcd2.Fields("TassoCambio").Value = Math.Round(rrcd2.Fields("BudgetValuta").Value / BudgetEuro, 6)
                End If
                rrcd2.Update()

                rrcd2.Close()
            End If
            Close_rrcd()
            Exit Sub
Err_Carica_Progetto:
            ' The error message is shown, and execution resumes at the statement after the one
            ' that failed.
            MsgBox(Err.Description)
            Resume Next
        End If
        Close_rrcd()
    End Sub

    ''' <summary>
    ''' Confirms the budget. It rescales the temporary revision rows, refreshes the budget,
    ''' recomputes rates and euro amounts, then closes the form.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim Tasso As Double
        ' Both conditions are evaluated because And is used, so F_ValutaReport runs even when the
        ' rate field is empty. Rows are rescaled only when report currency id is not 1001.
        If Not IsNt(RateOfExchange.Text) And Not F_ValutaReport(C_Progetto) = 1001 Then
            Tasso = CDbl(RateOfExchange.Text) + 0
            With rrcd1
                ' The temporary table name carries NomePc, so each machine works on its own copy.
                .Open("Select * from TmpRevision" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                While Not .EOF
                    ' Each euro value is the currency amount divided by the rate, rounded to two
                    ' decimals. For example, an amount of 1500 at rate 1.5 gives 1000.
                    .Fields("BudgetApproved").Value = Math.Round(.Fields("BudgetProposal").Value / Tasso, 2)
                    .Fields("Budget_1_1").Value = Math.Round(.Fields("Expenses_1_1").Value / Tasso, 2)
                    .Fields("Budget_2_1").Value = Math.Round(.Fields("Expenses_2_1").Value / Tasso, 2)
                    .Fields("Budget_1_2").Value = Math.Round(.Fields("Expenses_1_2").Value / Tasso, 2)
                    .Fields("Budget_2_2").Value = Math.Round(.Fields("Expenses_2_2").Value / Tasso, 2)
                    .Fields("Budget_1_3").Value = Math.Round(.Fields("Expenses_1_3").Value / Tasso, 2)
                    .Fields("Budget_2_3").Value = Math.Round(.Fields("Expenses_2_3").Value / Tasso, 2)
                    .Fields("Budget_1_4").Value = Math.Round(.Fields("Expenses_1_4").Value / Tasso, 2)
                    .Fields("Budget_2_4").Value = Math.Round(.Fields("Expenses_2_4").Value / Tasso, 2)
                    .Fields("Budget_1_5").Value = Math.Round(.Fields("Expenses_1_5").Value / Tasso, 2)
                    .Fields("Budget_2_5").Value = Math.Round(.Fields("Expenses_2_5").Value / Tasso, 2)
                    .Fields("Budget_1_6").Value = Math.Round(.Fields("Expenses_1_6").Value / Tasso, 2)
                    .Fields("Budget_2_6").Value = Math.Round(.Fields("Expenses_2_6").Value / Tasso, 2)
                    .Update()
                    .MoveNext()
                End While
                .Close()
            End With
        End If
        ' AggiornaBudgetChiudendo runs after the temporary rows are rescaled, so it sees the
        ' converted values.
        AggiornaBudgetChiudendo()

        ' Cambio tassi
        sql = "Update progettitermine Set " & _
              "TassoBudget = ( Select Tasso From CambiInfoEuro  CI"
        ' TassoBudget takes the rate for the project's report currency from the latest
        ' CambiInfoEuro entry whose Inizio does not come after the project start date.
        sql = sql & vbCrLf & "                            WHERE IsoValuta = (SELECT Descrizione from Valute V "
        sql = sql & vbCrLf & "                            Where id = (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) "
        sql = sql & vbCrLf & "                            And   Inizio =  "
        sql = sql & vbCrLf & "							       (SELECT Max(inizio) FROM CambiInfoEuro as CI1 Where  Inizio  <=  (SELECT IdDateStart FROM Progetti Where  Progetti.Id=progettitermine.Id) AND CI1.IsoValuta = CI.IsoValuta )"
        sql = sql & vbCrLf & "   ) )"
        sql = sql & vbCrLf & " WHERE Not (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id)  = 1001 "

        ' An existing rate above 1 is kept; only a rate at or below 1, or a missing one, is
        ' replaced, and only for the current project.
        sql = sql & vbCrLf & " AND  (TassoBudget<=1 OR TassoBudget IS NULL)"
        sql = sql & vbCrLf & " And id = " & Id_Progetto

        cn.Execute(sql)
        ' This statement has no project filter: every progettitermine row whose project uses
        ' report currency 1001 gets rate 1.
        sql = "Update progettitermine Set TassoBudget = 1"
        sql = sql & vbCrLf & "WHERE(SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) = 1001"
        cn.Execute(sql)
        ' Nulls are cleared first because FirstBudget plus Revisions would be null in SQL if
        ' either were null.
        sql = " Update Conti  set FirstBudget = 0 WHERE FirstBudget IS NULL"
        cn.Execute(sql)

        sql = " Update Conti  set Revisions = 0 WHERE Revisions IS NULL"
        cn.Execute(sql)

        ' For currency 1001 the euro budget is the plain sum of first budget and revisions.
        sql = " Update Conti  set BudgetEuro = (conti.FirstBudget + conti.Revisions) "
        sql = sql & vbCrLf & " where (SELECT IdValutaReport From progetti  where ID = Conti.IdProgetto) = 1001"
        cn.Execute(sql)

        ' Otherwise the sum is divided by the project rate, skipping null or zero rates. For
        ' example, 3000 plus 600 at rate 1.2 gives 3000.
        sql = " Update Conti  set BudgetEuro = (FirstBudget+Revisions) / (SELECT TassoBudget from progettitermine  where id=Conti.IdProgetto)"
        sql = sql & vbCrLf & " where not (SELECT TassoBudget From progettitermine where ID = Conti.IdProgetto) IS NULL"
        sql = sql & vbCrLf & " AND not (SELECT TassoBudget From progettitermine where ID = Conti.IdProgetto) =0"
        sql = sql & vbCrLf & " AND NOT (SELECT IdValutaReport From progetti  where ID = Conti.IdProgetto) = 1001"
        cn.Execute(sql)

        ' Accounts left unset by both previous updates, for example those with a null or zero
        ' rate, end with a euro budget of 0.
        sql = " Update Conti  set BudgetEuro = 0 WHERE BudgetEuro IS NULL"
        cn.Execute(sql)

        Me.Close()
        Exit Sub
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the clicked account for editing. The scroll position and row index are saved in
    ''' PosStart1 and PosDgv1.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' If there is no current row, reading its index fails, the failure is skipped, and the
        ' check below exits.
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        On Error Resume Next
        QuotaForfait.Text = "0,00"
        If DataGrid1.CurrentRow Is Nothing Then Exit Sub
        ' Only rows that carry an account id are loaded. Visualizza runs before Calcola_totali,
        ' and the totals are computed after the row is shown.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value) Then

            Call Visualizza()
            Call Calcola_totali()
            ' Focus goes to the approved budget when it is editable, and to the flat-rate share
            ' otherwise.
            If Not BudgetApproved.ReadOnly Then
                BudgetApproved.Focus()
            Else
                QuotaForfait.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the balances form and the recordsets, then returns to the previous form; failures at
    ''' any of these steps are skipped.
    ''' </summary>
    Private Sub Gestione_budget_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        GestioneBudgetVisualizzaSaldi.Close()
        Call Close_rrcd()
        Call Back_Form()
    End Sub

    ''' <summary>
    ''' Entering the flat-rate share needs a selected account; without one a message is shown and
    ''' the text is left as it is.
    ''' </summary>
    Private Sub QuotaForfait_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaForfait.Enter
        If IsNt(C_Conto) Then
            Call MsgBox(S_Select_Row)
            Exit Sub
        End If
        On Error Resume Next
        With QuotaForfait
            ' The whole text is selected so that typing replaces the previous value.
            .Select(0, Len(.Text))
        End With
    End Sub
End Class
