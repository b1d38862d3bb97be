''' <summary>
''' Copies project records into archive and budget-summary tables, and rebuilds a project's
''' administrative date entries from its report schedule. CaricaProgetti walks the selected Progetti
''' rows in rrcd25, upserts one ProgettiArchivio row and one BudgetRiepilogo row per project, and
''' advances the progress bars of the loaded forms. Carica_Date_reports makes sure start and
''' final-report entries exist in Info_Amministrative, then aligns its periodic-report and
''' budget-revision entries with the dates in DateReport. Both methods use recordsets and query
''' strings declared outside them (rrcd21, rrcd22, TblInput, TblOutput), so each open needs its
''' close before the next reuse.
''' </summary>
Module CaricaProgettiInStorico
    Public Sub CaricaProgetti(Optional ByRef C_Progetto As Double = 0)
        Dim J1, J5 As Decimal
        If IsLd("Avvio_budget") Then Avvio_budget.ProgressBar1.Visible = True
        If IsLd("Avvio_previsionali") Then Avvio_Previsionali.ProgressBar3.Visible = True
        If IsLd("Avvia_Bilanci") Then Avvia_Bilanci.ProgressBar1.Visible = True
        ' Zero or null TassoBudget values are set to 1 before any project is processed.
        EseguiSqlComm("update progettitermine set TassoBudget = 1 where TassoBudget = 0 or TassoBudget is null")
        TblInput = "Select progetti.*, elencosedi.idstato  from Progetti left join elencosedi on progetti.idsede = elencosedi.idsede"
        ' When IsNt is false for C_Progetto, only that project id is selected and the jump skips
        ' the year filter below; otherwise all projects whose iddateproroga is at least the year
        ' of F_DataBilancio are taken.
        If IsNt(C_Progetto) Then Else TblInput = TblInput & " where progetti.id = " & C_Progetto : GoTo 17
        TblInput = TblInput & " where progetti.iddateproroga >= " & Year(F_DataBilancio)
17:     rrcd25.Open(TblInput, cn, 1, 2)
        ' With no rows the jump goes straight to hiding the bars and closing rrcd25.
        If rrcd25.EOF Then GoTo 18
        If Not rrcd25.EOF Then
            If IsLd("Avvia_Bilanci") Then
                rrcd25.MoveLast()
                J1 = 0
                J5 = 0
                ' The step is the bar maximum split over the records: Maximum 100 and 8 projects
                ' give J5 = 12.5. MoveLast comes first so RecordCount is filled from the cursor,
                ' and MoveFirst rewinds it for the loop.
                J5 = Avvia_Bilanci.ProgressBar1.Maximum / rrcd25.RecordCount
                rrcd25.MoveFirst()
            End If
            If IsLd("Avvio_previsionali") Then
                rrcd25.MoveLast()
                J1 = 0
                J5 = 0
                J5 = Avvio_Previsionali.ProgressBar3.Maximum / rrcd25.RecordCount
                rrcd25.MoveFirst()
            End If
        End If
        ' J1 and J5 are shared by all three bars, so when several forms are loaded J5 holds the
        ' value from the last of these blocks that ran.
        If IsLd("Avvio_budget") Then
            rrcd25.MoveLast()
            J1 = 0
            J5 = 0
            J5 = Avvio_budget.ProgressBar1.Maximum / rrcd25.RecordCount
            rrcd25.MoveFirst()
        End If
        Do Until rrcd25.EOF
            ' This project id is never archived; the jump only advances the progress bars.
            If rrcd25("id").Value = 10000001 Then GoTo 22
            TblOutput = "select * from ProgettiArchivio where  idprogetto = " & rrcd25("id").Value
            rrcd1.Open(TblOutput, cn, 1, 2)
            ' An existing archive row for the project is reused; otherwise a new one is added with
            ' BudgetV and TassoB starting at zero.
            If rrcd1.EOF Then GoTo 2
            If Not rrcd1.EOF Then
                rrcd1.MoveFirst()
                GoTo 3
            End If
