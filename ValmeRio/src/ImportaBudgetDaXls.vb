' Turns the staged rows of tempContiImportazione, suffixed with NomePc, into accounts, titles and
' budget figures of the project picked in DCProgetto. Choosing a project sets Id_Progetto. Leaving
' the combo then runs AggiornaValori to enrich the staging rows, CaricaCambio to fill the rate box
' and Ridimensiona to rebind the grid. Command1 builds and deduplicates tempConti through
' ImportaXlsNeiConti before opening avvia_progetto. Command2 links grid rows to Conti and writes
' amounts into the project's budget table, dividing by the rate for report currencies above 1001.
' Id_Progetto, sql and the recordsets rrcd0, rrcd1 and rrcd5 are shared across these methods, and
' many of them resume at the next statement on error.
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Friend Class ImportaBudgetDaXls
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Command object created from cs on each Ridimensiona call and disposed as soon as its reader
    ''' has been loaded into the grid's DataTable.
    ''' </summary>
    Dim Command02 As New SqlClient.SqlCommand
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Set by Ridimensiona to the text of the grid query, so the same SQL string can be handed to
    ''' SalvaInTxtComando.
    ''' </summary>
    Dim StringaExportDataGrid2 As String

    ''' <summary>
    ''' Report currency id of the selected project, read in CaricaCambio, where an empty value is
    ''' replaced by 1001.
    ''' </summary>
    Dim C_Valuta As Double
    Dim C_Fin As Double
    Dim C_Gruppo As Double
    Dim Livello2 As Integer
    Dim Livello1 As Integer
    Dim Livello3 As Integer

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' F8 without Shift reloads the combo with open projects (chiuso 0 or NULL) whose short title
    ''' contains the typed text. F9 without Shift reloads it with every project, closed ones
    ''' included. In both cases the text is then reset to the title of the current Id_Progetto and
    ''' fully selected, so further typing replaces it.
    ''' </summary>
    Private Sub DCProgetto_KeyUp(sender As Object, e As KeyEventArgs) Handles DCProgetto.KeyUp


        ' e.Shift is a Boolean, so comparing it with 0 holds when Shift is not pressed.
        If e.KeyCode = Keys.F8 And e.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The query literal contains no "where", so this test always takes the Else branch,
            ' which appends " where " and jumps past the " and " line. The " and " path is only
            ' reached if a filter is added to the base query.
            If InStr(1, sql, "where") Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo finewhere10
            End If
            sql = sql & vbCrLf & " and "
