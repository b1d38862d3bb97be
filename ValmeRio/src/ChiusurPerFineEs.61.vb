' Builds a balance table for the selected period, lets the user flag its rows and opens a movement
' filter form for one row. CaricaChiusureOneriaONG empties the table named by NomeTabellaOneriaONG
' and refills it from partitadoppia, grouped by badge, project, site, account and group. It then
' fills the totals, drops zero rows and calls CalcolaTotaliOneriOng, which sums the table into the
' total boxes using the Sel flag that the grid click handler writes. A double-click copies the
' current row's keys into shared Id_ variables, opens MovimentiFiltri_Pd with this form's dates
' and hides this form. Every step shares the sql variable and the cn connection.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

#Region "Dichiarazioni"

    Private Sub CaricaChiusureOneriaONG()
        On Error GoTo Errore
        ' With no end date the routine exits before touching the table, so the previous contents
        ' and totals remain.
        If IsNothing.IsNt(DataFine.Text) Then Exit Sub
        ' Errors from the cursor change, the date conversion and the table wipe are ignored; the
        ' Errore handler is restored before the INSERT.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Dim ultimo As Date

        ' DateSerial rebuilds the end date from year, month and day only, so any time part in
        ' DataFine is dropped before it becomes the upper bound of every BETWEEN below.
        ultimo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))


        Me.Cursor = Cursors.AppStarting
        ' Every row is removed first, so each run rebuilds the table from scratch rather than
        ' adding to earlier results.
        sql = "Delete from " & NomeTabellaOneriaONG
        cn.Execute(sql)
        On Error GoTo Errore
        sql = "INSERT INTO " & NomeTabellaOneriaONG & " ("
        sql = sql & vbCrLf & "  SaldoOneri"
        sql = sql & vbCrLf & " ,SaldoOneriE"
        sql = sql & vbCrLf & " ,Badge  "
        sql = sql & vbCrLf & " ,IdProgetto  "
        sql = sql & vbCrLf & " ,IsoValuta  "
        sql = sql & vbCrLf & " ,IdSedeCompetenza "
        sql = sql & vbCrLf & " ,IdValuta  "

        sql = sql & vbCrLf & " ,IdConto  "
        sql = sql & vbCrLf & " ,IdGruppo  "
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & "SELECT"
        ' SaldoOneri is the net of the original amounts and SaldoOneriE the net in euro; for
        ' example, euro deposits of 500 and withdrawals of 200 in one group give SaldoOneriE 300.
        sql = sql & vbCrLf & "  Sum(Importodepositi-ImportoPrelievi )  "
        sql = sql & vbCrLf & " ,Sum(Eurodepositi-EuroPrelievi) "
        sql = sql & vbCrLf & " ,P.Badge  "
        sql = sql & vbCrLf & " ,P.IdProgettoRendiconto"
        ' Currency is written as the fixed literals 'Euro' and 1001 on every row, whatever the
        ' currency of the movements.
        sql = sql & vbCrLf & " ,'Euro'  "
        sql = sql & vbCrLf & " ,P.IdSedeCompetenza "
        sql = sql & vbCrLf & " ,1001"
        sql = sql & vbCrLf & " ,P.IdConto"
        sql = sql & vbCrLf & " ,P.IdGruppo"
        sql = sql & vbCrLf & " from partitadoppia P "
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(ultimo)

        ' Only accounts whose Conti record has mastro 1 or 4 and project 10000001 are kept, minus
        ' those listed in TabellaContiSpesoSede, while movements whose rendering project is
        ' 10000001 are left out.
        sql = sql & vbCrLf & " and NOT   (idprogettorendiconto =  10000001)"
        sql = sql & vbCrLf & " AND NOT Exists (Select IdConto FROM  TabellaContiSpesoSede CS Where CS.idConto = P.idConto)"
        sql = sql & vbCrLf & " AND Exists (Select IdConto FROM  Conti CO Where (CO.idConto = P.idConto) and (idMastro = 1 or IdMastro=4) and (IdProgetto = 10000001))"

        ' Both account ids are fetched from helper functions on each run, stored in shared
        ' variables and excluded from the sums.
        C_DebitCaOng = F_IdContoTransitorioE()   'conto debit che si conclude usando una chiusura
        C_CreditCaOng = F_ProgettiCreditiOng()
        sql = sql & vbCrLf & " AND NOT (p.IdConto = " & C_DebitCaOng & ")"
        sql = sql & vbCrLf & " AND NOT (p.IdConto = " & C_CreditCaOng & ")"


        ' Project, site and account filters are added only when the shared value is not empty, so
        ' with none set the query covers all projects, sites and accounts.
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto & " )"
        End If
        If Not IsNothing.IsNt(C_Sede) Then sql = sql & vbCrLf & " and (idsedecompetenza=" & C_Sede & " )"
        If Not IsNothing.IsNt(C_ContoF) Then sql = sql & vbCrLf & " and (P.idconto=" & C_ContoF & " )"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "  P.Badge  "
        sql = sql & vbCrLf & " ,P.IdProgettoRendiconto"
        sql = sql & vbCrLf & " ,P.IdSedeCompetenza "
        sql = sql & vbCrLf & " ,P.IdConto"
        sql = sql & vbCrLf & " ,P.IdGruppo"
        ' Groups whose euro net is zero are not inserted; for example, 100 in and 100 out gives 0
        ' and no row.
        sql = sql & vbCrLf & " HAVING SUM(P.EuroDepositi - P.EuroPrelievi) <>0"

        On Error GoTo Errore
        cn.Execute(sql)

        ' For rows without a badge, GrandTotE is the period's euro net for the same project, site
        ' and account, summed across all badges.
        sql = "UPDATE " & NomeTabellaOneriaONG & " SET"
        sql = sql & vbCrLf & " GrandTotE= "
        sql = sql & vbCrLf & " (SELECT"
        sql = sql & vbCrLf & "  Sum(Eurodepositi-EuroPrelievi) As Proventi"
        sql = sql & vbCrLf & " from partitadoppia P "
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(ultimo)

        sql = sql & vbCrLf & " AND IdProgettoRendiconto=" & NomeTabellaOneriaONG & ".IdProgetto"
        sql = sql & vbCrLf & " AND IdSedeCompetenza  =" & NomeTabellaOneriaONG & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " AND IdConto =" & NomeTabellaOneriaONG & ".IdConto"
        sql = sql & vbCrLf & " )"
        ' The WHERE repeats the subquery so that rows with no matching movements keep their value
        ' instead of being set to NULL.
        sql = sql & vbCrLf & " WHERE NOT"

        sql = sql & vbCrLf & " (SELECT"
        sql = sql & vbCrLf & " Sum(Eurodepositi-EuroPrelievi) As Proventi"
        sql = sql & vbCrLf & " from partitadoppia P "
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(ultimo)

        sql = sql & vbCrLf & " AND IdProgettoRendiconto=" & NomeTabellaOneriaONG & ".IdProgetto"
        sql = sql & vbCrLf & " AND IdSedeCompetenza  =" & NomeTabellaOneriaONG & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " AND IdConto =" & NomeTabellaOneriaONG & ".IdConto"
        sql = sql & vbCrLf & " ) IS NULL"
        sql = sql & vbCrLf & " AND  Badge IS NULL"
        cn.Execute(sql)

        ' Rows with a badge get the same euro net, further restricted to their own badge.
        sql = "UPDATE " & NomeTabellaOneriaONG & " SET"
        sql = sql & vbCrLf & " GrandTotE= "
        sql = sql & vbCrLf & " (SELECT"
        sql = sql & vbCrLf & "  Sum(Eurodepositi-EuroPrelievi) As Proventi"
        sql = sql & vbCrLf & " from partitadoppia P "
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(ultimo)

        sql = sql & vbCrLf & " AND IdProgettoRendiconto=" & NomeTabellaOneriaONG & ".IdProgetto"
        sql = sql & vbCrLf & " AND IdSedeCompetenza  =" & NomeTabellaOneriaONG & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " AND IdConto =" & NomeTabellaOneriaONG & ".IdConto"
        sql = sql & vbCrLf & " AND Badge =" & NomeTabellaOneriaONG & ".Badge"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT"

        sql = sql & vbCrLf & " (SELECT"
        sql = sql & vbCrLf & " Sum(Eurodepositi-EuroPrelievi) As Proventi"
        sql = sql & vbCrLf & " from partitadoppia P "
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(ultimo)

        sql = sql & vbCrLf & " AND IdProgettoRendiconto=" & NomeTabellaOneriaONG & ".IdProgetto"
        sql = sql & vbCrLf & " AND IdSedeCompetenza  =" & NomeTabellaOneriaONG & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " AND IdConto =" & NomeTabellaOneriaONG & ".IdConto"
        sql = sql & vbCrLf & " AND Badge =" & NomeTabellaOneriaONG & ".Badge"
        sql = sql & vbCrLf & " ) IS NULL"
        sql = sql & vbCrLf & " AND NOT Badge IS NULL"
        cn.Execute(sql)

        ' GrandTot is a copy of GrandTotE, so both hold euro values.
        sql = "UPDATE " & NomeTabellaOneriaONG & " SET"
        sql = sql & vbCrLf & " GrandTot= GrandTotE"
        cn.Execute(sql)


        ' NULLs become 0 so the zero test below and the later SUMs work on numbers.
        sql = "UPDATE  " & NomeTabellaOneriaONG & " SET SaldoOneri=0 where SaldoOneri IS NULL"
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaOneriaONG & " SET SaldoOneriE=0 where SaldoOneriE IS NULL"
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaOneriaONG & " SET GrandTot=0 where GrandTot IS NULL"
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaOneriaONG & " SET GrandTotE=0 where GrandTotE IS NULL"
        cn.Execute(sql)

        'voci con dare e avere a zero
        sql = "delete from " & NomeTabellaOneriaONG & " where"
        sql = sql & vbCrLf & "  SaldoOneri=0"
        sql = sql & vbCrLf & " and SaldoOneriE  = 0"
        ' Rows where both the original and the euro balance are zero are removed, including those
        ' whose NULLs were just set to 0.
        EseguiSqlComm(sql)

        CalcolaTotaliOneriOng()
        Exit Sub