2:          rrcd1.AddNew()
            rrcd1.Fields("BudgetV").Value = 0
            rrcd1.Fields("TassoB").Value = 0
3:          On Error Resume Next
            ' L0 only does Resume Next, so a failing statement from here on is skipped and the
            ' loop carries on.
            On Error GoTo L0
            If Not IsNt(rrcd25("IdFinanziatore").Value) Then
                tblinput1 = "select * from Finanziatore where idfinanziatore = " & rrcd25("IdFinanziatore").Value
                rrcd2.Open(tblinput1, cn, 1, 2)
                ' The three funder fields are cleared first so a funder with null sub-sector or
                ' line leaves zeros rather than values from an earlier load.
                rrcd1.Fields("IdFinanziatore").Value = 0
                rrcd1.Fields("idsottosettore").Value = 0
                rrcd1.Fields("LineaFinanziaria").Value = 0
                rrcd1.Fields("IdFinanziatore").Value = rrcd25("IdFinanziatore").Value
                If IsNt(rrcd2("idsottosettore").Value) Then Else rrcd1.Fields("idsottosettore").Value = rrcd2("idsottosettore").Value
                If IsNt(rrcd2("LineaFinanziaria").Value) Then Else rrcd1.Fields("LineaFinanziaria").Value = rrcd2("LineaFinanziaria").Value
            End If
            ' IdStato is copied from the branch only when the archive row has none, so a state
            ' already stored is kept.
            If IsNt(rrcd1("IdStato").Value) Then rrcd1.Fields("IdStato").Value = rrcd25("IdStato").Value
            rrcd1.Fields("Type").Value = rrcd25("Type").Value
            rrcd1.Fields("idprogetto").Value = rrcd25("id").Value
            rrcd1.Fields("number").Value = rrcd25("number").Value
            rrcd1.Fields("iddatestart").Value = rrcd25("iddatestart").Value
            ' The archive end date takes the extension date, not the original end.
            rrcd1.Fields("iddateend").Value = rrcd25("IdDateProroga").Value
            rrcd1.Fields("projectlocation").Value = rrcd25("projectlocation").Value
            rrcd1.Fields("TipoProgetto").Value = rrcd25("kindofproject").Value
            rrcd1.Fields("idsede").Value = rrcd25("idsede").Value
            rrcd1.Fields("Description").Value = rrcd25("titolobreve").Value
            On Error GoTo L0
            ' This first Update commits the project fields before the budget query, and the budget
            ' fields are committed by the second Update below.
            rrcd1.Update()
            Dim idprogetto, idvaluta, cambio As Double
            idprogetto = rrcd25("id").Value
            idvaluta = rrcd25("idValutaReport").Value
            ' The exchange rate comes from F_TassoBudget for this project and also goes to TassoB
            ' and TassoCambio.
            cambio = F_TassoBudget(idprogetto)
            TblInput = "Select SUM(FirstBudget + Revisions) AS budget"
            TblInput = TblInput & " from Conti"
            TblInput = TblInput & " where idprogetto = " & rrcd25("id").Value
            rrcd10.Open(TblInput, cn, 1, 2)
            Dim B_budget, Jbudget As Decimal
            B_budget = 0
            Jbudget = 0
            ' With no result row the budget fields are left as they were, and B_budget and Jbudget
            ' stay 0 for the summary table.
            If rrcd10.EOF Then GoTo 4
            If IsNt(rrcd10("Budget").Value) Then Else B_budget = rrcd10("Budget").Value
            ' For report currency 1001 the raw sum is used unchanged; otherwise it is divided by
            ' the rate and rounded: 12000 at rate 1.2 gives 10000.00.
            If idvaluta = 1001 Then
                If IsNt(rrcd10("budget").Value) Then Else Jbudget = rrcd10("budget").Value
            Else
                Jbudget = Math.Round(B_budget / cambio, 2)
            End If
            rrcd1.Fields("ammontareTotale").Value = Jbudget
            rrcd1.Fields("BudgetV").Value = B_budget
            rrcd1.Fields("TassoB").Value = cambio