finewhere10:
            ' The typed text goes through Controlla_Likestringa and is wrapped in % wildcards, so
            ' typing abc matches any short title containing abc.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DCProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DCProgetto, sql, "TitoloBreve", "id")

            ' Errors from here on are ignored, so a failed title lookup leaves the combo text as
            ' it was after CaricaCB.
            On Error Resume Next
            DCProgetto.Text = CaricaValore("Progetti", "titolobreve", "id", Id_Progetto)
            With DCProgetto : .Select(0, Len(.Text)) : End With

        End If
        ' F9 skips both the title filter and the closed flag, listing every project by title.
        If e.KeyCode = Keys.F9 And e.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB(DCProgetto, sql, "TitoloBreve", "id")

            On Error Resume Next
            DCProgetto.Text = CaricaValore("Progetti", "titolobreve", "id", Id_Progetto)
            With DCProgetto : .Select(0, Len(.Text)) : End With

        End If
    End Sub

    ''' <summary>
    ''' With a project chosen, leaving the combo prepares the import in a fixed order.
    ''' AggiornaValori rewrites the staging rows, and CaricaCambio fills the rate box. Ridimensiona
    ''' comes last, so the grid shows the rows as AggiornaValori left them.
    ''' </summary>
    Private Sub DCProgetto_Leave(sender As Object, e As EventArgs) Handles DCProgetto.Leave
        If IsNt(Id_Progetto) = True Then Exit Sub

        Call AggiornaValori()

        Call CaricaCambio()

        On Error Resume Next

        Call Ridimensiona()

    End Sub


    ''' <summary>
    ''' Committing a selection is the only place in this form where Id_Progetto is assigned; every
    ''' other method reads it. Command1 is then enabled, shown and focused, so the account build is
    ''' the next step.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCProgetto.SelectionChangeCommitted

        On Error Resume Next
        ' Returns before touching Id_Progetto when nothing is selected, so the previously chosen
        ' project stays in effect.
        If (DCProgetto.SelectedValue) Is Nothing Then Exit Sub
        Id_Progetto = DCProgetto.SelectedValue
        DCProgetto.Text = DCProgetto.GetItemText(DCProgetto.SelectedItem)

        ' This replaces the display text just set with the title stored in Progetti for the new
        ' Id_Progetto.
        DCProgetto.Text = CaricaValore("Progetti", "titolobreve", "id", Id_Progetto)
        Command1.Enabled = True
        Command1.Visible = True
        Command1.TabStop = True
        Command1.Focus()

    End Sub

    ''' <summary>
    ''' Makes sure the table named after the project's financier type exists. It reads the
    ''' Finanziatore row for F_IdFinanziatore(Id_Progetto), appends "Conti" to its Type field and
    ''' calls CreaTabellaStd when TrovaTabella does not find that name. With no Finanziatore row, it
    ''' closes rrcd0 and returns without creating anything.
    ''' </summary>
    Public Sub Execute_standard_Create()
        On Error Resume Next


        TblInput = "select * from Finanziatore where Finanziatore.IdFinanziatore = " & F_IdFinanziatore(Id_Progetto)
        rrcd0.Open(TblInput, cn, 1, 2)
        If rrcd0.EOF = True Then

        Else
            rrcd0.MoveFirst()
            GoTo nextarchivio3
        End If
        rrcd0.Close()
        Exit Sub

nextarchivio3:


        ' A Type value of X gives the name XConti. The name is copied to Stringa_passaggio, and
        ' that variable is what TrovaTabella is given.
        TblOutput1 = rrcd0.Fields("Type").Value & "Conti"
        rrcd0.Close()
        Stringa_passaggio = TblOutput1
        If TrovaTabella(Stringa_passaggio) = True Then

        Else
            Call CreaTabellaStd(TblOutput1)
        End If
        Call Close_rrcd()
    End Sub

    ''' <summary>
    ''' Pressing Enter (character 13) in the combo enables, shows and focuses Command1, but only
    ''' once Id_Progetto has a value. Otherwise the key has no effect here.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DCProgetto.KeyPress

        If Asc(e.KeyChar) = 13 Then
            If IsNt(Id_Progetto) = True Then

            Else
                Command1.Enabled = True
                Command1.Visible = True
                Command1.TabStop = True
                Command1.Focus()
            End If
        End If
    End Sub


    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click

        ' Without a project, Command1 sends focus back to the combo and stops. Otherwise the
        ' cursor is reset to default before ImportaXlsNeiConti starts, and that method sets its
        ' own cursor near its end.
        Cursor = Cursors.WaitCursor
        If IsNt(Id_Progetto) = True Then
            DCProgetto.Focus()
            Cursor = Cursors.Default
            Exit Sub
        End If

        On Error Resume Next

        Cursor = Cursors.Default

        Call ImportaXlsNeiConti()

    End Sub

    ''' <summary>
    ''' Writes the grid's amounts into the project's budget table in two passes over DataGrid2,
    ''' fills NULL quota columns with 0 and closes the form. The first pass links each staging row
    ''' to its Conti account. The grid is then reloaded, so the second pass can read the idconto
    ''' values the first pass stored.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click

        Dim Old_1 As Double
        ' An empty rate box stops the write and puts focus on it. When the report currency is
        ' anything but 1001, a rate of exactly 1 is also refused.
        If IsNt(RateOfExchange.Text) = True Then RateOfExchange.Focus() : Exit Sub
        ' CDbl parses the text with the current culture's separators, the same culture
        ' FormatNumber uses when CaricaCambio fills the box.
        Dim Cambio As Double = CDbl(RateOfExchange.Text)
        If F_ValutaReport(Id_Progetto) <> 1001 And Cambio = 1 Then
            RateOfExchange.Focus()
            Exit Sub
        End If
        ' Protects the divisions below: if IsNt flags the rate, 1 is used instead.
        If IsNt(Cambio) = True Then Cambio = 1

        On Error Resume Next
        Ridimensiona()
        C_rig = 0

        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' Pass one looks, for each grid row, for the Conti row of this project whose contoreport
        ' equals the row's bitem. When found, its IdTipoConto and idconto are copied into the
        ' staging row with the same IdAutonumber. Rows with no matching account, or whose staging
        ' row no longer exists, are passed over through the two labels below.
        Do Until C_rig = DataGrid2.Rows.Count
            ' From here any error jumps to ErrExec, which resumes at the following statement, so
            ' one bad row does not end the loop.
            On Error GoTo ErrExec

            DataGrid2.Item(0, C_rig).Selected = True
            Stringa = DataGrid2.Rows(C_rig).Cells("bitem").Value
            ' Quotes in bitem are doubled so the value can sit inside the SQL string literal.
            sql = "select * from conti where contoreport = '" & Replace(Stringa, "'", "''")
            sql = sql & "' and idprogetto = " & Id_Progetto
            rrcd1.Open(sql, cn, 1, 2)
            If rrcd1.EOF = True Then
                GoTo ContoNonBudget
            End If

            sql = "select * from tempContiImportazione" & NomePc
            sql = sql & vbCrLf & " where idautonumber = " & DataGrid2.Rows(C_rig).Cells("IdAutonumber").Value
            rrcd5.Open(sql, cn, 1, 2)
            If rrcd5.EOF = True Then
                GoTo contoeliminato35
            End If
            ' Only the account type and id are copied; the other staging fields keep the values
            ' AggiornaValori gave them.
            rrcd5.Fields("IdTipoConto").Value = rrcd1.Fields("IdTipoConto").Value
            rrcd5.Fields("idconto").Value = rrcd1.Fields("idconto").Value
            rrcd5.Update()
' Both labels fall through to the Close calls, so each recordset opened in this pass is closed on
' every path.
contoeliminato35:
            rrcd5.Close()
ContoNonBudget:
            rrcd1.Close()
            C_rig = C_rig + 1
        Loop
        On Error Resume Next

        On Error GoTo ErrExec

        ' Reloading the grid here is what lets pass two see the idconto values just written to the
        ' staging table. Without it, the grid would still hold the values read before pass one.
        Ridimensiona()
        C_rig = 0

        ' Pass two skips rows for which IsNt flags idconto or dettaglio. For the rest, the
        ' budget-table row with that idconto and the project's report currency is edited in place.
        Do Until C_rig = DataGrid2.Rows.Count
            DataGrid2.Item(0, C_rig).Selected = True
            If IsNt(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then GoTo NextC_rig
            If IsNt(DataGrid2.Rows(C_rig).Cells("dettaglio").Value) Then GoTo NextC_rig

            ' Old_1 is the project's report currency id. It selects the budget row and decides
            ' which branch below runs.
            Old_1 = F_ValutaReport(Id_Progetto)
            sql = "select * from " & F_TabBudget(Id_Progetto) & " where idconto = " & CDbl(DataGrid2.Rows(C_rig).Cells("idconto").Value) & _
                " and idValuta = " & Old_1
            ' The budget row must already exist for this account and currency. It is edited here
            ' and never added, so a grid row without one writes nothing.
            rrcd1.Open(sql, cn, 1, 2)
            If rrcd1.EOF = True Then
            Else
                rrcd1.Fields("idValuta").Value = Old_1

                ' Above 1001, grid amounts go unchanged into Expenses_* and, divided by the rate
                ' and rounded to 2 decimals, into Budget_*. BudgetN maps to suffix _1_k for odd N
                ' and _2_k for even N, with k = (N+1)\2, so Budget5 lands in _1_3 and Budget12 in
                ' _2_6. Example: Budget1 = 1500 at rate 1.25 stores Expenses_1_1 = 1500 and
                ' Budget_1_1 = 1200.
                If Old_1 > 1001 Then
                    rrcd1.Fields("Expenses_1_1").Value = DataGrid2.Rows(C_rig).Cells("Budget1").Value

                    rrcd1.Fields("Expenses_2_1").Value = DataGrid2.Rows(C_rig).Cells("Budget2").Value

                    rrcd1.Fields("Expenses_1_2").Value = DataGrid2.Rows(C_rig).Cells("Budget3").Value

                    rrcd1.Fields("Expenses_2_2").Value = DataGrid2.Rows(C_rig).Cells("Budget4").Value

                    rrcd1.Fields("Expenses_1_3").Value = DataGrid2.Rows(C_rig).Cells("Budget5").Value

                    rrcd1.Fields("Expenses_2_3").Value = DataGrid2.Rows(C_rig).Cells("Budget6").Value

                    rrcd1.Fields("Expenses_1_4").Value = DataGrid2.Rows(C_rig).Cells("Budget7").Value

                    rrcd1.Fields("Expenses_2_4").Value = DataGrid2.Rows(C_rig).Cells("Budget8").Value

                    rrcd1.Fields("Expenses_1_5").Value = DataGrid2.Rows(C_rig).Cells("Budget9").Value

                    rrcd1.Fields("Expenses_2_5").Value = DataGrid2.Rows(C_rig).Cells("Budget10").Value

                    rrcd1.Fields("Expenses_1_6").Value = DataGrid2.Rows(C_rig).Cells("Budget11").Value

                    rrcd1.Fields("Expenses_2_6").Value = DataGrid2.Rows(C_rig).Cells("Budget12").Value


                    rrcd1.Fields("Budget_1_1").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget1").Value / Cambio, 2)

                    rrcd1.Fields("Budget_2_1").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget2").Value / Cambio, 2)

                    rrcd1.Fields("Budget_1_2").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget3").Value / Cambio, 2)

                    rrcd1.Fields("Budget_2_2").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget4").Value / Cambio, 2)

                    rrcd1.Fields("Budget_1_3").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget5").Value / Cambio, 2)

                    rrcd1.Fields("Budget_2_3").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget6").Value / Cambio, 2)

                    rrcd1.Fields("Budget_1_4").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget7").Value / Cambio, 2)

                    rrcd1.Fields("Budget_2_4").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget8").Value / Cambio, 2)

                    rrcd1.Fields("Budget_1_5").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget9").Value / Cambio, 2)

                    rrcd1.Fields("Budget_2_5").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget10").Value / Cambio, 2)

                    rrcd1.Fields("Budget_1_6").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget11").Value / Cambio, 2)

                    rrcd1.Fields("Budget_2_6").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("Budget12").Value / Cambio, 2)

                    ' BudgetApproved is the proposal divided by the rate, while BudgetProposal
                    ' keeps the grid value. A proposal of 10000 at rate 1.25 gives BudgetApproved
                    ' 8000 and BudgetProposal 10000.
                    rrcd1.Fields("BudgetApproved").Value = Math.Round(DataGrid2.Rows(C_rig).Cells("BudgetProposal").Value / Cambio, 2)

                    rrcd1.Fields("BudgetProposal").Value = DataGrid2.Rows(C_rig).Cells("BudgetProposal").Value

                Else

                    ' At 1001 or below, nothing is converted. Expenses_* are zeroed, Budget_* take
                    ' the grid amounts as they are, and BudgetApproved comes from the grid's own
                    ' BudgetApproved column instead of the proposal.
                    rrcd1.Fields("Expenses_1_1").Value = 0

                    rrcd1.Fields("Expenses_2_1").Value = 0

                    rrcd1.Fields("Expenses_1_2").Value = 0

                    rrcd1.Fields("Expenses_2_2").Value = 0

                    rrcd1.Fields("Expenses_1_3").Value = 0

                    rrcd1.Fields("Expenses_2_3").Value = 0

                    rrcd1.Fields("Expenses_1_4").Value = 0

                    rrcd1.Fields("Expenses_2_4").Value = 0

                    rrcd1.Fields("Expenses_1_5").Value = 0

                    rrcd1.Fields("Expenses_2_5").Value = 0

                    rrcd1.Fields("Expenses_1_6").Value = 0

                    rrcd1.Fields("Expenses_2_6").Value = 0


                    rrcd1.Fields("Budget_1_1").Value = DataGrid2.Rows(C_rig).Cells("Budget1").Value

                    rrcd1.Fields("Budget_2_1").Value = DataGrid2.Rows(C_rig).Cells("Budget2").Value

                    rrcd1.Fields("Budget_1_2").Value = DataGrid2.Rows(C_rig).Cells("Budget3").Value

                    rrcd1.Fields("Budget_2_2").Value = DataGrid2.Rows(C_rig).Cells("Budget4").Value

                    rrcd1.Fields("Budget_1_3").Value = DataGrid2.Rows(C_rig).Cells("Budget5").Value

                    rrcd1.Fields("Budget_2_3").Value = DataGrid2.Rows(C_rig).Cells("Budget6").Value

                    rrcd1.Fields("Budget_1_4").Value = DataGrid2.Rows(C_rig).Cells("Budget7").Value

                    rrcd1.Fields("Budget_2_4").Value = DataGrid2.Rows(C_rig).Cells("Budget8").Value

                    rrcd1.Fields("Budget_1_5").Value = DataGrid2.Rows(C_rig).Cells("Budget9").Value

                    rrcd1.Fields("Budget_2_5").Value = DataGrid2.Rows(C_rig).Cells("Budget10").Value

                    rrcd1.Fields("Budget_1_6").Value = DataGrid2.Rows(C_rig).Cells("Budget11").Value

                    rrcd1.Fields("Budget_2_6").Value = DataGrid2.Rows(C_rig).Cells("Budget12").Value


                    rrcd1.Fields("BudgetApproved").Value = DataGrid2.Rows(C_rig).Cells("BudgetApproved").Value
                    rrcd1.Fields("BudgetProposal").Value = DataGrid2.Rows(C_rig).Cells("BudgetProposal").Value

                End If


                ' Both branches copy the five revisions as they are, without dividing by the rate.
                rrcd1.Fields("Revision1").Value = DataGrid2.Rows(C_rig).Cells("Revision1").Value
                rrcd1.Fields("Revision2").Value = DataGrid2.Rows(C_rig).Cells("Revision2").Value
                rrcd1.Fields("Revision3").Value = DataGrid2.Rows(C_rig).Cells("Revision3").Value
                rrcd1.Fields("Revision4").Value = DataGrid2.Rows(C_rig).Cells("Revision4").Value
                rrcd1.Fields("Revision5").Value = DataGrid2.Rows(C_rig).Cells("Revision5").Value

                ' All five revised totals are zeroed first, so levels beyond the project's current
                ' revision count stay 0.
                rrcd1.Fields("BudgetRevised1").Value = 0
                rrcd1.Fields("BudgetRevised2").Value = 0
                rrcd1.Fields("BudgetRevised3").Value = 0
                rrcd1.Fields("BudgetRevised4").Value = 0
                rrcd1.Fields("BudgetRevised5").Value = 0
                ' Seleziona_revisione gives how many revision levels are filled. Each revised
                ' total is the previous one plus that revision, starting from BudgetProposal as
                ' just stored, which is the unconverted grid value in both branches. Example with
                ' 2: proposal 1000, Revision1 200 and Revision2 -50 give BudgetRevised1 1200 and
                ' BudgetRevised2 1150, with levels 3 to 5 left at 0. Any result outside 1 to 5
                ' leaves all five at 0.
                Select Case Seleziona_revisione(Id_Progetto)
                    Case 1
                        rrcd1.Fields("BudgetRevised1").Value = rrcd1.Fields("BudgetProposal").Value + DataGrid2.Rows(C_rig).Cells("Revision1").Value
                    Case 2
                        rrcd1.Fields("BudgetRevised1").Value = rrcd1.Fields("BudgetProposal").Value + DataGrid2.Rows(C_rig).Cells("Revision1").Value
                        rrcd1.Fields("BudgetRevised2").Value = rrcd1.Fields("BudgetRevised1").Value + DataGrid2.Rows(C_rig).Cells("Revision2").Value
                    Case 3
                        rrcd1.Fields("BudgetRevised1").Value = rrcd1.Fields("BudgetProposal").Value + DataGrid2.Rows(C_rig).Cells("Revision1").Value
                        rrcd1.Fields("BudgetRevised2").Value = rrcd1.Fields("BudgetRevised1").Value + DataGrid2.Rows(C_rig).Cells("Revision2").Value
                        rrcd1.Fields("BudgetRevised3").Value = rrcd1.Fields("BudgetRevised2").Value + DataGrid2.Rows(C_rig).Cells("Revision3").Value
                    Case 4
                        rrcd1.Fields("BudgetRevised1").Value = rrcd1.Fields("BudgetProposal").Value + DataGrid2.Rows(C_rig).Cells("Revision1").Value
                        rrcd1.Fields("BudgetRevised2").Value = rrcd1.Fields("BudgetRevised1").Value + DataGrid2.Rows(C_rig).Cells("Revision2").Value
                        rrcd1.Fields("BudgetRevised3").Value = rrcd1.Fields("BudgetRevised2").Value + DataGrid2.Rows(C_rig).Cells("Revision3").Value
                        rrcd1.Fields("BudgetRevised4").Value = rrcd1.Fields("BudgetRevised3").Value + DataGrid2.Rows(C_rig).Cells("Revision4").Value
                    Case 5
                        rrcd1.Fields("BudgetRevised1").Value = rrcd1.Fields("BudgetProposal").Value + DataGrid2.Rows(C_rig).Cells("Revision1").Value
                        rrcd1.Fields("BudgetRevised2").Value = rrcd1.Fields("BudgetRevised1").Value + DataGrid2.Rows(C_rig).Cells("Revision2").Value
                        rrcd1.Fields("BudgetRevised3").Value = rrcd1.Fields("BudgetRevised2").Value + DataGrid2.Rows(C_rig).Cells("Revision3").Value
                        rrcd1.Fields("BudgetRevised4").Value = rrcd1.Fields("BudgetRevised3").Value + DataGrid2.Rows(C_rig).Cells("Revision4").Value
                        rrcd1.Fields("BudgetRevised5").Value = rrcd1.Fields("BudgetRevised4").Value + DataGrid2.Rows(C_rig).Cells("Revision5").Value


                End Select

                'Azzero tutti i campi euro

                rrcd1.Fields("euroexpenses_1_1").Value = 0


                rrcd1.Fields("euroexpenses_2_1").Value = 0

                rrcd1.Fields("euroexpenses_1_2").Value = 0

                rrcd1.Fields("euroexpenses_2_2").Value = 0


                rrcd1.Fields("euroexpenses_1_3").Value = 0

                rrcd1.Fields("euroexpenses_2_3").Value = 0

                rrcd1.Fields("euroexpenses_1_4").Value = 0

                rrcd1.Fields("euroexpenses_2_4").Value = 0


                rrcd1.Fields("euroexpenses_1_5").Value = 0

                rrcd1.Fields("euroexpenses_2_5").Value = 0


                rrcd1.Fields("euroexpenses_1_6").Value = 0

                rrcd1.Fields("euroexpenses_2_6").Value = 0


                ' A non-numeric grid proposal is replaced by 0 just before saving. The revision
                ' sums above were already computed from the value assigned earlier.
                If IsNumeric(DataGrid2.Rows(C_rig).Cells("BudgetProposal").Value) Then
                Else
                    rrcd1.Fields("BudgetProposal").Value = 0
                End If
                rrcd1.Update()
            End If
            rrcd1.Close()

NextC_rig:
            ' The whole row is left selected as the loop moves on, giving a visible trail of
            ' processed rows.
            DataGrid2.Rows(C_rig).Selected = True
            DataGrid2.Item(0, C_rig).Selected = False
            C_rig = C_rig + 1
        Loop


        ' These updates have no project filter, so NULL QuotaOng, QuotaTerzi and QuotaAltri become
        ' 0 on every row of the table returned by F_TabBudget, not only this project's rows.
        EseguiSqlComm("update " & F_TabBudget(Id_Progetto) & " set QuotaOng = 0 where quotaong is null")
        EseguiSqlComm("update " & F_TabBudget(Id_Progetto) & " set QuotaTerzi = 0 where QuotaTerzi is null")
        EseguiSqlComm("update " & F_TabBudget(Id_Progetto) & " set QuotaAltri = 0 where QuotaAltri is null")

        ' Because ErrExec resumes after each error, the form reaches this close even when some
        ' rows failed.
        Me.Close()
        Exit Sub

ErrExec:
        Resume Next
    End Sub


    ''' <summary>
    ''' Cancelling drops both staging tables that carry this NomePc suffix, then closes. Errors are
    ''' ignored, so the close still happens when either table does not exist.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click

        On Error Resume Next

        Call Close_rrcd()
        cn.Execute("DROP TABLE [" & "tempContiImportazione" & NomePc & "] ")
        cn.Execute("DROP TABLE [" & "tempConti" & NomePc & "] ")
        Me.Close()

    End Sub
    Private Sub MascheraAttivata(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated

        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Captions are translated first. The combo is then filled with projects whose id is above
    ''' 10000001, ordered by title, and its text is cleared so no project appears chosen.
    ''' Ridimensiona then shows the staging table's current rows.
    ''' </summary>
    Private Sub ImportaBudgetDaXls_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Call TraduciFormImportaBudgetDaXls()

        On Error Resume Next

        CaricaCB(DCProgetto, "Select * from progetti where id > 10000001  order by titolobreve", "Titolobreve", "Id")

        On Error Resume Next
        DCProgetto.Text = ""


        On Error Resume Next
        On Error Resume Next
        Ridimensiona()
        Cursor = Cursors.Default

        Exit Sub
ErrExec:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' The grid keeps fixed margins of 29 pixels in width and 150 in height relative to the form,
    ''' and Label21 spans the full width at the top.
    ''' </summary>
    Private Sub ImportaBudgetDaXls_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Resize
        On Error Resume Next

        DataGrid2.Width = Me.Width - 29
        DataGrid2.Height = Me.Height - 150
        Label21.Width = Me.Width
        ' The height of 0 is not applied, because BoundsSpecified names only X, Y and Width.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub

    ''' <summary>
    ''' Rebinds DataGrid2 to every row of the staging table, ordered by bitem, and lays out columns
    ''' by position. Columns 0–13 and the last one are hidden, column 14 shows four decimals, and
    ''' columns 20 up to the one before last are right-aligned #,##0.00 amounts. Every column is
    ''' read-only. The layout follows the staging table's column order, so adding or reordering
    ''' columns there shifts these formats.
    ''' </summary>
    Private Sub Ridimensiona()
' Since ErrExec sits before Apri_Cs, an error further down sends control back here, and the whole
' reload runs again.
ErrExec:
        Apri_Cs()
        On Error GoTo ErrExec

        Dim data As New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = "select * from tempContiImportazione" & NomePc & " order by bitem"
        StringaExportDataGrid2 = Command02.CommandText
        data.Clear()
        ' The reader's rows are copied into an in-memory DataTable, so the grid no longer depends
        ' on the reader once Cs_close runs.
        data.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim source As New BindingSource(data, Nothing)
        DataGrid2.ReadOnly = 0
        DataGrid2.DataSource = source
        Dim columna As DataGridViewColumn
        If DataGrid2.DataSource IsNot Nothing Then
            For Each columna In DataGrid2.Columns
                ' Each column header is replaced by a DataGridViewAutoFilterColumnHeaderCell built
                ' from the existing header cell.
                columna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(columna.HeaderCell)
                columna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        ' Row height 19 matches the value DataGrid2_KeyUp restores.
        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs, Command02)
        DataGrid2.ReadOnly = 1

        ' Indexes up to 21 are addressed directly below, so the staging table needs at least 22
        ' columns.
        For i = 0 To 13
            DataGrid2.Columns(i).Visible = False
        Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = 1
        Next

        ' These widths apply to columns 0–10, which the loop above already hid. Column 5's
        ' alignment is set on each pass with the same value.
        For i = 0 To 10
            DataGrid2.Columns(i).Width = 50
            DataGrid2.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Next

        DataGrid2.Columns(14).Width = 50
        DataGrid2.Columns(15).Width = 50
        DataGrid2.Columns(16).Width = 50
        DataGrid2.Columns(17).Width = 90
        DataGrid2.Columns(18).Width = 180
        DataGrid2.Columns(19).Width = 90
        DataGrid2.Columns(20).Width = 90
        DataGrid2.Columns(21).Width = 90
        DataGrid2.Columns(19).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        ' The amount loop below stops at Count - 2, so this hidden last column is not reformatted.
        DataGrid2.Columns(DataGrid2.Columns.Count - 1).Visible = False

        ' With 35 columns, columns 20 to 33 get two decimals, width 60 and right alignment.
        ' Columns 20 and 21 therefore end up 60 wide, even though they were set to 90 above.
        For i = 20 To DataGrid2.Columns.Count - 2
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 60
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Column 14 alone gets four decimals, the same precision CaricaCambio uses for the rate.
        For i = 14 To 14
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid2.Columns(i).Width = 60
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        Exit Sub

        MsgBox(Err.Description)
        SalvaInTxtComando(StringaExportDataGrid2)

        Resume Next
    End Sub

    ''' <summary>
    ''' Back_Form runs on every close of this form, whether from Command2, Command4 or the window
    ''' itself.
    ''' </summary>
    Private Sub ImportaBudgetDaXls_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Back_Form()
    End Sub

    ' Costruisce i conti di BudgetProgetto
    Private Sub ImportaXlsNeiConti()
        ' Rebuilds tempConti+NomePc from scratch in several steps. It adds the staged rows that
        ' have a real number, then the project's existing Conti rows whose ContoReport was not
        ' staged. It then normalises numbers, looks up account ids and runs two rounds of
        ' duplicate removal before opening avvia_progetto. A staged row therefore wins over an
        ' existing account with the same ContoReport.
        If IsNt(Id_Progetto) = True Then Exit Sub
        ' The DROP fails when the table does not exist yet, so errors are ignored only around it.
        On Error Resume Next

        Call Close_rrcd()
        sql = "DROP TABLE [tempConti" & NomePc & "] "
        cn.Execute(sql)
        On Error GoTo ErrExec
        sql = "CREATE TABLE [tempConti" & NomePc & "] ("
        sql = sql & vbCrLf & " [IdConto] int NULL,"
        sql = sql & vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [IDTipoConto] int NULL,"
        sql = sql & vbCrLf & " [IDTitolo] int NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [IdGruppoCoge] int NULL,"
        sql = sql & vbCrLf & " [IdChiave] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [Category] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [Number] nvarchar (20) NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        ' IdAutoNumber is an identity column; the duplicate removal further down uses its maximum
        ' to pick which of two rows goes.
        sql = sql & vbCrLf & " [IdAutoNumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IdMastro] int NULL,"

        sql = sql & vbCrLf & " [idGruppi] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [IdGruppoCogeold] int NULL"
        sql = sql & vbCrLf & " ,[FirstBudget] numeric(19, 2) NULL"
        sql = sql & vbCrLf & " ,[Revisions] numeric(19, 2) NULL"
        sql = sql & vbCrLf & " ,[UnMisura] nvarchar (20) NULL "
        sql = sql & vbCrLf & " ,[Quant] Decimal (18,2) NULL  "
        sql = sql & vbCrLf & " ,[Price] Decimal (18,2) NULL  "
        sql = sql & vbCrLf & " ,[IdAreaBil] [int] NULL "
        sql = sql & vbCrLf & " ,[IdQuadro] [int] NULL "

        sql = sql & vbCrLf & " ,[IdAreaEts] [numeric](3, 1) NULL "
        sql = sql & vbCrLf & " ,[IdGruppiEts] [nvarchar](25) NULL "
        sql = sql & vbCrLf & " ,[IDBilETS] [int] NULL "
        sql = sql & vbCrLf & " ,[IdSedeLocale] int NULL"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)

        ' Emptying the table right after creating it means a run where the DROP and CREATE both
        ' failed still starts from an empty table.
        EseguiSqlComm("Delete  From tempConti" & NomePc)

        ' Copies staged rows whose number is non-empty and not '0'. Descrizione feeds both
        ' NomeConto and Descrizione. ContoReport feeds ContoReport, NumeroConto and IdChiave.
        ' BudgetProposal becomes FirstBudget. Revisions is the sum of the five revisions, and
        ' under SQL arithmetic a NULL in any one of them makes it NULL.
        sql = " INSERT INTO tempConti" & NomePc & ""
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IdConto"
        sql = sql & vbCrLf & " , idsede"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , category"
        sql = sql & vbCrLf & " , number"
        sql = sql & vbCrLf & " , nomeconto"
        sql = sql & vbCrLf & " , descrizione"
        sql = sql & vbCrLf & " , IdGruppoCoge"
        sql = sql & vbCrLf & " , IdTipoConto"
        sql = sql & vbCrLf & " , IdTitolo"
        sql = sql & vbCrLf & " , UnMisura"
        sql = sql & vbCrLf & " , Quant"
        sql = sql & vbCrLf & " , Price"
        sql = sql & vbCrLf & " , idprogetto"
        sql = sql & vbCrLf & " , numeroconto"
        sql = sql & vbCrLf & " , idchiave"
        sql = sql & vbCrLf & " , FirstBudget"
        sql = sql & vbCrLf & " , Revisions"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " IdConto"
        sql = sql & vbCrLf & " , idsede"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , category"
        sql = sql & vbCrLf & " , number"
        sql = sql & vbCrLf & " , descrizione"
        sql = sql & vbCrLf & " , descrizione"
        sql = sql & vbCrLf & " , IdGruppoCoge"
        sql = sql & vbCrLf & " , IdTipoConto"
        sql = sql & vbCrLf & " , IdTitolo"
        sql = sql & vbCrLf & " , UnMisura"
        sql = sql & vbCrLf & " , Quant"
        sql = sql & vbCrLf & " , Price"
        sql = sql & vbCrLf & " , idprogetto"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , BudgetProposal"
        sql = sql & vbCrLf & " , Revision1+Revision2+Revision3+Revision4+Revision5"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " tempContiImportazione" & NomePc & "" & ""
        sql = sql & vbCrLf & "  where number >'' AND Not Number = '0'"

        cn.Execute(sql)

