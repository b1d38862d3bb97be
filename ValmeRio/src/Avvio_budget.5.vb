' Menu form for a project's budget. Its buttons print Access reports, open other forms and hide
' this one, start a budget revision, or rebuild the budget figures in the accounts table. Most
' handlers need a selected project (Id_Progetto) or insert rights (AB_Inserisci). The revision
' buttons store their number in N_revisione before Seleziona_rev and Popola_revisione run, and
' revisione_budget is opened after them. The rebuild path runs AggiornaContiValoreTuttiBudget last
' and shares the connection cn, the recordsets rrcd0, rrcd1 and rrcd5, and ProgressBar1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Avvio_budget
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    Private Sub ComBudget22_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget22.Click
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        ' Budget tables are filled for printing only when a budget exists for the project. The
        ' interim count read afterwards chooses which report layout is opened.
        If VerificaEsistenzaBudget.VerificaBudget(Id_Progetto) Then
            Cursor = System.Windows.Forms.Cursors.AppStarting
            StampaRicevuta.StampaBudgetInterims(Id_Progetto)
            StampaRicevuta.StampaBudget()
            Dim numero_interim As Double = FunzioniBudget.F_NumeroMaxInterimFine
            ' Counts 1 to 12 open the report whose name ends in that number plus V, so a count of
            ' 3 opens Budget3V. Any other value, such as 0 or 13, opens no report, although the
            ' budget data has already been prepared.
            Select Case numero_interim
                Case 1
                    AccessReport(Percorso_db, "Budget1V", 2)
                Case 2
                    AccessReport(Percorso_db, "Budget2V", 2)
                Case 3
                    AccessReport(Percorso_db, "Budget3V", 2)
                Case 4
                    AccessReport(Percorso_db, "Budget4V", 2)
                Case 5
                    AccessReport(Percorso_db, "Budget5V", 2)
                Case 6
                    AccessReport(Percorso_db, "Budget6V", 2)
                Case 7
                    AccessReport(Percorso_db, "Budget7V", 2)
                Case 8
                    AccessReport(Percorso_db, "Budget8V", 2)
                Case 9
                    AccessReport(Percorso_db, "Budget9V", 2)
                Case 10
                    AccessReport(Percorso_db, "Budget10V", 2)
                Case 11
                    AccessReport(Percorso_db, "Budget11V", 2)
                Case 12
                    AccessReport(Percorso_db, "Budget12V", 2)
            End Select
            Cursor = System.Windows.Forms.Cursors.Default

        End If
    End Sub

    Private Sub ComBudget23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget23.Click
        On Error Resume Next
        ' The current year is offered as the default. The value entered is handed to ViewInfo,
        ' which fills the data for the ViewInfo report.
        Dim t As Integer = InputBox(S_ScegliAnno, S_ScegliAnno, Year(Today))
        If IsNothing.IsNt(t) Then Exit Sub
        If Not IsNumeric(t) Then Exit Sub
        StampaRicevutaValuta.ViewInfo(t)
        AccessReport(Percorso_db, "ViewInfo", 2)
    End Sub

    Private Sub ComBudget24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget24.Click
        ' Opening debit notes needs insert rights. Without them the user gets a message and the
        ' form stays open.
        If Not AB_Inserisci Then MsgBox(S_NonAutorizzato) : Exit Sub
        LoadForm("Avvio_NoteDebito", True)
        Me.Hide()
    End Sub

    Private Sub ComBudget25_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget25.Click
        ' Administrative info is project-specific, so nothing opens until a project is selected.
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        LoadForm("Info_amministrative", True)
        Me.Hide()
    End Sub

    Private Sub ComBudget26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget26.Click
        LoadForm("ProgettiRendiconto", True)
        Me.Hide()
    End Sub

    Private Sub ComBudget3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget3.Click
        If Not AB_Inserisci Then MsgBox(S_NonAutorizzato) : Exit Sub
        ' N_revisione is set before Seleziona_rev so that the selection works on revision 1. It is
        ' set to 1 again afterwards, so Popola_revisione and the revision form see 1 whatever the
        ' selection step left in it.
        N_revisione = 1
        If Not Seleziona_rev() Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.AppStarting
        N_revisione = 1
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Popola_revisione()
        LoadForm("revisione_budget", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub ComBudget36_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget36.Click
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The control sheet report is opened directly, with no project or rights check and no data
        ' preparation.
        AccessReport(Percorso_db, "SchedaControlloProgetto", 2)
        Cursor = System.Windows.Forms.Cursors.Default


    End Sub
	Private Sub ComBudget4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget4.Click
        If Not AB_Inserisci Then MsgBox(S_NonAutorizzato) : Exit Sub
        ' Same flow as the first revision button, but for revision 2.
        N_revisione = 2
        If Not Seleziona_rev() Then Exit Sub
        N_revisione = 2
        Popola_revisione()
        LoadForm("revisione_budget", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub ComBudget5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget5.Click
        If Not AB_Inserisci Then MsgBox(S_NonAutorizzato) : Exit Sub
        ' Same flow, for revision 3.
        N_revisione = 3
        If Not Seleziona_rev() Then Exit Sub
        N_revisione = 3
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Popola_revisione()
        LoadForm("revisione_budget", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
	End Sub

    Private Sub ComBudget6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget6.Click
        If Not AB_Inserisci Then MsgBox(S_NonAutorizzato) : Exit Sub
        ' Same flow, for revision 4.
        N_revisione = 4
        If Not Seleziona_rev() Then Exit Sub
        N_revisione = 4
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Popola_revisione()
        LoadForm("revisione_budget", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub ComBudget7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget7.Click
        If Not AB_Inserisci Then MsgBox(S_NonAutorizzato) : Exit Sub
        ' Same flow, for revision 5, the last revision column that the rebuild step sums.
        N_revisione = 5
        If Not Seleziona_rev() Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.AppStarting
        N_revisione = 5
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Popola_revisione()
        LoadForm("revisione_budget", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ComBudget8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget8.Click
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The order matters here. The budget is cleaned first, then account values and tables are
        ' refreshed and projects reloaded. The totals across every open project are rebuilt last,
        ' and the progress bar that step shows is hidden afterwards.
        PuliziaBudget()
        AggiornaContiValoreBudget(False, 0)
        AggiornaContiTabBudget()
        CaricaProgetti(0)
        AggiornaContiValoreTuttiBudget()
        ProgressBar1.Visible = False
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Walks every open project, meaning chiuso is 0 or null, in order of short title and Id. For
    ''' each account row in the project's budget table, it rewrites FirstBudget and Revisions in the
    ''' matching conti record.
    ''' </summary>
    Public Sub AggiornaContiValoreTuttiBudget()
        On Error Resume Next
        On Error GoTo Err_
        Dim anno_fine7 As Short
        anno_fine7 = Year(Funzioni_datadefinitiva.F_DataBilancio)
        Dim intervallo As Short
        ' The year difference is added back to the balance year, so anno_fine7 ends up equal to
        ' the current year.
        intervallo = Year(Today) - anno_fine7
        anno_fine7 = anno_fine7 + intervallo
        rrcd0.Open("select * from progetti " & "     where (progetti.chiuso = 0 or progetti.chiuso is null) " & "order by titolobreve,Id", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            With rrcd0.Fields("id")
                Dim id1 As Double
                Dim nome_tab As String
                id1 = .Value
                ' The project id gives the name of its budget table. Projects whose table fails
                ' VerificaBudgetNome are skipped.
                nome_tab = F_TabBudget(id1)
                .Value = id1
                If VerificaBudgetNome(nome_tab) Then
                    rrcd5.Open(nome_tab, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Dim maxv, v As Double
                    maxv = 0
                    v = 0
                    If Not rrcd5.EOF Then
                        ' The cursor moves to the last row before RecordCount is read, then back
                        ' to the first row. Each row moves the bar by Maximum divided by the row
                        ' count, so with Maximum 100 and 8 rows each step is 12.5.
                        rrcd5.MoveLast()
                        ProgressBar1.Visible = True
                        maxv = CDbl(ProgressBar1.Maximum) / CDbl(rrcd5.RecordCount())
                        rrcd5.MoveFirst()
                    End If
                    Do While Not rrcd5.EOF
                        sql = "select * from conti " & "where idconto = " & rrcd5.Fields("idconto").Value
                        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        If Not rrcd1.EOF Then
                            ' Both totals are reset to 0 first, so null budget fields leave zeros
                            ' rather than stale values.
                            rrcd1.Fields("Revisions").Value = 0
                            rrcd1.Fields("FirstBudget").Value = 0
                            If Not IsDBNull(rrcd5.Fields("BudgetApproved").Value) Then
                                rrcd1.Fields("FirstBudget").Value = rrcd5.Fields("BudgetApproved").Value
                            End If
                            ' For a project whose IdValutaReport is above 1001, a non-null
                            ' BudgetProposal replaces the approved budget as FirstBudget.
                            If rrcd0.Fields("IdValutaReport").Value > 1001 Then
                                If Not IsDBNull(rrcd5.Fields("BudgetProposal").Value) Then
                                    rrcd1.Fields("FirstBudget").Value = rrcd5.Fields("BudgetProposal").Value
                                End If
                            End If
                            ' Revisions is the sum of the non-null revision columns 1 to 5. For
                            ' example, 100, null and -20 give 80.
                            If Not IsDBNull(rrcd5.Fields("Revision1").Value) Then
                                rrcd1.Fields("Revisions").Value = rrcd5.Fields("Revision1").Value
                            End If
                            If Not IsDBNull(rrcd5.Fields("Revision2").Value) Then
                                rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision2").Value
                            End If
                            If Not IsDBNull(rrcd5.Fields("Revision3").Value) Then
                                rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision3").Value
                            End If
                            If Not IsDBNull(rrcd5.Fields("Revision4").Value) Then
                                rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision4").Value
                            End If
                            If Not IsDBNull(rrcd5.Fields("Revision5").Value) Then
                                rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision5").Value
                            End If
                            rrcd1.Update()

                        End If
                        rrcd1.Close()
                        v = v + maxv
                        ' Adding the fractional steps can push the value past the bar's Maximum,
                        ' so it is capped there before being assigned.
                        If v > ProgressBar1.Maximum Then v = ProgressBar1.Maximum
                        ProgressBar1.Value = v
                        rrcd5.MoveNext()
                    Loop
                    rrcd5.Close()
                End If
            End With
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' After all projects are done, any remaining null spending values in conti are set to 0.
        sql = "update conti Set SpesoEuro =0 where SpesoEuro IS NULL"
        cn.Execute(sql)
        Exit Sub
' Any error in the routine resumes at the statement after the one that failed, so one bad row or
' table does not stop the rest of the loop.
Err_:
        Resume Next

    End Sub
    Private Sub Sede_contabilita_aperta()
        ' Shows the company name in Text1.
        Text1.Text = Nome_Azienda
    End Sub
End Class