4:          rrcd10.Close()
            rrcd1.Fields("QuotaDonor").Value = 100
            ' The donor share is what is left after the NGO and third-party shares: 100 - 20 - 10
            ' gives 70.
            rrcd1.Fields("QuotaDonor").Value = 100 - rrcd25("QuotaOng").Value
            rrcd1.Fields("QuotaDonor").Value = rrcd1.Fields("QuotaDonor").Value - rrcd25("QuotaTerzi").Value
            On Error GoTo L0
            rrcd1.Update()
            rrcd1.Close()
            ' One BudgetRiepilogo row per project is kept: the existing row is overwritten, or a
            ' new one is added when none exists.
            rrcd21.Open("Select * from BudgetRiepilogo where idprogetto = " & idprogetto, cn, 1, 2)
            If rrcd21.EOF Then rrcd21.AddNew()
            rrcd21.Fields("idprogetto").Value = idprogetto
            rrcd21.Fields("BudgetValuta").Value = B_budget
            rrcd21.Fields("BudgetEuro").Value = Jbudget
            If IsNt(cambio) Then Else rrcd21.Fields("TassoCambio").Value = cambio
            rrcd21.Update()
            rrcd21.Close()
            Dim idt As Integer
            idt = idprogetto
            On Error GoTo L0
16:         rrcd2.Close()
22:         If IsLd("Avvia_Bilanci") Then
                ' Before a step would pass the maximum, J1 restarts at 0: with Maximum 100 and
                ' step 12.5, the ninth record shows 12.5 again.
                If J1 + J5 > Avvia_Bilanci.ProgressBar1.Maximum Then J1 = 0
                J1 = J1 + J5
                Avvia_Bilanci.ProgressBar1.Value = J1
            End If
            If IsLd("Avvio_previsionali") Then
                If J1 + J5 > Avvio_Previsionali.ProgressBar3.Maximum Then J1 = 0
                J1 = J1 + J5
                Avvio_Previsionali.ProgressBar3.Value = J1
            End If
            If IsLd("Avvio_budget") Then
                If J1 + J5 > Avvio_budget.ProgressBar1.Maximum Then J1 = 0
                J1 = J1 + J5
                Avvio_budget.ProgressBar1.Value = J1
            End If
            rrcd25.MoveNext()
        Loop
18:     If IsLd("Avvia_Bilanci") Then Avvia_Bilanci.ProgressBar1.Visible = False

        If IsLd("Avvio_previsionali") Then Avvio_Previsionali.ProgressBar3.Visible = False

        If IsLd("Avvio_budget") Then Avvio_budget.ProgressBar1.Visible = False

1:      rrcd25.Close()
        ' Exit Sub keeps normal flow from running into the L0 handler.
        Exit Sub