ControlloAggiornamento:
        ' If tempConti is still empty after the INSERT, the same copy is repeated row by row
        ' through recordsets, skipping rows whose number IsNt flags. When it already has rows,
        ' control jumps to NO01.
        rrcd1.Open("SELECT * From tempConti" & NomePc, cn, 1, 2)

        Dim Stringa As String
        If rrcd1.EOF = True Then
        Else
            GoTo NO01
        End If

        sql = " SELECT"
        sql = sql & vbCrLf & " IdConto"
        sql = sql & vbCrLf & " , idsede"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , category"
        sql = sql & vbCrLf & " , number"
        sql = sql & vbCrLf & " , descrizione"
        sql = sql & vbCrLf & " , descrizione"
        sql = sql & vbCrLf & " , IdGruppoCoge"
        sql = sql & vbCrLf & " , IdTipoConto"
        sql = sql & vbCrLf & " , IdTitolo"
        sql = sql & vbCrLf & " , UnMisura"
        sql = sql & vbCrLf & " , Quant"
        sql = sql & vbCrLf & " , Price"
        sql = sql & vbCrLf & " , idprogetto"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , BudgetProposal"
        ' The alias is needed because the loop reads the sum through Fields("Revisions").
        sql = sql & vbCrLf & " , Revision1+Revision2+Revision3+Revision4+Revision5 As Revisions"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " tempContiImportazione" & NomePc & "" & ""
        sql = sql & vbCrLf & "  where number >'' AND Not Number = '0'"
        rrcd0.Open(sql, cn, 1, 2)

        Do Until rrcd0.EOF = True
            Stringa = rrcd0.Fields("number").Value

            If IsNt(Stringa) = True Then

            Else
                ' Each AddNew on rrcd1, opened on tempConti, appends one row per staged row, and
                ' the identity column numbers it.
                rrcd1.AddNew()
                rrcd1.Fields("IdConto").Value = rrcd0.Fields("IdConto").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
                rrcd1.Fields("category").Value = rrcd0.Fields("category").Value
                rrcd1.Fields("number").Value = rrcd0.Fields("number").Value
                rrcd1.Fields("nomeconto").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("IdGruppoCoge").Value = rrcd0.Fields("IdGruppoCoge").Value
                rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
                rrcd1.Fields("IdTitolo").Value = rrcd0.Fields("IdTitolo").Value
                rrcd1.Fields("UnMisura").Value = rrcd0.Fields("UnMisura").Value
                rrcd1.Fields("Quant").Value = rrcd0.Fields("Quant").Value
                rrcd1.Fields("Price").Value = rrcd0.Fields("Price").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("numeroconto").Value = rrcd0.Fields("ContoReport").Value
                rrcd1.Fields("idchiave").Value = rrcd0.Fields("ContoReport").Value
                rrcd1.Fields("FirstBudget").Value = rrcd0.Fields("BudgetProposal").Value
                rrcd1.Fields("Revisions").Value = rrcd0.Fields("Revisions").Value

                rrcd1.Update()
            End If

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()

