' A Windows Forms start screen for budget work, where the user picks a project in the DcProg1
' combo box and the choice is kept in the shared Id_Progetto. Other events read that value:
' leaving the combo refreshes the budget table name, ComBudget13 recomputes per-account budget
' totals and opens the report form, ComBudget9 opens the covers form, and ComBudget35 clears the
' selection and closes. Setup runs only on the first activation, while Ripeti is True.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class Avvio_budget
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Activation fires every time the form returns to the front, so the Ripeti check limits
    ''' loading to one time. With On Error Resume Next, a failing step is skipped without stopping
    ''' the handler.
    ''' </summary>
    Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        On Error Resume Next
        DataFat = True

        If Ripeti Then
            Id_origine = 0
            ' When AB_Disabilita is set, the form shows a message and closes before any data is
            ' loaded.
            If AB_Disabilita Then
                MsgBox(S_NonAutorizzato)
                Close()
                Exit Sub
            End If
            CaricaProgettiL()

            DcProg1.Text = ""
            ' The combo shows a title only when a project is already chosen. Otherwise it stays
            ' blank.
            If IsNt(Id_Progetto) = False Then
                DcProg1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

            End If

            ' The export query lists every project, closed ones included. The left joins keep
            ' projects that have no balance area. A project with several areas gives one row per
            ' area. Because the GROUP BY repeats every selected column, it only removes duplicate
            ' rows.
            StringaExportDataGrid1 = "SELECT "
            StringaExportDataGrid1 += " ID "
            StringaExportDataGrid1 += ", TitoloBreve"
            StringaExportDataGrid1 += ", Città"

            StringaExportDataGrid1 += ", iddatestart"
            StringaExportDataGrid1 += ", iddateend "
            StringaExportDataGrid1 += ", IdDateProroga"

            StringaExportDataGrid1 += ", Cast(( Chiuso  ) as Bit) as Chiuso"
            StringaExportDataGrid1 += ", ABP.IdAreaBil"
            StringaExportDataGrid1 += ", AB.Descrizione   "
            StringaExportDataGrid1 += " From "
            StringaExportDataGrid1 += " progetti "
            StringaExportDataGrid1 += " left join AreaBilProgetti ABP on ABP.idprogetto=progetti.id "

            StringaExportDataGrid1 += " Left Join AreeBilanci AB on AB.IdAreaBil = ABP.IdAreaBil"

            StringaExportDataGrid1 += " Left Join ElencoSedi ES on Es.IdSede = progetti.IdSede"

            StringaExportDataGrid1 += " GROUP BY "
            StringaExportDataGrid1 += " ID "
            StringaExportDataGrid1 += ", TitoloBreve"
            StringaExportDataGrid1 += ", Città"


            StringaExportDataGrid1 += ", iddatestart"
            StringaExportDataGrid1 += ", iddateend "
            StringaExportDataGrid1 += ", IdDateProroga"

            StringaExportDataGrid1 += ",  Chiuso "
            StringaExportDataGrid1 += ", ABP.IdAreaBil"
            StringaExportDataGrid1 += ", AB.Descrizione   "
            StringaExportDataGrid1 += " ORDER BY TitoloBreve"


            ' Setting Ripeti to False after resizing means coming back from a hidden form does not
            ' reload the list.
            Ridimensiona()
            Ripeti = False

        End If
    End Sub

    Private Sub ComBudget35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget35.Click
        ' The shared project and site ids are cleared, so closing leaves no selection behind.
        Id_Progetto = 0
        F_sede = 0
        Close()
    End Sub
	
	Private Sub CaricaProgettiL()
		' Only open projects are listed, meaning those where chiuso is 0 or null.
		sql = "Select id,titolobreve from progetti " & " where " & "(chiuso=0 or chiuso is null ) order by titolobreve"
        On Error Resume Next
        CaricaCB(DcProg1, sql, "titolobreve", "ID")
	End Sub
	
	Private Sub Nomebudget()
		If IsNt(Id_Progetto) = False Then
			' Nome_tabella is updated here as well as both text boxes, so later code uses this
			' project's budget table.
			Nome_tabella = F_TabBudget(Id_Progetto)
			Testo50.Text = Nome_tabella
            Testo46.Text = Nome_tabella
        End If
    End Sub

    Private Sub ComBudget13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget13.Click
        Dim NomeTabella As String
        If IsNt(Id_Progetto) Then
            DcProg1.Focus()
            Exit Sub
        End If
        ' The four rounding updates run before the budget check. They touch only this project's
        ' transactions dated after Id_DataBilancio.
        CreaQueryBilanci()
        cn.Execute("update partitadoppia Set Eurodepositi = Round(Eurodepositi, 2) where idProgettoRendiconto = " & Id_Progetto & " and datatransazione > " & StringaData(Id_DataBilancio))
        cn.Execute("update partitadoppia Set EuroPrelievi = Round(EuroPrelievi, 2) where idProgettoRendiconto = " & Id_Progetto & " and datatransazione > " & StringaData(Id_DataBilancio))
        cn.Execute("update partitadoppia Set Importodepositi = Round(Importodepositi, 2) where idProgettoRendiconto = " & Id_Progetto & " and datatransazione > " & StringaData(Id_DataBilancio))
        cn.Execute("update partitadoppia Set ImportoPrelievi = Round(ImportoPrelievi, 2) where idProgettoRendiconto = " & Id_Progetto & " and datatransazione > " & StringaData(Id_DataBilancio))

        ' The busy cursor is reset on both the no-budget exit and the success path.
        Me.Cursor = Cursors.AppStarting
        If VerificaBudget(Id_Progetto) = False Then
            MsgBox(S_NoBudget)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Id_Valuta = F_ValutaReport(Id_Progetto)
        NomeTabellaBudget = F_TabBudget(Id_Progetto)
        NomeTabella = ""
        NomeTabella = Nome_TabellaBudgetRaggr(Id_Progetto)

        ' A grouped budget table, when one exists, takes precedence over the project's own budget
        ' table.
        If IsNt(NomeTabella) = False Then
            NomeTabellaBudget = NomeTabella
        End If
        Nome_tabella = NomeTabellaBudget
        ' From here on, any error shows a message and execution resumes at the next statement, so
        ' a failed update still leads to the report form.
        On Error GoTo Errrr
        sql = "Update conti set FirstBudget = (select "
        ' Report currency ids above 1001 sum BudgetProposal, and all other ids sum BudgetApproved.
        If F_ValutaReport(Id_Progetto) > 1001 Then
            sql += vbCrLf & " sum(BudgetProposal) "
        Else
            sql += vbCrLf & " sum(BudgetApproved) "
        End If

        ' This is a correlated subquery. Accounts with no rows in the budget table receive NULL
        ' rather than zero.
        sql += vbCrLf & " from " & Nome_tabella & " where idconto = conti.idconto ) "
        sql += vbCrLf & " where idprogetto = " & Id_Progetto

        cn.Execute(sql)


        sql = "Update conti set Revisions = (select  "

        ' A NULL in any revision column makes that row's total NULL, and SUM then skips the row.
        sql += vbCrLf & " sum(Revision1+Revision2+Revision3+Revision4+Revision5) as Rev "
        sql += vbCrLf & " from " & Nome_tabella & " where idconto = conti.idconto ) "
        sql += vbCrLf & " where idprogetto = " & Id_Progetto

        ' The extra condition is appended only to the Revisions update, not to the FirstBudget
        ' one.
        If IsNt(Stringa_UnioneC) = False Then sql += Stringa_UnioneC
        cn.Execute(sql)
        LoadForm("Gestione_BudgetReportAndSAL", True)
        ' The form is hidden rather than closed, so it keeps its state. Since Ripeti stays False,
        ' reactivating it skips the reload.
        Me.Hide()
        Me.Cursor = Cursors.Default
        Exit Sub
Errrr:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' This opens the covers form and hides this one, which stays loaded.
    ''' </summary>
    Private Sub ComBudget9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget9.Click
        LoadForm("StampaCovers", True)
        Me.Hide()
    End Sub

    Private Sub DcProg1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DcProg1.KeyUp

        ' F8 without Shift filters open projects by the typed text. The base query has no where,
        ' so the Else branch adds one and jumps past the " and ".
        If e.KeyCode = System.Windows.Forms.Keys.F8 And e.Shift = False Then
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql &= vbCrLf & " where "
                GoTo asd
            End If
            sql &= vbCrLf & " and "