' On any error the message is shown, the failing statement is saved through SalvaInTxtComando and
' execution resumes at the next statement, so later steps still run on a partly built table.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills three total boxes from the table with the shared recordset rrcd1, opening and closing
    ''' it for each query; TEcaOngSel and EcaOngCur sum only rows with Sel = 1, while EcaOngEuro
    ''' sums every row.
    ''' </summary>
    Private Sub CalcolaTotaliOneriOng()
        ' Errors are ignored, so a failing query leaves its box with whatever text it already had.
        On Error Resume Next
        Dim prima As Double = 0
        ' TOneriSGSel and TOneriSG are reset to 0.00 here and are not written again in this
        ' routine.
        TOneriSGSel.Text = FormatNumber(0, 2)
        TOneriSG.Text = FormatNumber(0, 2)
        ' all'inizio ho messo rrcd1 perchè erano vecchie ex-variabili gobali
        With rrcd1

            sql = "select sum(SaldoOneriE) as dare from " & NomeTabellaOneriaONG

            sql = sql & vbCrLf & " WHERE Sel = 1 "

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' A SUM over no rows returns NULL, which leaves prima at 0 so the box shows 0.00;
                ' prima is reset after each query so one result cannot carry into the next box.
                If Not IsDBNull(.Fields("dare").Value) Then prima = .Fields("dare").Value
                TEcaOngSel.Text = FormatNumber(prima, 2)
            End If
            .Close()
            prima = 0

            sql = "select sum(SaldoOneri) as dare from " & NomeTabellaOneriaONG

            sql = sql & vbCrLf & " WHERE Sel = 1 "

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("dare").Value) Then prima = .Fields("dare").Value
                EcaOngCur.Text = FormatNumber(prima, 2)
            End If
            .Close()
            prima = 0

            ' This query has no Sel filter, so the box holds the euro balance of the whole table.
            sql = "select sum(SaldoOneriE) as dare from " & NomeTabellaOneriaONG

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("dare").Value) Then prima = .Fields("dare").Value
                EcaOngEuro.Text = FormatNumber(prima, 2)
            End If
            .Close()

        End With
    End Sub

#End Region

#Region "Griglia Principale"


    ''' <summary>
    ''' A click in the Sel column stores the result as the row's Sel flag in the table, then
    ''' recalculates the totals and reloads the grid through RidimensionaOneriaONG.
    ''' </summary>
    Private Sub DataGrGaOng1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrGaOng1.CellMouseClick
        On Error Resume Next
        If DataGrGaOng1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrGaOng1.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        Dim NomeVariabileColonna As String
        NomeVariabileColonna = DataGrGaOng1.Columns(e.ColumnIndex).Name
        Select Case NomeVariabileColonna
            Case "Sel"
                ' The scroll position and the current row index are kept in shared variables
                ' before the grid is reloaded.
                PosStartCaONG = DataGrGaOng1.FirstDisplayedScrollingRowIndex
                PosDgvCaONG = DataGrGaOng1.CurrentRow.Index
                Dim DeltaGridLett As Integer
                DeltaGridLett = ControllaCheckCell(DataGrGaOng1, e.ColumnIndex)
                ' The row is identified by its IdRiga cell, which is matched against the table's
                ' Id column.
                Dim Nriga As Object = DataGrGaOng1.Rows.Item(PosDgvCaONG).Cells("IdRiga").Value

                ' A negative result from ControllaCheckCell is stored as 1.
                If DeltaGridLett < 0 Then DeltaGridLett = 1
                sql = "update " & NomeTabellaOneriaONG & " set sel   = " & DeltaGridLett
                sql = sql & vbCrLf & "  where Id = " & Nriga
                EseguiSqlComm(sql)
                Nriga = 0
                CalcolaTotaliOneriOng()
                RidimensionaOneriaONG(DataGrGaOng1, RigheOaO, NomeTabellaOneriaONG)

        End Select
    End Sub

    Private Sub DataGrGaOng1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrGaOng1.DoubleClick
        If DataGrGaOng1 Is Nothing Then Exit Sub
        On Error Resume Next

        If IsNothing.IsNt(DataGrGaOng1.Rows.Count) Then Exit Sub
        PosStartCaONG = DataGrGaOng1.FirstDisplayedScrollingRowIndex
        PosDgvCaONG = DataGrGaOng1.CurrentRow.Index
        ' The shared keys are cleared first, so a blank cell leaves 0 or an empty string rather
        ' than a value from an earlier row; Id_gruppoMastro, Id_Fornitore and Id_SedeAmm are never
        ' filled from the row and stay 0.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        If Not IsNothing.IsNt((DataGrGaOng1.Rows(PosDgvCaONG).Cells("idprogetto").Value)) Then Id_Progetto = DataGrGaOng1.Rows.Item(PosDgvCaONG).Cells("IDprogetto").Value
        If Not IsNothing.IsNt((DataGrGaOng1.Rows(PosDgvCaONG).Cells("idConto").Value)) Then Id_conto = DataGrGaOng1.Rows.Item(PosDgvCaONG).Cells("idConto").Value
        If Not IsNothing.IsNt((DataGrGaOng1.Rows(PosDgvCaONG).Cells("IdSedeCompetenza").Value)) Then Id_SedeCompetenza = DataGrGaOng1.Rows.Item(PosDgvCaONG).Cells("IdSedeCompetenza").Value
        If Not IsNothing.IsNt((DataGrGaOng1.Rows(PosDgvCaONG).Cells("IdValuta").Value)) Then Id_Valuta = DataGrGaOng1.Rows.Item(PosDgvCaONG).Cells("IdValuta").Value
        If Not IsNothing.IsNt((DataGrGaOng1.Rows(PosDgvCaONG).Cells("Badge").Value)) Then N_Badge = DataGrGaOng1.Rows.Item(PosDgvCaONG).Cells("Badge").Value
        Me.Cursor = Cursors.AppStarting
        ' The dates and checkboxes are set both before and after LoadForm; Check1 is unchecked
        ' before it and checked after it, so it ends checked.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check10.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        LoadForm("MovimentiFiltri_Pd", True)
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check17.CheckState = System.Windows.Forms.CheckState.Unchecked
        MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Unchecked
        MovimentiFiltri_Pd.Activate()
        ' This form is hidden, not closed.
        Me.Hide()
        ' The keys are cleared again once the filter form is active, so they hold this row's
        ' values only between the two resets.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        Me.Cursor = Cursors.Default

    End Sub

#End Region

End Class