NO01:

        ' Adds the project's existing Conti accounts whose ContoReport is not already present, so
        ' accounts absent from the spreadsheet are kept next to the imported ones.
        sql = " INSERT INTO tempConti" & NomePc & ""
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  IdConto "
        sql = sql & vbCrLf & "       , NumeroConto "
        sql = sql & vbCrLf & "       , NomeConto "
        sql = sql & vbCrLf & "       , IDTipoConto "
        sql = sql & vbCrLf & "       , IDTitolo "
        sql = sql & vbCrLf & "       , ContoReport "
        sql = sql & vbCrLf & "       , IdProgetto "
        sql = sql & vbCrLf & "       , IdGruppoCoge "
        sql = sql & vbCrLf & "       , IdChiave "
        sql = sql & vbCrLf & "       , Category "
        sql = sql & vbCrLf & "       , Number "
        sql = sql & vbCrLf & "       , Descrizione "
        sql = sql & vbCrLf & "       , IdSede "
        sql = sql & vbCrLf & "       , IdMastro "
        sql = sql & vbCrLf & "       , idGruppi "
        sql = sql & vbCrLf & "       , FirstBudget "
        sql = sql & vbCrLf & "       , Revisions "
        sql = sql & vbCrLf & "       , UnMisura "
        sql = sql & vbCrLf & "       , Quant "
        sql = sql & vbCrLf & "       , Price "
        sql = sql & vbCrLf & "       , IdAreaBil "
        sql = sql & vbCrLf & "       , IdQuadro "
        sql = sql & vbCrLf & "       , IdAreaEts "
        sql = sql & vbCrLf & "       , IdGruppiEts "
        sql = sql & vbCrLf & "       , IDBilETS "
        sql = sql & vbCrLf & "       ,  IdSedeLocale"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & "  IdConto "
        sql = sql & vbCrLf & "       , NumeroConto "
        sql = sql & vbCrLf & "       , NomeConto "
        sql = sql & vbCrLf & "       , IDTipoConto "
        sql = sql & vbCrLf & "       , IDTitolo "
        sql = sql & vbCrLf & "       , ContoReport "
        sql = sql & vbCrLf & "       , IdProgetto "
        sql = sql & vbCrLf & "       , IdGruppoCoge "
        sql = sql & vbCrLf & "       , IdChiave "
        sql = sql & vbCrLf & "       , Category "
        sql = sql & vbCrLf & "       , Number "
        sql = sql & vbCrLf & "       , Descrizione "
        sql = sql & vbCrLf & "       , IdSede "
        sql = sql & vbCrLf & "       , IdMastro "
        sql = sql & vbCrLf & "       , idGruppi "
        sql = sql & vbCrLf & "       , FirstBudget "
        sql = sql & vbCrLf & "       , Revisions "
        sql = sql & vbCrLf & "       , UnMisura "
        sql = sql & vbCrLf & "       , Quant "
        sql = sql & vbCrLf & "       , Price "
        sql = sql & vbCrLf & "       , IdAreaBil "
        sql = sql & vbCrLf & "       , IdQuadro "
        sql = sql & vbCrLf & "       , IdAreaEts "
        sql = sql & vbCrLf & "       , IdGruppiEts "
        sql = sql & vbCrLf & "       , IDBilETS "
        sql = sql & vbCrLf & "       ,  IdSedeLocale"
        sql = sql & vbCrLf & " FROM Conti"
        sql = sql & vbCrLf & " where IdProgetto = " & Id_Progetto
        ' The NOT EXISTS compares ContoReport only, so an existing account is skipped as soon as a
        ' staged row carries the same report code.
        sql = sql & vbCrLf & " And Not EXISTS (Select ContoReport FROM tempConti" & NomePc & " WHERE ContoReport =Conti.ContoReport)"


        cn.Execute(sql)
        Call Close_rrcd()

        ' The replacements run longest first, so a run of zeros shrinks in one step. Thus '1.0000'
        ' becomes '1.0', whereas replacing '.00' first would only give '1.000'.
        sql = "UPDATE tempConti" & NomePc & " Set numeroconto = REPLACE(numeroconto, '.0000','.0')"
        cn.Execute(sql)
        sql = "UPDATE tempConti" & NomePc & " Set numeroconto = REPLACE(numeroconto, '.000','.0')"
        cn.Execute(sql)
        sql = "UPDATE tempConti" & NomePc & " SET numeroconto = REPLACE(numeroconto, '.00','.0')"
        cn.Execute(sql)

        ' Runs of two to five zeros in number become '.0', again longest first: '2000' becomes
        ' '2.0' and '100' becomes '1.0'. Rows left with '0', NULL or empty text are then deleted.
        sql = "UPDATE tempConti" & NomePc & " SET number = REPLACE(number, '00000','.0')"
        cn.Execute(sql)
        sql = "UPDATE tempConti" & NomePc & " SET number = REPLACE(number, '0000','.0')"
        cn.Execute(sql)
        sql = "UPDATE tempConti" & NomePc & " Set number = REPLACE(number, '000','.0')"
        cn.Execute(sql)
        sql = "UPDATE tempConti" & NomePc & " SET number = REPLACE(number, '00','.0')"
        cn.Execute(sql)
        cn.Execute("delete from tempConti" & NomePc & " where number ='0' or number is null OR number =''")

        ' IdConto is overwritten on every row with the smallest idconto in Conti for the same
        ' ContoReport and project, or NULL when there is none. Rows sharing a ContoReport
        ' therefore share an IdConto, which both duplicate rounds below rely on.
        cn.Execute("UPDATE tempConti" & NomePc & " Set IdConto = (Select Min(idconto) from conti where ContoReport = tempConti" & NomePc & ".contoreport and idProgetto =" & Id_Progetto & ")")
        ' IdGruppi and idmastro come from gruppicoge by IdGruppoCoge, with idmastro taking
        ' idMacro. Rows without a matching group get NULL.
        cn.Execute("UPDATE tempConti" & NomePc & " SET IdGruppi=(SELECT IdGruppi from gruppicoge where idgruppo = tempConti" & NomePc & ".IdGruppoCoge)")
        cn.Execute("UPDATE tempConti" & NomePc & " SET idmastro=(SELECT idMacro from gruppicoge where idgruppo = tempConti" & NomePc & ".IdGruppoCoge)")

        ' IdSedeLocale is overwritten only where the matching Conti row has one, so other rows
        ' keep their current value.
        sql = "UPDATE tempConti" & NomePc & " SET IdSedeLocale=(SELECT IdSedeLocale from Conti where IdConto = tempConti" & NomePc & ".IdConto)"
        sql = sql & vbCrLf & "WHERE NOT (SELECT IdSedeLocale from Conti where IdConto = tempConti" & NomePc & ".IdConto) IS NULL"
        cn.Execute(sql)

        On Error Resume Next
        ' The view name carries no NomePc suffix, so each run drops and recreates it against its
        ' own tempConti table. The DROP's error is ignored when the view is absent.
        sql = "DROP VIEW AContoTempDunplicato "
        cn.Execute(sql)
        On Error GoTo ErrExec
        ' The view lists rows whose project and ContoReport occur more than once. Quanti is the
        ' occurrence count, and Budget is FirstBudget + Revisions, which is NULL if either is
        ' NULL.
        sql = "CREATE VIEW AContoTempDunplicato AS ("
        sql = sql & vbCrLf & "SELECT     "
        sql = sql & vbCrLf & "tempConti" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".ContoReport"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".NomeConto"
        sql = sql & vbCrLf & ", progetti.IdDateStart As Inizio"
        sql = sql & vbCrLf & ", progetti.IdDateProroga As Fine"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".FirstBudget+tempConti" & NomePc & ".Revisions as Budget"
        sql = sql & vbCrLf & ", (SELECT     COUNT(ContoReport) AS Quanti"
        sql = sql & vbCrLf & "                         FROM         tempConti" & NomePc & " AS C"
        sql = sql & vbCrLf & "                         WHERE     (IdProgetto = tempConti" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & "                          And (ContoReport = tempConti" & NomePc & ".ContoReport)) AS Quanti"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".IdConto"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".idSedeLocale"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".IdAutonumber"
        sql = sql & vbCrLf & "FROM         tempConti" & NomePc & " INNER JOIN"
        sql = sql & vbCrLf & "                      progetti ON tempConti" & NomePc & ".IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(ContoReport) AS Quanti"
        sql = sql & vbCrLf & "                         FROM         tempConti" & NomePc & " AS C"
        sql = sql & vbCrLf & "                         WHERE     (IdProgetto = tempConti" & NomePc & ".IdProgetto) And (ContoReport = tempConti" & NomePc & ".ContoReport)) > 1)"
        sql = sql & vbCrLf & ""
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' For each duplicated ContoReport, this deletes the row with the highest IdAutonumber
        ' among those with Budget 0, provided that row has no IdConto. The view is evaluated again
        ' on each query, so the next DELETE sees the result of this one.
        sql = "DELETE From tempConti" & NomePc & " "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT ContoReport from AContoTempDunplicato where ContoReport = tempConti" & NomePc & ".ContoReport)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AContoTempDunplicato"
        sql = sql & vbCrLf & "                      WHERE ContoReport = tempConti" & NomePc & ".ContoReport"
        sql = sql & vbCrLf & "                      AND Budget =0"
        sql = sql & vbCrLf & "                     )"
        sql = sql & vbCrLf & " AND (IdConto =0 Or IdConto IS NULL)"
        cn.Execute(sql)

        ' Next it deletes the newest remaining duplicate regardless of budget, again only if it
        ' has no IdConto. Example: ContoReport X on rows 5 (budget 100) and 9 (budget 0), both
        ' without IdConto. The first DELETE removes 9, X is then no longer duplicated, and this
        ' DELETE removes nothing.
        sql = "DELETE From tempConti" & NomePc & " "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT ContoReport from AContoTempDunplicato where ContoReport = tempConti" & NomePc & ".ContoReport)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AContoTempDunplicato"
        sql = sql & vbCrLf & "                      WHERE ContoReport = tempConti" & NomePc & ".ContoReport"
        sql = sql & vbCrLf & "                     )"
        sql = sql & vbCrLf & " AND (IdConto =0 Or IdConto IS NULL)"
        cn.Execute(sql)


        ' ELIMINA IDCONTO DUPLICATO CON BUDGET=0
        On Error Resume Next
        sql = "DROP VIEW AIdContoDuplicato "
        cn.Execute(sql)
        On Error GoTo ErrExec
        ' The second round is keyed on IdConto: the view lists rows sharing the same positive
        ' IdConto more than once, with the same Budget and Quanti columns as before.
        sql = "CREATE VIEW AIdContoDuplicato AS ("
        sql = sql & vbCrLf & "SELECT     "
        sql = sql & vbCrLf & "tempConti" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".ContoReport"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".NomeConto"
        sql = sql & vbCrLf & ", progetti.IdDateStart As Inizio"
        sql = sql & vbCrLf & ", progetti.IdDateProroga As Fine"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".FirstBudget+tempConti" & NomePc & ".Revisions as Budget"
        sql = sql & vbCrLf & ", (SELECT     COUNT(IdConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM  tempConti" & NomePc & " AS C"
        sql = sql & vbCrLf & "              WHERE  IdConto > 0"
        sql = sql & vbCrLf & "              AND (IdConto = tempConti" & NomePc & ".IdConto)) AS Quanti"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".IdConto"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".idSedeLocale"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".IdAutonumber"
        sql = sql & vbCrLf & "FROM         tempConti" & NomePc & " INNER JOIN"
        sql = sql & vbCrLf & "                      progetti ON tempConti" & NomePc & ".IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(IdConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM  tempConti" & NomePc & " AS C"
        sql = sql & vbCrLf & "              WHERE  IdConto > 0"
        sql = sql & vbCrLf & "              AND (IdConto = tempConti" & NomePc & ".IdConto)) > 1)"
        sql = sql & vbCrLf & ""
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' First the newest zero-budget duplicate of each IdConto is deleted, then the newest
        ' remaining one, with no IdConto condition this time. Example: rows 12 and 20 with IdConto
        ' 7 and budgets 0 and 50. Row 12 goes in the first DELETE, and the second finds no
        ' duplicate left.
        sql = "DELETE From tempConti" & NomePc & " "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT IdConto from AIdContoDuplicato where idConto = tempConti" & NomePc & ".idConto)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AIdContoDuplicato"
        sql = sql & vbCrLf & "                      WHERE IdConto = tempConti" & NomePc & ".idConto"
        sql = sql & vbCrLf & "                      AND Budget =0"
        sql = sql & vbCrLf & "                     )"
        cn.Execute(sql)

        sql = "DELETE From tempConti" & NomePc & " "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT IdConto from AIdContoDuplicato where idConto = tempConti" & NomePc & ".idConto)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AIdContoDuplicato"
        sql = sql & vbCrLf & "                      WHERE IdConto = tempConti" & NomePc & ".idConto"
        sql = sql & vbCrLf & "                     )"
        cn.Execute(sql)

        Call Close_rrcd()
        Me.Cursor = Cursors.AppStarting
        ' With tempConti ready, avvia_progetto is opened and this form is hidden rather than
        ' closed, so FormClosed and Back_Form do not run at this point.
        LoadForm("avvia_progetto", True)

        Me.Hide()
        Me.Cursor = Cursors.Default

        Exit Sub