L0:
        ' Resume Next continues at the statement after the one that raised the error.
        Resume Next
    End Sub
    ''' <summary>
    ''' The id parameter keys the Info_Amministrative rows, while idprogetto keys the DateReport
    ''' query, so callers must pass both.
    ''' </summary>
    Public Sub Carica_Date_reports(ByRef id As Integer, ByRef idprogetto As Integer, ByRef iddatestart As Date, ByRef iddateend As Date, ByRef IdDateProroga As Date)
        TblOutput = "select * from Info_Amministrative where Info_Amministrative.IdProgetto = "
        TblOutput = TblOutput & id
        TblOutput = TblOutput & " AND Info_Amministrative.IdInfo = " & 24
        rrcd21.Open(TblOutput, cn, 1, 2)
        ' The start-date entry (IdInfo 24) is only created when missing; an existing entry keeps
        ' its date.
        If rrcd21.EOF Then
            rrcd21.AddNew()
            rrcd21.Fields("idprogetto").Value = id
            rrcd21.Fields("IdInfo").Value = 24
            rrcd21.Fields("data").Value = iddatestart
            rrcd21.Fields("Note").Value = "Avvio previsto del progetto "
            Cn_rcd1Update(rrcd21)
        End If
        rrcd21.Close()
        TblOutput = "select * from Info_Amministrative where Info_Amministrative.IdProgetto = "
        TblOutput = TblOutput & id
        TblOutput = TblOutput & " AND Info_Amministrative.IdInfo = " & 31
        rrcd21.Open(TblOutput, cn, 1, 2)
        ' The final-report entry (IdInfo 31) takes the extension date and is likewise only
        ' created, never updated.
        If rrcd21.EOF Then
            rrcd21.AddNew()
            rrcd21.Fields("idprogetto").Value = id
            rrcd21.Fields("data").Value = IdDateProroga
            rrcd21.Fields("Note").Value = "Scadenza report finale "
            rrcd21.Fields("IdInfo").Value = 31
            Cn_rcd1Update(rrcd21)
        End If
        rrcd21.Close()
        TblOutput = "SELECT DateReport.ID, DateReport.IdData, DateReport.KindOfReport, DateReport.Periodo"
        TblOutput = TblOutput & "  FROM DateReport where datereport.id = "
        TblOutput = TblOutput & idprogetto
        TblOutput = TblOutput & " AND DateReport.KindOfReport = "
        TblOutput = TblOutput & "'" & "Report" & "'"
        TblOutput = TblOutput & "  ORDER BY  DateReport.ID, DateReport.KindOfReport, DateReport.IdData, DateReport.Periodo "
        rrcd22.Open(TblOutput, cn, 1, 2)
        ' Without any report dates the periodic entries already stored are left untouched.
        If rrcd22.EOF Then GoTo 10
        Dim aa As Integer
        aa = rrcd22.RecordCount
        ' VB array bounds are upper limits, so gf has aa + 1 slots, one more than the records
        ' read.
        Dim gf(aa) As Date
        Dim II As Integer
        For II = 0 To aa - 1
            ' Rows come sorted by date, so the first date on or after iddateend ends the scan and
            ' aa is cut to the dates kept: dates in March, June and December with an October end
            ' keep 2.
            If rrcd22("iddata").Value = iddateend Or rrcd22("iddata").Value > iddateend Then aa = II : Exit For
            gf(II) = rrcd22("iddata").Value
            rrcd22.MoveNext()
        Next II
        rrcd22.Close()
        TblOutput = "select * from Info_Amministrative where Info_Amministrative.IdProgetto = "
        TblOutput = TblOutput & id
        TblOutput = TblOutput & " AND Info_Amministrative.IdInfo = " & 29
        rrcd21.Open(TblOutput, cn, 1, 2)
        ' With no IdInfo 29 entries yet, the jump appends one entry per kept date.
        If rrcd21.EOF Then GoTo 11
        rrcd21.MoveFirst()
        II = 0
        Do Until rrcd21.EOF
            ' Existing entries are overwritten in order; those beyond the kept dates are deleted.
            ' With 3 dates and 5 entries, entries 1 to 3 get Progressivo 1 to 3 and the last 2 are
            ' removed.
            If II >= aa Then
                rrcd21.Delete()
                rrcd21.MoveNext()
                Continue Do
            End If
            rrcd21.Fields("idprogetto").Value = id
            rrcd21.Fields("data").Value = gf(II)
            rrcd21.Fields("Note").Value = "Scadenza report periodo "
            rrcd21.Fields("Progressivo").Value = II + 1
            rrcd21.Fields("IdInfo").Value = 29
            rrcd21.Fields("Progressivo").Value = II + 1
            Cn_rcd1Update(rrcd21)
            II = II + 1
            rrcd21.MoveNext()
        Loop
        Dim a1, a2 As Integer
        ' Entries still missing are appended: with 3 dates and 1 existing entry, a1 = 1 and a2 = 2
        ' add Progressivo 2 and 3.
        a1 = II
        a2 = aa - 1
        For II = a1 To a2
            rrcd21.AddNew()
            rrcd21.Fields("idprogetto").Value = id
            rrcd21.Fields("data").Value = gf(II)
            rrcd21.Fields("Note").Value = "Scadenza report periodo "
            rrcd21.Fields("IdInfo").Value = 29
            rrcd21.Fields("Progressivo").Value = II + 1
            Cn_rcd1Update(rrcd21)
        Next II
        ' The jump skips the append-all block used only when no entries exist.
        GoTo 10
