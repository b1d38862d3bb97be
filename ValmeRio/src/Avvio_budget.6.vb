' Builds a per-machine revision work table from a budget table, filling each account's revised
' budgets as a chain of approved amounts plus revisions. It also handles tab changes and a
' language picker that retranslates the form. Popola_revisione drops and recreates TmpRevision
' plus NomePc, then copies rows from Nome_tabella through the shared recordsets rrcd0 (source) and
' rrcd1 (target) while it advances ProgressBar1. Seleziona_rev checks that DateReport holds enough
' Revision dates for N_revisione. All of these share the module-level cn, sql, TblInput,
' TblOutput, Id_Progetto and Close_rrcd.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Avvio_budget
	Inherits System.Windows.Forms.Form
	Private Sub Popola_revisione()
		TblInput = Nome_tabella
		Dim Tabella As New ADODB.Recordset
		' When VerificaBudgetNome rejects the table name, the user sees S_NoBudget and the jump to
		' L1 ends the method, so no temp table is built.
		If VerificaBudgetNome(Nome_tabella) = True Then
		Else
			MsgBox(S_NoBudget)
			Close_rrcd()
			GoTo L1
		End If
        'Delete temp
        On Error Resume Next
        ' The drop comes first so each run starts from a fresh schema, and On Error Resume Next
        ' lets it continue when the table does not exist yet. Adding NomePc to the name gives each
        ' machine its own table.
        sql = "drop TABLE [TmpRevision" & NomePc & "]"
        cn.Execute(sql)
        ' Every money column defaults to 0 and XRate to 1. The loop below never sets XRate, the
        ' Expenses, euroexpenses or Budget_x_y columns, PContribution or O_Contribution, so those
        ' keep these defaults.
        sql = "CREATE TABLE [TmpRevision" & NomePc & "] ("
        sql = sql & vbCrLf & " [ID] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [IDValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [TipoConto] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [IdTipoConto] int NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [XRate] money NOT NULL default 1,"
        'Spese
        sql = sql & vbCrLf & " [Expenses_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_6] money NOT NULL default 0,"
        'Expenses Euro
        sql = sql & vbCrLf & " [euroexpenses_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_6] money NOT NULL default 0,"
        'Budget valuta locale
        sql = sql & vbCrLf & " [Budget_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetApproved] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetProposal] money NOT NULL default 0,"
        'Revisioni
        sql = sql & vbCrLf & " [Revision1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision5] money NOT NULL default 0,"

        sql = sql & vbCrLf & " [BudgetRevised1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised5] money NOT NULL default 0,"

        sql = sql & vbCrLf & " [PContribution] bit Not Null default 0,"
        sql = sql & vbCrLf & " [O_Contribution] bit Not Null default 0,"
        sql = sql & vbCrLf & " [QuotaTerzi] decimal(9, 2) not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaOng] decimal(9, 2) not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaAltri] decimal(9, 2) not NULL default 0"
        sql = sql & vbCrLf & " )"

        ' The delete clears old rows in case the table survived because the drop or create failed.
        EseguiSqlComm(sql)
		EseguiSqlComm("Delete  from TmpRevision" & NomePc)
		' Accounts whose ContoReport ends in .0 or .00 are left out: for example "3.0" and "3.00"
		' are skipped while "3.1" is copied.
		TblInput = "Select * from " & Nome_tabella & " where  contoreport not like '%.0' and   contoreport not like '%.00'"
		TblOutput = "Select * from TmpRevision" & NomePc
		' Keyset cursors are used so RecordCount is filled in after MoveLast below.
		rrcd1.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' The steps below count up to 10000.
		ProgressBar1.Maximum = 10000
		ProgressBar1.Visible = True
		rrcd0.MoveLast()
		Passo_attuale = 0
		' Passi changes from a row count into the step per row on a 0 to 10000 scale. With 200
		' rows, 10000 / 200 = 50 per row. With one row the bar starts at 50 and Passi stays 1.
		Passi = rrcd0.RecordCount
		If Passi = 1 Then
			ProgressBar1.Value = 50
		Else
			ProgressBar1.Value = 10000 / Passi
			Passi = 10000 / Passi
		End If
		' The cursor moves back to the first row after MoveLast was needed only for the count.
		rrcd0.MoveFirst()
		
		
		Do While Not rrcd0.EOF
			rrcd1.AddNew()

            ' Identity and account fields are copied one to one, and ContoReport is trimmed of
            ' surrounding spaces.
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value
            rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("IDTipoConto").Value = rrcd0.Fields("IDTipoConto").Value
            rrcd1.Fields("ContoReport").Value = Trim(rrcd0.Fields("ContoReport").Value)
            ' Each non-numeric value, such as Null, in the source's revision and revised columns
            ' is replaced by 0 in rrcd0, so the additions below work on numbers.
            If IsNumeric(rrcd0.Fields("BudgetRevised1").Value) = False Then rrcd0.Fields("BudgetRevised1").Value = 0
            If IsNumeric(rrcd0.Fields("Revision1").Value) = False Then rrcd0.Fields("Revision1").Value = 0
            If IsNumeric(rrcd0.Fields("BudgetRevised2").Value) = False Then rrcd0.Fields("BudgetRevised2").Value = 0
            If IsNumeric(rrcd0.Fields("Revision2").Value) = False Then rrcd0.Fields("Revision2").Value = 0
            If IsNumeric(rrcd0.Fields("BudgetRevised3").Value) = False Then rrcd0.Fields("BudgetRevised3").Value = 0
            If IsNumeric(rrcd0.Fields("Revision3").Value) = False Then rrcd0.Fields("Revision3").Value = 0
            If IsNumeric(rrcd0.Fields("BudgetRevised4").Value) = False Then rrcd0.Fields("BudgetRevised4").Value = 0
            If IsNumeric(rrcd0.Fields("Revision4").Value) = False Then rrcd0.Fields("Revision4").Value = 0
            If IsNumeric(rrcd0.Fields("BudgetRevised5").Value) = False Then rrcd0.Fields("BudgetRevised5").Value = 0
            If IsNumeric(rrcd0.Fields("Revision5").Value) = False Then rrcd0.Fields("Revision5").Value = 0
            rrcd1.Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
            rrcd1.Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
            rrcd1.Fields("QuotaAltri").Value = rrcd0.Fields("QuotaAltri").Value
			'approvato
			If rrcd0.Fields("IdValuta").Value = 1001 Then
				rrcd1.Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value
                rrcd1.Fields("BudgetRevised1").Value = rrcd0.Fields("BudgetApproved").Value + rrcd0.Fields("Revision1").Value
			Else
				rrcd1.Fields("BudgetApproved").Value = rrcd0.Fields("BudgetProposal").Value
                rrcd1.Fields("BudgetRevised1").Value = rrcd0.Fields("BudgetProposal").Value + rrcd0.Fields("Revision1").Value
			End If
            rrcd1.Fields("Revision1").Value = rrcd0.Fields("Revision1").Value
			rrcd1.Fields("Revision2").Value = rrcd0.Fields("Revision2").Value
			rrcd1.Fields("Revision3").Value = rrcd0.Fields("Revision3").Value
			rrcd1.Fields("Revision4").Value = rrcd0.Fields("Revision4").Value
			rrcd1.Fields("Revision5").Value = rrcd0.Fields("Revision5").Value


            ' These fields are zeroed first so any revision level above the project's maximum
            ' stays 0.
            rrcd1.Fields("BudgetRevised2").Value = 0
            rrcd1.Fields("BudgetRevised3").Value = 0
            rrcd1.Fields("BudgetRevised4").Value = 0
            rrcd1.Fields("BudgetRevised5").Value = 0

			' Each further level adds the next revision to the source row's previous BudgetRevised
			' value, not to the value just written to rrcd1. If F_maxRevisione returns 3, levels 2
			' and 3 are filled and 4 and 5 stay 0. F_maxRevisione is called again for each check
			' on every row.
			If F_maxRevisione(Id_Progetto) > 1 Then
				rrcd1.Fields("BudgetRevised2").Value = rrcd0.Fields("BudgetRevised1").Value + rrcd0.Fields("Revision2").Value
			End If
			If F_maxRevisione(Id_Progetto) > 2 Then
				rrcd1.Fields("BudgetRevised3").Value = rrcd0.Fields("BudgetRevised2").Value + rrcd0.Fields("Revision3").Value
			End If
			If F_maxRevisione(Id_Progetto) > 3 Then
				rrcd1.Fields("BudgetRevised4").Value = rrcd0.Fields("BudgetRevised3").Value + rrcd0.Fields("Revision4").Value
			End If
			If F_maxRevisione(Id_Progetto) > 4 Then
				rrcd1.Fields("BudgetRevised5").Value = rrcd0.Fields("BudgetRevised4").Value + rrcd0.Fields("Revision5").Value
			End If

			' Update stores the new row in the temp table before the cursor moves on.
			rrcd1.Update()


			
			rrcd1.Update()

			' Passi equals 1 both for a single row and when there are exactly 10000 rows. In that
			' case the bar jumps straight to 10000.
			If Passi = 1 Then
				ProgressBar1.Value = 10000
			Else
				' The running total is capped so the bar never goes above its Maximum. With 300
				' rows the step is about 33, and rounding could push the total past 10000.
				Passo_attuale = Passo_attuale + Passi
				' Once the running total passes 10000 it is held at 10000.
				If Passo_attuale > 10000 Then
					Passo_attuale = 10000
				End If
				If Passo_attuale > 10000 Then
					Passo_attuale = 10000
				End If
				ProgressBar1.Value = Passo_attuale
			End If
			' Moving on reads the next source row, and the loop ends at EOF.
			rrcd0.MoveNext()
		Loop 
		ProgressBar1.Visible = False