' Each failing statement is shown to the user and its SQL passed to SalvaInTxtComando. Execution
' then resumes at the following statement, so later steps still run on whatever the table holds.
ErrExec:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
        Resume Next
    End Sub


    ''' <summary>
    ''' Fills RateOfExchange for the project's report currency. A currency of 1001 gives 1,0000.
    ''' Otherwise the rate saved in progettitermine.TassoBudget is shown. Only when that rate is
    ''' missing or equal to 1,0000 is the rate for the first day of the project's start month looked
    ''' up, in CambiUIC or CambiInfoEuro depending on F_UsaUic.
    ''' </summary>
    Private Sub CaricaCambio()

        If IsNt(Id_Progetto) = True Then Exit Sub

        C_Valuta = F_ValutaReport(Id_Progetto)

        On Error Resume Next

        sql = "SELECT "
        sql = sql & vbCrLf & " valute.Id as idValuta, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " progetti.ID"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti INNER JOIN valute "
        sql = sql & vbCrLf & " ON valute.Id = progetti.IdValutaReport"
        sql = sql & vbCrLf & " where progetti.id = " & Id_Progetto
        sql = sql & vbCrLf & " GROUP BY valute.Id, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " progetti.ID"

        If IsNt(C_Valuta) = True Then C_Valuta = 1001

        If C_Valuta = 1001 Then
            RateOfExchange.Text = "1,0000"
        Else
            sql = "Select "
            sql = sql & vbCrLf & " TassoBudget "
            sql = sql & vbCrLf & " from progettitermine"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " id = " & Id_Progetto
            rrcd1.Open(sql, cn, 1, 2)
            Dim Tasso As Decimal
            ' With no progettitermine row the box is reset to 1,0000 so the monthly rate is looked up.
            If rrcd1.EOF = True Then
                RateOfExchange.Text = "1,0000"
            Else
                Tasso = rrcd1.Fields("TassoBudget").Value
                RateOfExchange.Text = FormatNumber(Tasso, 4)
            End If
            rrcd1.Close()

            ' A stored rate whose formatted text differs from 1,0000 is kept, and no monthly
            ' lookup follows.
            If RateOfExchange.Text <> "1,0000" Then Exit Sub

            sql = "select iddatestart from progetti where id = " & Id_Progetto
            rrcd1.Open(sql, cn, 1, 2)

            Dim Data1 As Date
            ' Data1 is day 1 of the project's start month. A project starting on day 17 of a month
            ' looks up the rate dated day 1 of that month.
            Data1 = DateSerial(Year(rrcd1.Fields("iddatestart").Value), Month(rrcd1.Fields("iddatestart").Value), 1)
            rrcd1.Close()

            sql = "Select "
            sql = sql & vbCrLf & " tasso "
            sql = sql & vbCrLf & " from "
            If F_UsaUic() Then
                sql = sql & vbCrLf & " CambiUIC  "
            Else
                sql = sql & vbCrLf & " CambiInfoEuro  "
            End If
            sql = sql & vbCrLf & " where "
            ' The code from StringaValuta is lower-cased and matched with LIKE against isoValuta.
            ' When no row matches, the box keeps 1,0000.
            sql = sql & vbCrLf & " isoValuta like '" & LCase(StringaValuta(F_ValutaReport(Id_Progetto))) & "'"

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " inizio = " & StringaData(Data1)
            rrcd1.Open(sql, cn, 1, 2)
            If rrcd1.EOF = True Then
            Else
                Tasso = rrcd1.Fields("Tasso").Value
                RateOfExchange.Text = FormatNumber(Tasso, 4)
            End If
            rrcd1.Close()

            C_Valuta = F_ValutaReport(Id_Progetto)
        End If

    End Sub


    ''' <summary>
    ''' Entering the box selects all its text, so a typed rate replaces the old one.
    ''' </summary>
    Private Sub RateOfExchange_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles RateOfExchange.Enter
        With RateOfExchange : .Select(0, Len(.Text)) : End With
    End Sub
    ''' <summary>
    ''' Enter or Tab commits the rate. A numeric value is confirmed through the S_Salvo prompt and
    ''' normalised by ControllaVirgola. It is then shown with four decimals and saved as TassoBudget
    ''' on the project's progettitermine row, which is created when missing.
    ''' </summary>
    Private Sub RateOfExchange_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles RateOfExchange.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(RateOfExchange.Text) = False Then GoTo esci
            On Error Resume Next
            ' Answering No leaves the text as typed and saves nothing.
            If MsgBox(S_Salvo(), vbQuestion + vbYesNo) = vbNo Then GoTo esci
            ImportoConVirgola = RateOfExchange.Text
            Call ControllaVirgola(ImportoConVirgola)
            RateOfExchange.Text = FormatNumber(ImportoConVirgola, 4)
            sql = "select * from progettitermine  "
            sql = sql & vbCrLf & "  where id = " & Id_Progetto

            ' From here an error jumps to esci, whose cleanup cancels a pending AddNew or edit
            ' before closing rrcd1.
            On Error GoTo esci
            rrcd1.Open(sql, cn, 1, 2)
            If rrcd1.EOF = True Then
                ' A new progettitermine row gets, besides the rate, the project id,
                ' idprogettoprincipale 0 and Rendiconto 30.
                rrcd1.AddNew()
                rrcd1.Fields("id").Value = Id_Progetto
                rrcd1.Fields("idprogettoprincipale").Value = 0
                rrcd1.Fields("Rendiconto").Value = 30
            End If
            ' The value is taken from the box after formatting, so the four-decimal figure is what
            ' gets saved.
            rrcd1.Fields("TassoBudget").Value = RateOfExchange.Text
            rrcd1.Update()

            rrcd1.Close()

        End If