11:     For II = 0 To aa - 1
            rrcd21.AddNew()
            rrcd21.Fields("idprogetto").Value = id
            rrcd21.Fields("data").Value = gf(II)
            rrcd21.Fields("Note").Value = "Scadenza report periodo "
            rrcd21.Fields("IdInfo").Value = 29
            rrcd21.Fields("Progressivo").Value = II + 1
            Cn_rcd1Update(rrcd21)
        Next II
10:     On Error Resume Next
        rrcd21.Close()
        rrcd22.Close()
        TblOutput = "SELECT DateReport.ID, DateReport.IdData, DateReport.KindOfReport, DateReport.Periodo"
        TblOutput = TblOutput & "  FROM DateReport where datereport.id = "
        TblOutput = TblOutput & idprogetto
        TblOutput = TblOutput & " AND DateReport.KindOfReport = "
        TblOutput = TblOutput & "'" & "Revision" & "'"
        TblOutput = TblOutput & "  ORDER BY  DateReport.ID, DateReport.KindOfReport, DateReport.IdData, DateReport.Periodo "
        rrcd22.Open(TblOutput, cn, 1, 2)
        If rrcd22.EOF Then GoTo 12
        ' Revision dates are all kept, with no cut at the end date.
        aa = rrcd22.RecordCount
        ' ReDim without Preserve discards the report dates held in gf.
        ReDim gf(aa)
        For II = 0 To aa - 1
            gf(II) = rrcd22("iddata").Value
            rrcd22.MoveNext()
        Next II
        rrcd22.Close()
        TblOutput = "select * from Info_Amministrative where Info_Amministrative.IdProgetto = "
        TblOutput = TblOutput & id
        TblOutput = TblOutput & " AND Info_Amministrative.IdInfo = " & 27
        rrcd21.Open(TblOutput, cn, 1, 2)
        If rrcd21.EOF Then GoTo 13
        rrcd21.MoveFirst()
        II = 0
        ' The same overwrite, delete and append sync as for report periods is applied to the
        ' budget-revision entries (IdInfo 27).
        Do Until rrcd21.EOF
            If II >= aa Then
                rrcd21.Delete()
                rrcd21.MoveNext()
                Continue Do
            End If
            rrcd21.Fields("idprogetto").Value = id
            rrcd21.Fields("data").Value = gf(II)
            rrcd21.Fields("Note").Value = "Approvata revisione di Budget"
            rrcd21.Fields("Progressivo").Value = II + 1
            rrcd21.Fields("IdInfo").Value = 27
            rrcd21.Fields("Progressivo").Value = II + 1
            Cn_rcd1Update(rrcd21)
            II = II + 1
            rrcd21.MoveNext()
        Loop
        a1 = II
        a2 = aa - 1
        For II = a1 To a2
            rrcd21.AddNew()
            rrcd21.Fields("idprogetto").Value = id
            rrcd21.Fields("data").Value = gf(II)
            rrcd21.Fields("Note").Value = "Approvata revisione di Budget"
            rrcd21.Fields("IdInfo").Value = 27
            rrcd21.Fields("Progressivo").Value = II + 1
            Cn_rcd1Update(rrcd21)
        Next II
        GoTo 12
13:     For II = 0 To aa - 1
            rrcd21.AddNew()
            rrcd21.Fields("idprogetto").Value = id
            rrcd21.Fields("data").Value = gf(II)
            rrcd21.Fields("Note").Value = "Approvata revisione di Budget"
            rrcd21.Fields("IdInfo").Value = 27
            rrcd21.Fields("Progressivo").Value = II + 1
            Cn_rcd1Update(rrcd21)
        Next II
12:     On Error Resume Next
        ' Under Resume Next these closes pass even when a recordset was already closed earlier in
        ' the flow.
        rrcd21.Close()
        rrcd22.Close()
    End Sub
End Module