asd:
            sql &= vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProg1.Text) & "%' "
            sql &= vbCrLf & "   and (chiuso=0 or chiuso is null ) "
            sql &= vbCrLf & "   order by titolobreve"

            CaricaCB(DcProg1, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' After reloading, the typed text is replaced by the current project's title and
            ' selected, so typing over it starts a new search.
            DcProg1.Text = CaricaValore("Progetti", "titolobreve", "id", Id_Progetto)
            DcProg1.Select(0, Len(DcProg1.Text))
        End If
        ' F9 lists all projects, closed ones included, with no filter.
        If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = False Then

            sql = "Select id,titolobreve from progetti"
            sql &= vbCrLf & "    order by titolobreve"
            CaricaCB(DcProg1, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProg1.Text = CaricaValore("Progetti", "titolobreve", "id", Id_Progetto)
            DcProg1.Select(0, Len(DcProg1.Text))
        End If


    End Sub

    Private Sub DcProg1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProg1.SelectionChangeCommitted
        Dim com As ComboBox
        com = DcProg1
        ' Only a committed choice changes Id_Progetto. An empty selection leaves it unchanged.
        If com.SelectedValue Is Nothing Then Exit Sub
        Id_Progetto = com.SelectedValue
        com.Text = com.GetItemText(com.SelectedItem)
        ComBudget1.Focus()

    End Sub

    Private Sub DcProg1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProg1.Enter
        ' A null project id becomes 0 before the title lookup.
        If IsNt(Id_Progetto) Then Id_Progetto = 0
        DcProg1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        DcProg1.Select(0, Len(DcProg1.Text))
    End Sub

    Private Sub DcProg1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProg1.KeyPress
        ' Enter (13) or Tab (9) moves to ComBudget1 only when a project has been chosen.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(Id_Progetto) Then
            Else
                ComBudget1.Focus()

            End If
        End If
    End Sub

    Private Sub DcProg1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProg1.Leave
        ' With a project chosen, leaving the combo refreshes the budget table name before moving
        ' focus on.
        If IsNt(Id_Progetto) Then
        Else
            Nomebudget()
            ComBudget1.Focus()
        End If
    End Sub
End Class