esci:
        ' esci is reached on every path, including a refused prompt or non-numeric text, so rrcd1
        ' is closed only when it is actually open.
        If rrcd1.State = ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        ' The key is written back unchanged; Handled is set only for a zero character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Key code 123 (Keys.F12) resets every row to height 19, matching the row template set in
    ''' Ridimensiona. Other keys do nothing.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = 123 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If
    End Sub

    ''' <summary>
    ''' Splits the dotted code of each title row into up to five parts and stores them as t1–t5 on
    ''' its ContiTitoli entry. It then fills Dt1–DT5 with the names, cut to 100 characters, of the
    ''' staged title rows whose code equals each successive prefix.
    ''' </summary>
    Private Sub CaricaContiTitoli()
        Dim Stringa As String
        Dim Stringa2 As Integer

        Dim rs As New Recordset
        Dim rs1 As New Recordset

        Dim PrimaParte As String
        Dim SecondaParte As String
        Dim TerzaParte As String
        Dim QuartaParte As String
        Dim QuintaParte As String
        Dim SestaParte As String
        Dim SettimaParte As String
        Dim OttavaParte As String
        Dim NonaParte As String
        Dim DecimaParte As String

        PrimaParte = ""
        SecondaParte = ""
        TerzaParte = ""
        QuartaParte = ""
        QuintaParte = ""

        ' Title rows are those with Dettaglio present but not greater than the empty string, no
        ' IdTitolo yet, and a ContiTitoli entry for the same project whose BudgetItem equals their
        ' BItem.
        sql = "SELECT * FROM tempContiImportazione" & NomePc & "" & ""
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (idTitolo IS NULL OR IdTitolo=0)"
        sql = sql & vbCrLf & " AND  (NOT Dettaglio > '' and Not Dettaglio IS NULL)"
        sql = sql & vbCrLf & " AND EXISTS (SELECT BudgetItem FROM ContiTitoli "
        sql = sql & vbCrLf & "              WHERE BudgetItem=tempContiImportazione" & NomePc & ".BItem"
        sql = sql & vbCrLf & "              AND IdProgetto = tempContiImportazione" & NomePc & ".IdProgetto )"
        sql = sql & vbCrLf & " ORDER BY Bitem"

        rs.Open(sql, cn, 1, 2)
        Dim Funzione As Integer
        Dim Funzione1 As Integer
        Dim Funzione2 As Integer
        Dim Funzione3 As Integer
        Dim Funzione4 As Integer

        Do Until rs.EOF = True
            Funzione = 0
            Funzione1 = 0
            Funzione2 = 0
            Funzione3 = 0
            Funzione4 = 0

            PrimaParte = ""
            SecondaParte = ""
            TerzaParte = ""
            QuartaParte = ""
            QuintaParte = ""

            Stringa = rs.Fields("Bitem").Value
            ' One trailing dot is dropped first, so '3.2.1.' is split as '3.2.1'.
            If Stringa Like "*." Then Stringa = VB.Left(Stringa, Len(Stringa) - 1)
            Stringa2 = Len(Stringa)
            ' Funzione to Funzione4 hold the positions of the first five dots, each search
            ' starting after the previous dot. Each stays 0 once no further dot exists.
            Funzione = InStr(1, Stringa, ".")
            If Funzione > 0 Then Funzione1 = InStr(Funzione + 1, Stringa, ".")
            If Funzione1 > 0 Then Funzione2 = InStr(Funzione1 + 1, Stringa, ".")
            If Funzione2 > 0 Then Funzione3 = InStr(Funzione2 + 1, Stringa, ".")
            If Funzione3 > 0 Then Funzione4 = InStr(Funzione3 + 1, Stringa, ".")

            On Error GoTo ErrExec
            ' Example '3.2.1': dots at 2 and 4 give PrimaParte '3', SecondaParte '2' (between the
            ' dots) and TerzaParte '1' (after the last dot). QuartaParte and QuintaParte stay
            ' empty. A code with no dot goes whole into PrimaParte.
            Select Case Funzione
                Case 0
                    PrimaParte = Stringa
                Case Is > 0
                    PrimaParte = VB.Left(Stringa, Funzione - 1)

            End Select
            Select Case Funzione1
                Case 0
                    If Funzione > 0 Then SecondaParte = VB.Right(Stringa, Stringa2 - Funzione)

                Case Is > 0
                    If Funzione2 = 0 Then
                        SecondaParte = Mid(Stringa, Funzione + 1, Funzione1 - Funzione - 1)
                    Else
                        SecondaParte = Mid(Stringa, Funzione + 1, Funzione1 - Funzione - 1)
                    End If
            End Select
            Select Case Funzione2
                Case 0
                    If Funzione1 > 0 Then TerzaParte = VB.Right(Stringa, Stringa2 - Funzione1)
                Case Is > 0
                    If Funzione3 = 0 Then
                        TerzaParte = Mid(Stringa, Funzione1 + 1, Funzione2 - Funzione1 - 1)
                    Else
                        TerzaParte = Mid(Stringa, Funzione1 + 1, Funzione2 - Funzione1 - 1)
                    End If
            End Select
            Select Case Funzione3
                Case 0
                    If Funzione2 > 0 Then
                        QuartaParte = VB.Right(Stringa, Stringa2 - Funzione2)
                    End If

                Case Is > 0

                    If Funzione4 = 0 Then
                        QuartaParte = VB.Right(Stringa, Stringa2 - Funzione3)
                    Else
                        QuartaParte = Mid(Stringa, Funzione3 + 1, Funzione4 - Funzione3 - 1)
                        If Funzione3 > 0 Then
                            QuintaParte = VB.Right(Stringa, Stringa2 - Funzione4)
                        End If
                    End If
            End Select


            ' QuintaParte is cut to 10 characters before it is stored.
            If Len(QuintaParte) > 10 Then
                QuintaParte = VB.Left(QuintaParte, 10)
            End If

            ' IsDBNull on these String variables is never true, so t1 to t5 are written on every
            ' row, empty text included. The WHERE matches BudgetItem against the code with its
            ' trailing dot already removed.
            If Not IsDBNull(PrimaParte) Then

                sql = "Update Contititoli Set t1 = '" & Replace(PrimaParte, "'", "''") & "' where BudgetItem  ='" & Replace(Stringa, "'", "''") & "' and idProgetto =" & Id_Progetto
                cn.Execute(sql)
            End If

            If Not IsDBNull(SecondaParte) Then
                sql = "Update Contititoli Set t2 = '" & Replace(SecondaParte, "'", "''") & "' where BudgetItem  ='" & Replace(Stringa, "'", "''") & "' and idProgetto =" & Id_Progetto
                cn.Execute(sql)
            End If


            If Not IsDBNull(TerzaParte) Then

                sql = "Update Contititoli Set t3 = '" & Replace(TerzaParte, "'", "''") & "' where BudgetItem  ='" & Replace(Stringa, "'", "''") & "' and idProgetto =" & Id_Progetto
                cn.Execute(sql)
            End If

            If Not IsDBNull(QuartaParte) Then
                sql = "Update Contititoli Set t4 = '" & Replace(QuartaParte, "'", "''") & "' where BudgetItem  ='" & Replace(Stringa, "'", "''") & "' and idProgetto =" & Id_Progetto
                cn.Execute(sql)
            End If

            If Not IsDBNull(QuintaParte) Then
                sql = "Update Contititoli Set t5 = '" & Replace(QuintaParte, "'", "''") & "' where BudgetItem  ='" & Replace(Stringa, "'", "''") & "' and idProgetto =" & Id_Progetto
                cn.Execute(sql)
            End If

            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

        ' Dt1 takes the name of the title row whose BItem equals t1. DT2 uses t1.t2, DT3 uses
        ' t1.t2.t3 and so on, each update touching only this project's rows where such a title
        ' exists. With t1 '3' and t2 '2', DT2 looks up BItem '3.2'.
        sql = "Update Contititoli Set Dt1 = LEFT("
        sql = sql & vbCrLf & " (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem  =Contititoli.t1 ) , 100)"
        sql = sql & vbCrLf & " WHERE NOT (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem =Contititoli.t1 ) IS NULL"
        sql = sql & vbCrLf & " AND idProgetto =" & Id_Progetto
        cn.Execute(sql)

        sql = "Update Contititoli Set DT2 = LEFT("
        sql = sql & vbCrLf & " (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem=Contititoli.t1+'.'+Contititoli.T2 ), 100) "
        sql = sql & vbCrLf & " WHERE NOT (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem=Contititoli.t1+'.'+Contititoli.T2 ) IS NULL"
        sql = sql & vbCrLf & " AND idProgetto =" & Id_Progetto
        cn.Execute(sql)

        sql = "Update Contititoli Set DT3 = LEFT("
        sql = sql & vbCrLf & " (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem=Contititoli.t1+'.'+Contititoli.T2+'.'+Contititoli.T3 ), 100) "
        sql = sql & vbCrLf & " WHERE NOT (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem =Contititoli.t1+'.'+Contititoli.T2+'.'+Contititoli.T3 ) IS NULL"
        sql = sql & vbCrLf & " AND idProgetto =" & Id_Progetto
        cn.Execute(sql)

        sql = "Update Contititoli Set DT4 = LEFT("
        sql = sql & vbCrLf & " (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem=Contititoli.t1+'.'+Contititoli.T2+'.'+Contititoli.T3+'.'+Contititoli.T4 ), 100) "
        sql = sql & vbCrLf & " WHERE NOT (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem =Contititoli.t1+'.'+Contititoli.T2+'.'+Contititoli.T3+'.'+Contititoli.T4  ) IS NULL"
        sql = sql & vbCrLf & " AND idProgetto =" & Id_Progetto
        cn.Execute(sql)

        sql = "Update Contititoli Set DT5 = LEFT("
        sql = sql & vbCrLf & " (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem=Contititoli.t1+'.'+Contititoli.T2+'.'+Contititoli.T3+'.'+Contititoli.T4+'.'+ContiTitoli.T5 ), 100) "
        sql = sql & vbCrLf & " WHERE NOT (SELECT NOMEConto FROM tempContiImportazione" & NomePc & " where (NOT Dettaglio > '' and Not Dettaglio IS NULL) AND  BItem =Contititoli.t1+'.'+Contititoli.T2+'.'+Contititoli.T3+'.'+Contititoli.T4+'.'+ContiTitoli.T5  ) IS NULL"
        sql = sql & vbCrLf & " AND idProgetto =" & Id_Progetto
        cn.Execute(sql)

        Exit Sub