L1: 
		' Both the normal path and the early exit reach L1, so the shared recordsets are closed
		' here on every path that gets this far.
		Close_rrcd()
		Exit Sub
tratta: 
        ' Shows the error text and then resumes at L1 so the recordsets still get closed.
        MsgBox(Err.Description)
        Resume L1
	End Sub
	''' <summary>
	''' Returns True only when Id_Progetto is set and DateReport has at least N_revisione rows of
	''' kind 'Revision' for the project. Otherwise it returns False, with a message only when there
	''' are too few rows.
	''' </summary>
	Private Function Seleziona_rev() As Boolean
		Seleziona_rev = False
		If IsNothing.IsNt(Id_Progetto) Then Exit Function
		TblOutput = "SELECT *"
		TblOutput = TblOutput & "  FROM DateReport where DateReport.id = "
		TblOutput = TblOutput & Id_Progetto
		TblOutput = TblOutput & " and DateReport.KindOfReport = "
		TblOutput = TblOutput & "'Revision'"
		' Ordering by IdData makes the nth row the nth revision date.
		TblOutput = TblOutput & "  ORDER BY DateReport.ID, DateReport.KindOfReport, DateReport.IdData"
        Dim rs As New ADODB.Recordset
        rs.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rs.EOF Then
			rs.Close()
			Exit Function
		End If
		rs.MoveLast()
		' For example, N_revisione 3 with only 2 revision rows shows S_WrongDate and returns
		' False.
		If rs.RecordCount < N_revisione Then
			MsgBox(S_WrongDate)
			rs.Close()
			Exit Function
		End If
		rs.MoveFirst()
		' The cursor steps forward N_revisione minus 1 times to reach that revision's row.
		If N_revisione = 2 Then rs.MoveNext()
		If N_revisione = 3 Then
			rs.MoveNext()
			rs.MoveNext()
		End If
		If N_revisione = 4 Then
			rs.MoveNext()
			rs.MoveNext()
			rs.MoveNext()
		End If
		If N_revisione = 5 Then
			rs.MoveNext()
			rs.MoveNext()
			rs.MoveNext()
			rs.MoveNext()
		End If

        rs.Close()
        Seleziona_rev = True
        Close_rrcd()

    End Function
    Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged
		Dim Indice As Integer
		Indice = SSTab1.SelectedIndex
		' On every tab change the project's short title is loaded from progetti into DcProg1 when
		' a project is selected.
		If IsNothing.IsNt(Id_Progetto) = False Then DcProg1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
		Indice = SSTab1.SelectedIndex
		' Only tabs 3 and 4 trigger RidimensionaDateErrate.
		If Indice = 3 Then
			RidimensionaDateErrate()
		End If
		If Indice = 4 Then
			RidimensionaDateErrate()
		End If
	End Sub
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged

        ' An empty choice is ignored, so the picker stays visible and the form is not
        ' retranslated.
        If ComboLingua.Text = "" Then Exit Sub
        ComboLingua.Visible = False
		TraduciFormAvvio_budget()
    End Sub
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter

        On Error Resume Next
        With ComboLingua
            ' The list is cleared before it is filled, so entering the box repeatedly does not
            ' duplicate the language codes.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ' The current language comes from F_Lingua(""). All of it is selected so typing replaces
        ' it.
        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .Select(0, Len(.Text))
        End With

    End Sub
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) confirms the typed language the same way a list selection does.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text = "" Then Exit Sub
            ComboLingua.Visible = False
            TraduciFormAvvio_budget()
        End If
        ' KeyAscii is not changed, so the same character is handed back. The key is marked handled
        ' only when KeyAscii is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