' Errors here, including in the slicing above, are skipped with Resume Next.
ErrExec:
        Resume Next

    End Sub

    ''' <summary>
    ''' Prepares the staging rows for the selected project. It stamps IdProgetto, registers missing
    ''' titles in ContiTitoli and derives account fields. It then looks up accounts, groups and
    ''' account types, assigns title ids, and registers titles as tipi_di_conto for the project's
    ''' financier. Later lookups read columns set by earlier statements, so the order matters.
    ''' </summary>
    Private Sub AggiornaValori()
        If IsNt(Id_Progetto) = True Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        On Error GoTo ErrExec
        ' This needs at least one grid row; with none, the error goes to ErrExec and the method
        ' carries on.
        DataGrid2.Rows(0).Selected = True
        C_rig = 0
        ' Every staging row is assigned the selected project, and the later subqueries join on
        ' this column.
        sql = "UPDATE tempContiImportazione" & NomePc & " Set " _
            & " IdProgetto = " & Id_Progetto
        cn.Execute(sql)

        On Error GoTo ErrExec
        ' Adds ContiTitoli entries for staged rows with empty Dettaglio whose Titolo has no entry
        ' yet for this project. The Titolo must not end in a dot, and another staged row must have
        ' the same Titolo followed by a dot. Titolo becomes BudgetItem and NomeConto becomes the
        ' title text, with one entry per distinct pair.
        sql = " INSERT INTO  contiTitoli ("
        sql = sql & vbCrLf & "  IdProgetto"
        sql = sql & vbCrLf & " , BudgetItem"
        sql = sql & vbCrLf & " , Titolo"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & Id_Progetto
        sql = sql & vbCrLf & " , Titolo"
        sql = sql & vbCrLf & " , NomeConto "
        sql = sql & vbCrLf & " FROM   "
        sql = sql & vbCrLf & " tempContiImportazione" & NomePc & "" & ""
        sql = sql & vbCrLf & " WHERE"
        sql = sql & vbCrLf & "  (NOT Dettaglio > '' and Not Dettaglio IS NULL)"
        sql = sql & vbCrLf & " And Not EXISTS "
        sql = sql & vbCrLf & "      (Select BudgetItem FROM ContiTitoli"
        sql = sql & vbCrLf & "       WHERE IdProgetto = " & Id_Progetto
        sql = sql & vbCrLf & "       And  BudgetItem = tempContiImportazione" & NomePc & ".Titolo)"
        sql = sql & vbCrLf & " And EXISTS "
        sql = sql & vbCrLf & "      (Select Titolo FROM tempContiImportazione" & NomePc & " T"
        sql = sql & vbCrLf & "       WHERE Titolo = tempContiImportazione" & NomePc & ".Titolo+'.' )"
        sql = sql & vbCrLf & " AND NOT Titolo like '%.'"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "  NomeConto "
        sql = sql & vbCrLf & " , Titolo"

        cn.Execute(sql)

        ' The updates below are joined into one batch and run with a single call, in this order.
        ' ContoReport is copied from BItem before IdChiave is copied from ContoReport. IdSede is
        ' set to 1 and then overwritten from Progetti, becoming NULL where no project row matches.
        sql = " UPDATE tempContiImportazione" & NomePc & " SET Dettaglio = Dettaglio"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET Category = Titolo"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET ContoReport = BItem"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET IdChiave = ContoReport"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET Category = Titolo"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET ContoReport = BItem"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET NomeConto = NomeConto"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET IdMastro = 4"

        ' Number takes Dettaglio, so title rows, whose Dettaglio is empty, are later left out by
        ' the number > '' filter in ImportaXlsNeiConti.
        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET Number = Dettaglio"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET Descrizione = NomeConto"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET IdSede = 1"


        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET IdSede = (SELECT IdSede From Progetti where Id = tempContiImportazione" & NomePc & ".IdProgetto)"

        ' These lookups write only where a match exists: idConto from Conti by project and BItem,
        ' and the old group from Conti by ContoReport. idgruppocoge comes from gruppicoge by PdC,
        ' idgruppi from that group, and IDTipoConto from tipi_di_conto for the project's financier
        ' and Titolo.
        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET idConto = "
        sql = sql & vbCrLf & "          (SELECT IdConto FROM Conti Where IdProgetto = tempContiImportazione" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "          and Contoreport=tempContiImportazione" & NomePc & ".BItem)"
        sql = sql & vbCrLf & "         where not (SELECT IdConto FROM Conti Where IdProgetto = tempContiImportazione" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "                      and Contoreport=tempContiImportazione" & NomePc & ".BItem) IS NULL"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET idgruppocogeold = "
        sql = sql & vbCrLf & "          (SELECT IdGruppoCoge FROM Conti Where IdProgetto = tempContiImportazione" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "          and Contoreport=tempContiImportazione" & NomePc & ".ContoReport)"
        sql = sql & vbCrLf & "          WHERE NOT (SELECT IdGruppoCoge FROM Conti Where IdProgetto = tempContiImportazione" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "                      and Contoreport=tempContiImportazione" & NomePc & ".ContoReport) IS NULL"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET idgruppocoge = "
        sql = sql & vbCrLf & "          (SELECT IdGruppo FROM gruppicoge Where BudgetItem = tempContiImportazione" & NomePc & ".PdC)"
        sql = sql & vbCrLf & "          where not (SELECT IdGruppo FROM gruppicoge Where BudgetItem = tempContiImportazione" & NomePc & ".PdC) IS NULL"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET idgruppi = "
        sql = sql & vbCrLf & "          (SELECT idgruppi FROM gruppicoge Where IdGruppo = tempContiImportazione" & NomePc & ".idgruppocoge)"
        sql = sql & vbCrLf & "          where not (SELECT idgruppi FROM gruppicoge Where IdGruppo = tempContiImportazione" & NomePc & ".idgruppocoge) IS NULL"

        sql = sql & vbCrLf & " UPDATE tempContiImportazione" & NomePc & " SET IDTipoConto = "
        sql = sql & vbCrLf & " (SELECT  IDTipoConto FROM tipi_di_conto Where IdFinanziatore = "
        sql = sql & vbCrLf & " (SELECT IdFinanziatore from Progetti where id =tempContiImportazione" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & " and BudgetItem =tempContiImportazione" & NomePc & ".Titolo)"
        sql = sql & vbCrLf & " WHERE NOT (SELECT  IDTipoConto FROM tipi_di_conto Where IdFinanziatore = "
        sql = sql & vbCrLf & " (SELECT IdFinanziatore from Progetti where id =tempContiImportazione" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & " and BudgetItem =tempContiImportazione" & NomePc & ".Titolo) IS NULL"
        cn.Execute(sql)

        ' TOLGO IL PUNTO SUPERFLUO DA TITOLI
        sql = "UPDATE tempContiImportazione" & NomePc & "  Set Category = left(Category, len(category)-1) where right(category,1) = '.'"
        ' Category '2.1.' becomes '2.1', the form compared with ContiTitoli.BudgetItem in the next
        ' lookup.
        cn.Execute(sql)

        ' IdTitolo is looked up by Category and project. The lookup is run again after
        ' CaricaContiTitoli and GiveIdTitolo, so rows whose title gets an id only there are filled
        ' as well.
        sql = " UPDATE tempContiImportazione" & NomePc & " SET IdTitolo = "
        sql = sql & vbCrLf & " (SELECT IdTitolo FROM ContiTitoli "
        sql = sql & vbCrLf & " Where BudgetItem = tempContiImportazione" & NomePc & ".Category "
        sql = sql & vbCrLf & " AND IdProgetto=tempContiImportazione" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & " where not (SELECT IdTitolo FROM ContiTitoli "
        sql = sql & vbCrLf & "Where BudgetItem = tempContiImportazione" & NomePc & ".Category "
        sql = sql & vbCrLf & "AND IdProgetto=tempContiImportazione" & NomePc & ".IdProgetto) IS NULL"
        cn.Execute(sql)

        CaricaContiTitoli()

        Call GiveIdTitolo()

        sql = " UPDATE tempContiImportazione" & NomePc & " SET IdTitolo = "
        sql = sql & vbCrLf & " (SELECT IdTitolo FROM ContiTitoli "
        sql = sql & vbCrLf & " Where BudgetItem = tempContiImportazione" & NomePc & ".Category "
        sql = sql & vbCrLf & " AND IdProgetto=tempContiImportazione" & NomePc & ".IdProgetto)"
        sql = sql & vbCrLf & " where not (SELECT IdTitolo FROM ContiTitoli "
        sql = sql & vbCrLf & "Where BudgetItem = tempContiImportazione" & NomePc & ".Category "
        sql = sql & vbCrLf & "AND IdProgetto=tempContiImportazione" & NomePc & ".IdProgetto) IS NULL"
        cn.Execute(sql)


        ' Each ContiTitoli entry of this project that has no tipi_di_conto row for the project's
        ' financier gets one. TipoConto comes from Titolo, BudgetItem and Category from
        ' BudgetItem, and IdMastro is 0.
        sql = " INSERT INTO tipi_di_conto"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " TipoConto"
        sql = sql & vbCrLf & " , BudgetItem"
        sql = sql & vbCrLf & " , Category"
        sql = sql & vbCrLf & " , IdFinanziatore"
        sql = sql & vbCrLf & " , IdMastro"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " Titolo"
        sql = sql & vbCrLf & " , BudgetItem"
        sql = sql & vbCrLf & " , BudgetItem"
        sql = sql & vbCrLf & " , (SELECT IdFinanziatore From Progetti where Id =ContiTitoli.idProgetto)"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " FROM ContiTitoli"
        sql = sql & vbCrLf & " where IdProgetto = " & Id_Progetto & ""
        sql = sql & vbCrLf & " AND NOT EXISTS (SELECT BudgetItem FROM tipi_di_conto"
        sql = sql & vbCrLf & " WHERE BudgetItem=ContiTitoli.BudgetItem"
        sql = sql & vbCrLf & " AND IdFinanziatore = (SELECT IdFinanziatore From Progetti where Id =" & Id_Progetto & "))"
        cn.Execute(sql)

        ' Any tipi_di_conto row in the whole table without an IdTipoConto gets Id_SedeGlobale ×
        ' 1000000 + IdAutonumber. Id_SedeGlobale 3 and IdAutonumber 42 give 3000042.
        sql = "update  tipi_di_conto set IdTipoConto =" & Id_SedeGlobale * 1000000 & " + IdAutonumber where idtipoconto is null OR IDTIPOCONTO =0"
        cn.Execute(sql)

        ' With the new ids in place, staging rows receive IdTipoConto by Titolo and financier,
        ' covering titles that had no type before the insert above.
        sql = " UPDATE tempContiImportazione" & NomePc & " SET IdTipoConto = "
        sql = sql & vbCrLf & " (SELECT IdTipoConto FROM tipi_di_conto "
        sql = sql & vbCrLf & " Where BudgetItem = tempContiImportazione" & NomePc & ".Titolo "
        sql = sql & vbCrLf & " AND IdFinanziatore= (SELECT IdFinanziatore From Progetti where Id =tempContiImportazione" & NomePc & ".IdProgetto))"

        sql = sql & vbCrLf & " WHERE NOT (SELECT IdTipoConto FROM tipi_di_conto "
        sql = sql & vbCrLf & " Where BudgetItem = tempContiImportazione" & NomePc & ".Titolo "
        sql = sql & vbCrLf & " AND IdFinanziatore= (SELECT IdFinanziatore From Progetti where Id =tempContiImportazione" & NomePc & ".IdProgetto)) IS NULL"
        cn.Execute(sql)


        C_rig = 0
        Exit Sub
ErrExec:
        ' On error the failing SQL goes to SalvaInTxtComando and execution resumes, so one failed
        ' step does not stop the rest.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' Sets captions by Id_LinguaClient for EN, ES, PO and FR; any other value gets the Italian
    ''' captions of the Case Else branch.
    ''' </summary>
    Private Sub TraduciFormImportaBudgetDaXls()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "B. Lines"
                Command2.Text = "Budget"
                Label1.Text = "C/Account"
                Label21.Text = "Import Budget from Excel file"
                Label22.Text = "Project"
                Label3.Text = "XLS files"
                Label4.Text = "Exch. Rate"

            Case "ES"
                Command1.Text = "B. Líneas"
                Command2.Text = "Presupuesto"
                Label1.Text = "C/Cuenta"
                Label21.Text = "Importación Presupuesto de Excel"
                Label22.Text = "Proyecto"
                Label3.Text = "Archivos XLS"
                Label4.Text = "Tasa cambio"

            Case "PO"
                Command1.Text = "B. Linhas"
                Command2.Text = "Orçamento"
                Label1.Text = "C/Quenta"
                Label21.Text = "Importação Orçamento de Excel"
                Label22.Text = "Projeto"
                Label3.Text = "Arquivos XLS"
                Label4.Text = "Taxa de câmbio"

            Case "FR"
                Command1.Text = "B. Lignes"
                Command2.Text = "Budget"
                Label1.Text = "C/Conte"
                Label21.Text = "Importer budget du fichier Excel"
                Label22.Text = "Projet"
                Label3.Text = "Fichiers XLS"
                Label4.Text = "Taux de change"

            Case Else
                Command1.Text = "B. Lines"
                Command2.Text = "Budget"
                Label1.Text = "C/Partita"
                Label21.Text = "Importa Budget da file Excel"
                Label22.Text = "Progetto"
                Label3.Text = "File XLS"
                Label4.Text = "Tasso di cambio"
        End Select
    End Sub

End Class
