' Edits one budget revision (1 to 5) of the current project in a temporary table whose name ends
' in NomePc, then writes the revision back to the budget tables. On load, Leggi_Scadenze picks the
' revision dates, Ridimensiona shows the temp rows in a read-only grid with the columns chosen by
' N_revisione, and Calcola_totali fills the total boxes. A double-click copies a grid row into the
' edit boxes, and Enter or Tab in BudgetRev stores that row through Salvataggio and redraws the
' grid. Command1 asks for confirmation and runs SaveRecords, which copies the temp rows into the
' budget table and Conti. It then rebuilds the temp table with Carica_Budget and recomputes
' exchange rates and BudgetEuro in SQL.
Imports ADODB
Friend Class Revisione_budget
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Date text used as the header of grid columns 5 and 6, the current variation and revised
    ''' budget. Leggi_Scadenze fills it before Ridimensiona builds the grid.
    ''' </summary>
    Dim Data_due As String
	''' <summary>
	''' Date text used as the header of grid column 4, the previous budget. It stays empty until
	''' Leggi_Scadenze finds enough revision dates.
	''' </summary>
	Dim Data_uno As String
	''' <summary>
	''' Grid query chosen by N_revisione in Ridimensiona. Every variant returns seven columns in the
	''' same order, so the fixed column indexes used afterwards line up.
	''' </summary>
	Dim Stringa_sql As String
	''' <summary>
	''' Reassigned from cs.CreateCommand on each Ridimensiona call and disposed once the grid table
	''' is loaded.
	''' </summary>
	Dim Command As New System.Data.SqlClient.SqlCommand
	''' <summary>
	''' Keeps the text of the last grid query run by Ridimensiona.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' First visible grid row, captured on double-click. Ridimensiona scrolls back to it after each
	''' reload.
	''' </summary>
	Dim PosStart1 As Double
	''' <summary>
	''' Index of the double-clicked row. Ridimensiona selects it again so the user keeps their place
	''' after a save.
	''' </summary>
	Dim PosDgv1 As Double
	''' <summary>
	''' Id of the tmprevision row being edited. Visualizza sets it from the grid's id cell, and
	''' Salvataggio writes to that row and then sets it back to 0.
	''' </summary>
	Dim C_rig As Double
	Dim pos As Double
	''' <summary>
	''' Current progress bar position. Each processed record advances it by Passi, and it is capped
	''' at 100 in SaveRecords.
	''' </summary>
	Dim Passo_attuale As Double
	''' <summary>
	''' Holds the record count first, then the percent step per record. With 8 records it becomes
	''' 100 / 8 = 12.5.
	''' </summary>
	Dim Passi As Double
	''' <summary>
	''' Report currency id of the project. It is set only when Leggi_Scadenze finds enough revision
	''' dates.
	''' </summary>
	Dim C_Valuta As Double
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")


    ''' <summary>
    ''' Saves the whole revision. The sign of the revision total in s_revisione decides which
    ''' question is asked. A positive total asks about an increase and a negative one about a
    ''' decrease; a zero or empty total asks nothing. Answering No returns before anything is
    ''' written.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = Cursors.AppStarting
        If Not IsNt(s_revisione.Text) Then
            If CDbl(s_revisione.Text) + 0 > 0 Then

                ' The five language texts are assigned just before the dialog that shows S_Ask.
                ITA = "La revisione è onerosa, Confermi?"
                ENG = "Amendment is increasing Gross amount of Budget, do You confirm?"
                ESP = "Enmienda está aumentando Importe bruto de Presupuesto, Confirma usted?"
                POR = "A alteração é o aumento da quantidade bruta de Orçamento, o senhor confirma?"
                FRA = "Amendement augmenter Montant brut du Budget, confirmez-vous?"
                If MsgBox(S_Ask, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            ElseIf CDbl(s_revisione.Text) + 0 < 0 Then

                ITA = "Accetti una riduzione del budget?"
                ENG = "Amendment is decreasing Gross amount of Budget, do You confirm?"
                ESP = "Enmienda está disminuyendo Importe bruto de Presupuesto, Confirma usted?"
                POR = "Alteração está diminuindo O valor bruto de Orçamento, o senhor confirma?"
                FRA = "Amendement diminue montant brut du Budget, confirmez-vous?"
                If MsgBox(S_Ask, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
        End If

        ' SaveRecords writes the temp rows into the budget table and Conti and then empties the
        ' temp table. That is why Carica_Budget follows at once, rebuilding the temp table from
        ' the saved budget.
        SaveRecords()
        Me.Cursor = Cursors.Default
        Carica_Budget()

        ' Sets the project's TassoBudget to the CambiInfoEuro rate of the report currency that
        ' starts on the latest Inizio not after the project's IdDateStart. For example, if the
        ' currency has rates starting on two days, one before and one after the project start, the
        ' earlier rate is chosen.
        sql = "Update progettitermine Set TassoBudget = ( Select Tasso From CambiInfoEuro  CI"
        sql += vbCrLf & "                            WHERE IsoValuta = (SELECT Descrizione from Valute V "
        sql += vbCrLf & "                            Where id = (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) "
        sql += vbCrLf & "                            And   Inizio =  "
        sql += vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "       (SELECT Max(inizio) FROM CambiInfoEuro as CI1 Where  Inizio  <=  (SELECT IdDateStart FROM Progetti Where  Progetti.Id=progettitermine.Id) AND CI1.IsoValuta = CI.IsoValuta )"
        sql += vbCrLf & "   ) )"
        ' The update only touches the current project, only when its report currency id is not
        ' 1001, and only when the stored rate is null or at most 1. A rate above 1 that is already
        ' set is kept.
        sql += vbCrLf & " WHERE Not (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id)  = 1001 "
        sql += vbCrLf & " AND  (TassoBudget<=1 OR TassoBudget IS NULL)"
        sql += vbCrLf & " And id = " & Id_Progetto
        cn.Execute(sql)

        ' Projects whose report currency id is 1001 get a rate of exactly 1.
        sql += vbCrLf & "Update progettitermine Set TassoBudget = 1"
        sql += vbCrLf & "WHERE(SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) = 1001"
        cn.Execute(sql)

        ' Nulls in FirstBudget and Revisions are zeroed first because the SQL sum FirstBudget +
        ' Revisions is NULL when either part is NULL. These Conti statements have no project
        ' filter, so they recompute every Conti row.
        sql = " Update Conti  set FirstBudget = 0 WHERE FirstBudget IS NULL"
        cn.Execute(sql)
        sql = " Update Conti  set Revisions = 0 WHERE Revisions IS NULL"
        cn.Execute(sql)


        ' When the project's report currency id is 1001, BudgetEuro is just the plain sum of
        ' FirstBudget and Revisions.
        sql = " Update Conti  set BudgetEuro = (conti.FirstBudget + conti.Revisions) "
        sql += vbCrLf & " where (SELECT IdValutaReport From progetti  where ID = Conti.IdProgetto) = 1001"
        cn.Execute(sql)


        ' For other currencies the sum is divided by the project's TassoBudget, so 1000 + 200 at a
        ' rate of 1.2 gives 1000. Rows with a null or zero rate are excluded, which avoids
        ' dividing by zero, and those rows keep their previous BudgetEuro.
        sql = " Update Conti  set BudgetEuro = (FirstBudget+Revisions) / (SELECT TassoBudget from progettitermine  where id=Conti.IdProgetto)"
        sql += vbCrLf & " where not (SELECT TassoBudget From progettitermine where ID = Conti.IdProgetto) IS NULL"
        sql += vbCrLf & " AND not (SELECT TassoBudget From progettitermine where ID = Conti.IdProgetto) =0"
        sql += vbCrLf & " AND NOT (SELECT IdValutaReport From progetti  where ID = Conti.IdProgetto) = 1001"
        cn.Execute(sql)


        ' Any BudgetEuro still null, including rows skipped by the rate filters above, becomes 0.
        sql = " Update Conti  set BudgetEuro = 0 WHERE BudgetEuro IS NULL"
        cn.Execute(sql)

        ReplForm("gestione_budget")
        Me.Close()
    End Sub
	
	''' <summary>
	''' Close button. Answering No leaves without saving and closes the shared recordsets first.
	''' Answering Yes runs the same save path as Command1, including its confirmation about the sign
	''' of the total.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If MsgBox(S_Salvo, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Me.Cursor = Cursors.Default
            Close_rrcd()
            Me.Close()
        Else
            Command1_Click(Command1, New System.EventArgs())
        End If

    End Sub
	
	''' <summary>
	''' The call order matters. Leggi_Scadenze must set Data_uno and Data_due before Ridimensiona
	''' uses them as headers, and Ridimensiona then overwrites the Label1 and Label2 texts set by
	''' TraduciFormRevisione_budget. Because of On Error Resume Next, a failure in one step does not
	''' stop the following ones.
	''' </summary>
	Private Sub Revisione_budget_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormRevisione_budget()
        Data_uno = ""
        Data_due = ""
        On Error Resume Next
        Leggi_Scadenze()
        Ridimensiona()
        Calcola_totali()
		
	End Sub
	
	
	''' <summary>
	''' Reloads the grid from the temp table and is called again after every saved edit. N_revisione
	''' picks the columns: id, account, name and approved budget, then the previous revised budget,
	''' the current variation and the current revised budget. For revision 3, for example, the last
	''' three are budgetrevised2, revision3 and budgetrevised3. For revision 1 the "previous" value
	''' is budgetapproved itself, selected twice.
	''' </summary>
	Private Sub Ridimensiona()
		On Error Resume Next
		If N_revisione = 1 Then
			Label1.Text = "Budget Approved"
			Label2.Text = "1st revision"
			Stringa_sql = "SELECT id,contoreport,nomeconto,budgetapproved,budgetapproved,revision1, budgetrevised1 FROM tmprevision" & NomePc & "  order by contoreport"
		ElseIf N_revisione = 2 Then 
			Label1.Text = "1st  Revision"
			Label2.Text = "2nd  Revision"
			Stringa_sql = "SELECT id,contoreport,nomeconto,budgetapproved,budgetrevised1,revision2,  budgetrevised2 FROM tmprevision" & NomePc & " order by contoreport"
		ElseIf N_revisione = 3 Then 
			Label1.Text = "2nd  Revision"
			Label2.Text = "3th Revision"
			Stringa_sql = "SELECT id,contoreport,nomeconto,budgetapproved,budgetrevised2,revision3, budgetrevised3 FROM tmprevision" & NomePc & " order by contoreport"
		ElseIf N_revisione = 4 Then 
			Label1.Text = "3th Revision"
			Label2.Text = "4th Revision"
			Stringa_sql = "SELECT id,contoreport,nomeconto,budgetapproved,budgetrevised3,revision4,budgetrevised4 FROM tmprevision" & NomePc & " order by contoreport"
		ElseIf N_revisione = 5 Then 
			Label1.Text = "4th Revision"
			Label2.Text = "5th Revision"
			Stringa_sql = "SELECT id,contoreport,nomeconto,budgetapproved,budgetrevised4,revision5,budgetrevised5 FROM tmprevision" & NomePc & " order by contoreport"
		End If
		
		
		
		Apri_Cs()
		
		Dim Tabella As DataTable
		Tabella = New DataTable
		Command = cs.CreateCommand
		Command.CommandText = Stringa_sql
		StringaExportDataGrid1 = Command.CommandText
		
		Tabella.Clear()
		' DataTable.Load reads the whole result before Cs_close runs, so the grid works from its
		' own copy of the rows.
		Tabella.Load(Command.ExecuteReader)
		Command.Dispose()
		
		
		DataGrid1.InitializeLifetimeService()
		
		Dim DS As New BindingSource(Tabella, Nothing)
		DataGrid1.ReadOnly = False
		
		DataGrid1.DataSource = DS
		
		If Not DataGrid1.DataSource Is Nothing Then
			' Each header cell is replaced by a DataGridViewAutoFilterColumnHeaderCell built from
			' the old header cell. The cell font size is given in pixels.
			For Each coldg As DataGridViewColumn In DataGrid1.Columns
				coldg.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(coldg.HeaderCell)
				coldg.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
				
			Next coldg
		End If
		
		DataGrid1.RowTemplate.Height = 19
		
		Cs_close(cs, Command)
        ' Grid cells are never edited in place. Values change only through the edit boxes below
        ' the grid and Salvataggio.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 3
            DataGrid1.Columns(i).ReadOnly = True
        Next i
		' Column 0 is the tmprevision id. It is hidden but still read by Visualizza through the
		' "id" cell.
		DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Account"
		DataGrid1.Columns(1).ReadOnly = True
		DataGrid1.Columns(1).Width = 150
        DataGrid1.Columns(2).HeaderText = "Budget Item"
		DataGrid1.Columns(2).ReadOnly = True
		DataGrid1.Columns(2).Width = 270
        DataGrid1.Columns(3).HeaderText = "Iniziale"
		DataGrid1.Columns(3).ReadOnly = True
		DataGrid1.Columns(3).Width = 90
		DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		' Column 4, the previous budget, sits under the earlier date. Columns 5 and 6, the
		' variation and the revised budget, both sit under the current revision date.
		DataGrid1.Columns(4).HeaderText = Data_uno
		DataGrid1.Columns(4).ReadOnly = True
		DataGrid1.Columns(4).Width = 90
		DataGrid1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid1.Columns(5).HeaderText = Data_due
		DataGrid1.Columns(5).Width = 90
		DataGrid1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		
        DataGrid1.Columns(6).HeaderText = Data_due
        DataGrid1.Columns(6).Width = 90
        DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

		On Error Resume Next
		If pos > 2 Then
			DataGrid1.FirstDisplayedScrollingRowIndex = pos - 2
		End If
		
		' Gives the amount columns thousands separators and two decimals.
		For i = 3 To 7
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
		Next i
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		' After a double-click, restores the scroll position and selection saved in
		' DataGrid1_DoubleClick, so reloading after a save does not jump back to the top.
		If Not IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If

        TraduciFormDataGrid_revisione_budget()
	End Sub
	
	
	''' <summary>
	''' Takes the column header dates from the project's 'Revision' rows in DateReport, in IdData
	''' order. For revision N from 2 to 5, Data_uno gets the date of row N-1 and Data_due that of
	''' row N. For revision 1, Data_due is the first date and Data_uno is the project start date
	''' when one is set.
	''' </summary>
	Private Sub Leggi_Scadenze()
		
		Dim DataR2 As String
		Dim DataR1 As String
		DataR2 = ""
		DataR1 = ""
		
		' Deletes rows in DateReport that have a null date, for every project, before reading. A
		' null-dated row cannot then shift the positional counting below.
		EseguiSqlComm("delete from datereport where iddata is null")
		
		
		'************** ok  PER UNO O PER DUE *****************'
		tbloutput = "SELECT *"
		tbloutput = tbloutput + "  FROM DateReport where id = "
		tbloutput = tbloutput & Id_Progetto
		tbloutput = tbloutput + " and KindOfReport = "
		tbloutput = tbloutput + "'Revision'"
		tbloutput = tbloutput + "  ORDER BY ID, KindOfReport, IdData"
		' The rows are ordered by IdData, so the nth row is the nth revision date. MoveLast runs
		' before RecordCount so that the keyset cursor reports the full count.
		rrcd0.Open(tbloutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF Then
		Else
			rrcd0.MoveLast()
			' The project needs at least as many Revision rows as the revision number; revision 3,
			' for example, needs three. With fewer rows, control falls through to the
			' S_WrongDateAmend message, and the form closes.
			If rrcd0.RecordCount >= N_revisione Then
				rrcd0.MoveFirst()
				' Revisions 1 and 2 format the later date as a short date, while revisions 3 to 5
				' take CStr of the stored value.
				If N_revisione = 1 Then
					DataR1 = FormatDateTime(rrcd0.Fields("iddata").Value, vbShortDate)
				ElseIf N_revisione = 2 Then 
					DataR2 = CStr(rrcd0.Fields("iddata").Value)
					rrcd0.MoveNext()
					DataR1 = FormatDateTime(rrcd0.Fields("iddata").Value, vbShortDate)
				ElseIf N_revisione = 3 Then 
					rrcd0.MoveNext()
					DataR2 = CStr(rrcd0.Fields("iddata").Value)
					rrcd0.MoveNext()
					DataR1 = CStr(rrcd0.Fields("iddata").Value)
				ElseIf N_revisione = 4 Then 
					rrcd0.MoveNext()
					rrcd0.MoveNext()
					DataR2 = CStr(rrcd0.Fields("iddata").Value)
					rrcd0.MoveNext()
					DataR1 = CStr(rrcd0.Fields("iddata").Value)
					
				ElseIf N_revisione = 5 Then 
					rrcd0.MoveNext()
					rrcd0.MoveNext()
					rrcd0.MoveNext()
					DataR2 = CStr(rrcd0.Fields("iddata").Value)
					rrcd0.MoveNext()
					DataR1 = CStr(rrcd0.Fields("iddata").Value)
					
				End If
				rrcd0.Close()
				' DataR2 holds the earlier date and DataR1 the later one, so Data_uno receives the
				' earlier date and Data_due the later.
				Data_uno = DataR2
				Data_due = DataR1
				If N_revisione = 1 Then
					Tbloutput1 = "select * from Progetti where id = "
					Tbloutput1 = Tbloutput1 & Id_Progetto
					' Revision 1 has no earlier Revision row, so its earlier header comes from the
					' project's iddatestart, and only when that value is not null.
					rrcd2.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					rrcd2.MoveFirst()
                    If Not IsNt(rrcd2.Fields("iddatestart").Value) Then
                        Data_uno = rrcd2.Fields("iddatestart").Value
                    End If
                    rrcd2.Close()
                End If
                Close_rrcd()
                ' C_Valuta is set only on this path, when enough dates were found.
                C_Valuta = F_ValutaReport(Id_Progetto)

                Exit Sub
            End If
        End If
		
		'************** ok *****************'
		
		MsgBox(S_WrongDateAmend)
        Call Close_rrcd()
		Me.Close()
	End Sub
	
	''' <summary>
	''' Fills the total boxes from column sums of the temp table. Whatever N_revisione is, the boxes
	''' read the first three result fields by position: field 0 is the previous budget, field 1 the
	''' current variation and field 2 the current revised budget. For revision 4 these are
	''' budgetrevised3, revision4 and budgetrevised4. A box whose sum is null, as on an empty table,
	''' keeps its earlier text.
	''' </summary>
	Private Sub Calcola_totali()
        Dim tbbudget As New ADODB.Recordset
        If N_revisione = 1 Then
            sql = "select sum(tmprevision" & NomePc & ".budgetapproved) AS s_budget,sum(tmprevision" & NomePc & ".revision1) AS s_revision1,sum(tmprevision" & NomePc & ".budgetrevised1) AS s_budgetrevised1,sum(tmprevision" & NomePc & ".revision2) AS s_revision2,sum(tmprevision" & NomePc & ".budgetrevised2) AS s_budgetrevised2,sum(tmprevision" & NomePc & ".revision3) AS s_revision3,sum(tmprevision" & NomePc & ".budgetrevised3) AS s_budgetrevised3,sum(tmprevision" & NomePc & ".revision4) AS s_revision4,sum(tmprevision" & NomePc & ".budgetrevised4) AS s_budgetrevised4,sum(tmprevision" & NomePc & ".revision5) AS s_revision5,sum(tmprevision" & NomePc & ".budgetrevised5) AS s_budgetrevised5 from tmprevision" & NomePc
        ElseIf N_revisione = 2 Then
            sql = "select sum(tmprevision" & NomePc & ".budgetrevised1) AS s_budget,sum(tmprevision" & NomePc & ".revision2) AS s_revision1,sum(tmprevision" & NomePc & ".budgetrevised2) AS s_budgetrevised1,sum(tmprevision" & NomePc & ".revision2) AS s_revision2,sum(tmprevision" & NomePc & ".budgetrevised2) AS s_budgetrevised2,sum(tmprevision" & NomePc & ".revision3) AS s_revision3,sum(tmprevision" & NomePc & ".budgetrevised3) AS s_budgetrevised3,sum(tmprevision" & NomePc & ".revision4) AS s_revision4,sum(tmprevision" & NomePc & ".budgetrevised4) AS s_budgetrevised4,sum(tmprevision" & NomePc & ".revision5) AS s_revision5,sum(tmprevision" & NomePc & ".budgetrevised5) AS s_budgetrevised5 from tmprevision" & NomePc
        ElseIf N_revisione = 3 Then
            sql = "select sum(tmprevision" & NomePc & ".budgetrevised2) AS s_budget,sum(tmprevision" & NomePc & ".revision3) AS s_revision1,sum(tmprevision" & NomePc & ".budgetrevised3) AS s_budgetrevised1,sum(tmprevision" & NomePc & ".revision2) AS s_revision2,sum(tmprevision" & NomePc & ".budgetrevised2) AS s_budgetrevised2,sum(tmprevision" & NomePc & ".revision3) AS s_revision3,sum(tmprevision" & NomePc & ".budgetrevised3) AS s_budgetrevised3,sum(tmprevision" & NomePc & ".revision4) AS s_revision4,sum(tmprevision" & NomePc & ".budgetrevised4) AS s_budgetrevised4,sum(tmprevision" & NomePc & ".revision5) AS s_revision5,sum(tmprevision" & NomePc & ".budgetrevised5) AS s_budgetrevised5 from tmprevision" & NomePc
        ElseIf N_revisione = 4 Then
            sql = "select sum(tmprevision" & NomePc & ".budgetrevised3) AS s_budget,sum(tmprevision" & NomePc & ".revision4) AS s_revision1,sum(tmprevision" & NomePc & ".budgetrevised4) AS s_budgetrevised1,sum(tmprevision" & NomePc & ".revision2) AS s_revision2,sum(tmprevision" & NomePc & ".budgetrevised2) AS s_budgetrevised2,sum(tmprevision" & NomePc & ".revision3) AS s_revision3,sum(tmprevision" & NomePc & ".budgetrevised3) AS s_budgetrevised3,sum(tmprevision" & NomePc & ".revision4) AS s_revision4,sum(tmprevision" & NomePc & ".budgetrevised4) AS s_budgetrevised4,sum(tmprevision" & NomePc & ".revision5) AS s_revision5,sum(tmprevision" & NomePc & ".budgetrevised5) AS s_budgetrevised5 from tmprevision" & NomePc

        ElseIf N_revisione = 5 Then
            sql = "select sum(tmprevision" & NomePc & ".budgetrevised4) AS s_budget,sum(tmprevision" & NomePc & ".revision5) AS s_revision1,sum(tmprevision" & NomePc & ".budgetrevised5) AS s_budgetrevised1,sum(tmprevision" & NomePc & ".revision2) AS s_revision2,sum(tmprevision" & NomePc & ".budgetrevised2) AS s_budgetrevised2,sum(tmprevision" & NomePc & ".revision3) AS s_revision3,sum(tmprevision" & NomePc & ".budgetrevised3) AS s_budgetrevised3,sum(tmprevision" & NomePc & ".revision4) AS s_revision4,sum(tmprevision" & NomePc & ".budgetrevised4) AS s_budgetrevised4,sum(tmprevision" & NomePc & ".revision5) AS s_revision5,sum(tmprevision" & NomePc & ".budgetrevised5) AS s_budgetrevised5 from tmprevision" & NomePc

        End If

        tbbudget.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        somma.Enabled = True
        s_b_revisione.Enabled = True
        s_revisione.Enabled = True
        If Not IsNt(tbbudget.Fields(0).Value) Then
            somma.Text = FormatNumber(tbbudget.Fields(0).Value, 2)
        End If
        If Not IsNt(tbbudget.Fields(1).Value) Then
            s_revisione.Text = FormatNumber(tbbudget.Fields(1).Value, 2)
        End If
        If Not IsNt(tbbudget.Fields(2).Value) Then
            s_b_revisione.Text = FormatNumber(tbbudget.Fields(2).Value, 2)
        End If
        tbbudget.Close()

        ' A second query sums the original budgetapproved for BudgetInizio, independent of the
        ' revision number.
        tbbudget.Open("select sum(tmprevision" & NomePc & ".budgetapproved) AS s_budget from tmprevision" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        somma.Enabled = True
        BudgetInizio.Enabled = True
        BudgetInizio.Enabled = True
        If Not IsNt(tbbudget.Fields(0).Value) Then
            BudgetInizio.Text = FormatNumber(tbbudget.Fields(0).Value, 2)
        End If
        tbbudget.Close()
    End Sub
	
	''' <summary>
	''' Copies every temp row back into the table named by Nome_tabella and updates the matching
	''' Conti row, advancing the progress bar per row. It then empties the temp table, so the temp
	''' table must already be filled by Carica_Budget or an earlier load.
	''' </summary>
	Private Sub SaveRecords()
		
		Dim Conta As Double
		' Stores the project's site id in C_SedeCompetenza. verofalso becomes true when that
		' site's IdStato is 1.
		Conta = Sede_progetto(Id_Progetto)
		C_SedeCompetenza = Conta
		
		
		tblinput = "select elencosedi.*, stati.idstato "
		tblinput = tblinput + " from elencosedi "
		tblinput = tblinput + " left JOIN  stati ON elencosedi.IdStato = stati.IdStato"
		tblinput = tblinput & " where idsede = " & CStr(C_SedeCompetenza)
		rrcd0.Open(tblinput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		verofalso = False
		On Error Resume Next
		rrcd0.MoveFirst()
		If rrcd0.Fields("IdStato").Value = 1 Then
			verofalso = True
		End If
		rrcd0.Close()
		
		tblinput = "Select * from tmprevision" & NomePc & " order by contoreport"
		rrcd0.Open(tblinput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' MoveLast makes RecordCount reliable. With 4 rows the bar starts at 25 and steps by 25.
		' With a single row it starts at 50, and the loop then sets it to 100.
		rrcd0.MoveLast()
		Passo_attuale = 0
		Passi = rrcd0.RecordCount
		If Passi = 1 Then
			ProgressBar1.Value = 50
		Else
			ProgressBar1.Value = 100 / Passi
			Passi = 100 / Passi
		End If
		rrcd0.MoveFirst()

        While Not rrcd0.EOF
            Dim xrate As Double
            tbloutput = "Select * from " & Nome_tabella
            ' Finds the budget row by trimmed ContoReport, with single quotes doubled for the SQL
            ' literal, and by IdValuta. An account present in two currencies therefore updates
            ' each of its rows separately. A temp row with no match is skipped.
            tbloutput = tbloutput + " where contoreport = '" & Replace(Trim(CStr(rrcd0.Fields("ContoReport").Value)), "'", "''") & "' " _
            & " And IdValuta = " & rrcd0.Fields("IdValuta").Value
            rrcd1.Open(tbloutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd1.EOF Then
                ' If the report currency id is not 1001, BudgetProposal keeps the amount as
                ' entered (the temp BudgetApproved), and BudgetApproved is divided by
                ' F_TassoBudget. For example, 5000 at a rate of 2.5 is stored as 2000.
                If F_ValutaReport(Id_Progetto) = 1001 Then
                    rrcd1.Fields("BudgetProposal").Value = rrcd0.Fields("BudgetProposal").Value
                    rrcd1.Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value
                Else
                    xrate = 1
                    xrate = F_TassoBudget(Id_Progetto)
                    rrcd1.Fields("BudgetProposal").Value = rrcd0.Fields("BudgetApproved").Value
                    rrcd1.Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value / xrate
                End If
                ' The revision and revised-budget columns are copied unchanged, with no currency
                ' conversion.
                rrcd1.Fields("ContoReport").Value = Trim(rrcd1.Fields("ContoReport").Value)
                rrcd1.Fields("BudgetRevised1").Value = rrcd0.Fields("BudgetRevised1").Value
                rrcd1.Fields("Revision1").Value = rrcd0.Fields("Revision1").Value

                rrcd1.Fields("BudgetRevised2").Value = rrcd0.Fields("BudgetRevised2").Value
                rrcd1.Fields("Revision2").Value = rrcd0.Fields("Revision2").Value

                rrcd1.Fields("BudgetRevised3").Value = rrcd0.Fields("BudgetRevised3").Value
                rrcd1.Fields("Revision3").Value = rrcd0.Fields("Revision3").Value

                rrcd1.Fields("BudgetRevised4").Value = rrcd0.Fields("BudgetRevised4").Value
                rrcd1.Fields("Revision4").Value = rrcd0.Fields("Revision4").Value

                rrcd1.Fields("BudgetRevised5").Value = rrcd0.Fields("BudgetRevised5").Value
                rrcd1.Fields("Revision5").Value = rrcd0.Fields("Revision5").Value

                rrcd1.Update()

                ' Updates the Conti row with the same idconto. FirstBudget takes the temp
                ' BudgetApproved, replaced by BudgetProposal when the report currency id is above
                ' 1001. Revisions is the sum of the five variations, so 100, -20, 0, 0, 0 gives
                ' 80.
                rrcd2.Open("Select * from conti where idconto = " & rrcd0.Fields("idconto").Value, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd2.EOF Then
                    rrcd2.Fields("FirstBudget").Value = rrcd0.Fields("BudgetApproved").Value
                    If F_ValutaReport(Id_Progetto) > 1001 Then
                        rrcd2.Fields("FirstBudget").Value = rrcd0.Fields("BudgetProposal").Value
                    End If
                    rrcd2.Fields("Revisions").Value = rrcd0.Fields("Revision1").Value
                    rrcd2.Fields("Revisions").Value = rrcd2.Fields("Revisions").Value + rrcd0.Fields("Revision2").Value
                    rrcd2.Fields("Revisions").Value = rrcd2.Fields("Revisions").Value + rrcd0.Fields("Revision3").Value
                    rrcd2.Fields("Revisions").Value = rrcd2.Fields("Revisions").Value + rrcd0.Fields("Revision4").Value
                    rrcd2.Fields("Revisions").Value = rrcd2.Fields("Revisions").Value + rrcd0.Fields("Revision5").Value
                    rrcd2.Update()
                End If
                rrcd2.Close()
            End If

            rrcd1.Close()

            ' With a step of 12.5 the bar shows 12.5, 25 and so on, never above 100.
            If Passi <> 1 Then
                Passo_attuale += Passi
                If Passo_attuale > 100 Then
                    Passo_attuale = 100
                End If
                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = 100
            End If

            rrcd0.MoveNext()
        End While

        rrcd1.Close()
        rrcd0.Close()
        Close_rrcd()
        ' Empties the temp table only after every row has been written back. Command1_Click
        ' rebuilds it right after this call.
        EseguiSqlComm("delete from tmprevision" & NomePc)
Uscita:
        Exit Sub
        Resume Uscita
	End Sub

	''' <summary>
	''' Back_Form is skipped whenever IsLd("gestione_budget") is true.
	''' </summary>
	Private Sub Revisione_budget_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		On Error Resume Next
		If IsLd("gestione_budget") Then Exit Sub
		
		Back_Form()
	End Sub

    ''' <summary>
    ''' Rebuilds the temp table from scratch. It drops and recreates the table, removes undated
    ''' Revision rows for the project, then copies each qualifying account row of the project's
    ''' budget table. Every amount column is NOT NULL with default 0, and XRate defaults to 1, so
    ''' null source values must be replaced before they are copied. On Error Resume Next lets the
    ''' DROP fail when the table does not exist yet without stopping the rebuild.
    ''' </summary>
    Private Sub Carica_Budget()

        On Error Resume Next
        sql = "drop TABLE [TmpRevision" & NomePc & "]"
        EseguiSqlComm(sql)

        sql = "CREATE TABLE [TmpRevision" & NomePc & "] ("
        sql += vbCrLf & " [ID] int NOT NULL identity(1,1),"
        sql += vbCrLf & " [IDConto] int NULL,"
        sql += vbCrLf & " [IDValuta] int NULL,"
        sql += vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
        sql += vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql += vbCrLf & " [TipoConto] nvarchar (40) NULL,"
        sql += vbCrLf & " [IdTipoConto] int NULL,"
        sql += vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        sql += vbCrLf & " [XRate] money NOT NULL default 1,"


        sql += vbCrLf & " [Expenses_1_1] money NOT NULL default 0,"
        sql += vbCrLf & " [Expenses_2_1] money NOT NULL default 0,"
        sql += vbCrLf & " [Expenses_1_2] money NOT NULL default 0,"
        sql += vbCrLf & " [Expenses_2_2] money NOT NULL default 0,"

        sql += vbCrLf & " [Expenses_1_3] money NOT NULL default 0,"
        sql += vbCrLf & " [Expenses_2_3] money NOT NULL default 0,"

        sql += vbCrLf & " [Expenses_1_4] money NOT NULL default 0,"
        sql += vbCrLf & " [Expenses_2_4] money NOT NULL default 0,"

        sql += vbCrLf & " [Expenses_1_5] money NOT NULL default 0,"
        sql += vbCrLf & " [Expenses_2_5] money NOT NULL default 0,"

        sql += vbCrLf & " [Expenses_1_6] money NOT NULL default 0,"
        sql += vbCrLf & " [Expenses_2_6] money NOT NULL default 0,"

        sql += vbCrLf & " [euroexpenses_1_1] money NOT NULL default 0,"
        sql += vbCrLf & " [euroexpenses_2_1] money NOT NULL default 0,"
        sql += vbCrLf & " [euroexpenses_1_2] money NOT NULL default 0,"
        sql += vbCrLf & " [euroexpenses_2_2] money NOT NULL default 0,"

        sql += vbCrLf & " [euroexpenses_1_3] money NOT NULL default 0,"
        sql += vbCrLf & " [euroexpenses_2_3] money NOT NULL default 0,"

        sql += vbCrLf & " [euroexpenses_1_4] money NOT NULL default 0,"
        sql += vbCrLf & " [euroexpenses_2_4] money NOT NULL default 0,"

        sql += vbCrLf & " [euroexpenses_1_5] money NOT NULL default 0,"
        sql += vbCrLf & " [euroexpenses_2_5] money NOT NULL default 0,"

        sql += vbCrLf & " [euroexpenses_1_6] money NOT NULL default 0,"
        sql += vbCrLf & " [euroexpenses_2_6] money NOT NULL default 0,"

        sql += vbCrLf & " [Budget_1_1] money NOT NULL default 0,"
        sql += vbCrLf & " [Budget_2_1] money NOT NULL default 0,"
        sql += vbCrLf & " [Budget_1_2] money NOT NULL default 0,"
        sql += vbCrLf & " [Budget_2_2] money NOT NULL default 0,"

        sql += vbCrLf & " [Budget_1_3] money NOT NULL default 0,"
        sql += vbCrLf & " [Budget_2_3] money NOT NULL default 0,"

        sql += vbCrLf & " [Budget_1_4] money NOT NULL default 0,"
        sql += vbCrLf & " [Budget_2_4] money NOT NULL default 0,"

        sql += vbCrLf & " [Budget_1_5] money NOT NULL default 0,"
        sql += vbCrLf & " [Budget_2_5] money NOT NULL default 0,"

        sql += vbCrLf & " [Budget_1_6] money NOT NULL default 0,"
        sql += vbCrLf & " [Budget_2_6] money NOT NULL default 0,"

        sql += vbCrLf & " [BudgetApproved] money NOT NULL default 0,"
        sql += vbCrLf & " [BudgetProposal] money NOT NULL default 0,"

        sql += vbCrLf & " [Revision1] money NOT NULL default 0,"
        sql += vbCrLf & " [Revision2] money NOT NULL default 0,"
        sql += vbCrLf & " [Revision3] money NOT NULL default 0,"
        sql += vbCrLf & " [Revision4] money NOT NULL default 0,"
        sql += vbCrLf & " [Revision5] money NOT NULL default 0,"

        sql += vbCrLf & " [BudgetRevised1] money NOT NULL default 0,"
        sql += vbCrLf & " [BudgetRevised2] money NOT NULL default 0,"
        sql += vbCrLf & " [BudgetRevised3] money NOT NULL default 0,"
        sql += vbCrLf & " [BudgetRevised4] money NOT NULL default 0,"
        sql += vbCrLf & " [BudgetRevised5] money NOT NULL default 0,"
        sql += vbCrLf & " [PContribution] bit Not Null default 0,"
        sql += vbCrLf & " [O_Contribution] bit Not Null default 0,"
        sql += vbCrLf & " [QuotaTerzi] decimal(9, 2) not NULL default 0,"
        sql += vbCrLf & " [QuotaOng] decimal(9, 2) not NULL default 0,"
        sql += vbCrLf & " [QuotaAltri] decimal(9, 2) not NULL default 0"
        sql += vbCrLf & " )"
        EseguiSqlComm(sql)

        ' If the DROP or CREATE failed and the old table is still there, this still leaves the
        ' table empty before it is filled.
        EseguiSqlComm("delete from TmpRevision" & NomePc)
        Close_rrcd()
        tbloutput = "SELECT DateReport.ID, DateReport.IdData, DateReport.KindOfReport"
        tbloutput = tbloutput + "  FROM DateReport"
        tbloutput = tbloutput + "  where DateReport.id = "
        tbloutput = tbloutput & Id_Progetto
        tbloutput = tbloutput + " and DateReport.KindOfReport = "
        tbloutput = tbloutput + "'Revision'"

        ' Walks the project's Revision rows and deletes those whose IdData is null.
        rrcd0.Open(tbloutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim Conta As Integer
        Conta = 0
        If rrcd0.EOF Then
        Else
            rrcd0.MoveFirst()
            While Not rrcd0.EOF
                If IsNt(rrcd0.Fields("iddata").Value) Then
                    rrcd0.Delete(AffectEnum.adAffectCurrent)
                Else
                End If
                Conta = Conta + 1
                rrcd0.MoveNext()
            End While
        End If
        rrcd0.Close()

        ' Reads the budget table returned by F_TabBudget. Accounts whose ContoReport ends in ".0"
        ' are left out here and deleted again after the loop.
        tblinput = "Select * from " & F_TabBudget(Id_Progetto) & " where  not contoreport like '%.0'"

        tbloutput = "Select * from TmpRevision" & NomePc
        rrcd1.Open(tbloutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.Open(tblinput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ProgressBar1.Visible = True
        ' Same step logic as SaveRecords, but based on ProgressBar1.Maximum. With a Maximum of 100
        ' and 4 rows, the step is 25.
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            Passo_attuale = 0
            Passi = rrcd0.RecordCount
            If Passi = 1 Then
                ProgressBar1.Value = ProgressBar1.Maximum / 2
            Else
                ProgressBar1.Value = ProgressBar1.Maximum / Passi
                Passi = ProgressBar1.Maximum / Passi
            End If
            rrcd0.MoveFirst()
        End If

        While Not rrcd0.EOF
            ' Only accounts for which Spesa returns true are copied. The others jump to Vaiavanti,
            ' which still advances the progress bar.
            If Not Spesa(rrcd0.Fields("idconto").Value) Then GoTo Vaiavanti

            rrcd1.AddNew()
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value
            rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
            rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value

            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value
            rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
            rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
            rrcd1.Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
            ' A null or non-numeric BudgetProposal is stored as 0 so it fits the NOT NULL column.
            If Not IsNumeric(rrcd0.Fields("BudgetProposal").Value) Then
                rrcd1.Fields("BudgetProposal").Value = 0
            Else
                rrcd1.Fields("BudgetProposal").Value = rrcd0.Fields("BudgetProposal").Value
            End If
            ' ContoReport is stored trimmed, which matches the trimmed lookup in SaveRecords.
            rrcd1.Fields("ContoReport").Value = Trim(rrcd0.Fields("ContoReport").Value)

            rrcd1.Fields("Expenses_1_1").Value = rrcd0.Fields("Expenses_1_1").Value
            rrcd1.Fields("Expenses_2_1").Value = rrcd0.Fields("Expenses_2_1").Value
            rrcd1.Fields("Expenses_1_2").Value = rrcd0.Fields("Expenses_1_2").Value
            rrcd1.Fields("Expenses_2_2").Value = rrcd0.Fields("Expenses_2_2").Value

            rrcd1.Fields("Expenses_1_3").Value = rrcd0.Fields("Expenses_1_3").Value
            rrcd1.Fields("Expenses_2_3").Value = rrcd0.Fields("Expenses_2_3").Value

            rrcd1.Fields("Expenses_1_4").Value = rrcd0.Fields("Expenses_1_4").Value
            rrcd1.Fields("Expenses_2_4").Value = rrcd0.Fields("Expenses_2_4").Value

            rrcd1.Fields("Expenses_1_5").Value = rrcd0.Fields("Expenses_1_5").Value
            rrcd1.Fields("Expenses_2_5").Value = rrcd0.Fields("Expenses_2_5").Value

            rrcd1.Fields("Expenses_1_6").Value = rrcd0.Fields("Expenses_1_6").Value
            rrcd1.Fields("Expenses_2_6").Value = rrcd0.Fields("Expenses_2_6").Value

            rrcd1.Fields("euroexpenses_1_1").Value = rrcd0.Fields("euroexpenses_1_1").Value
            rrcd1.Fields("euroexpenses_2_1").Value = rrcd0.Fields("euroexpenses_2_1").Value
            rrcd1.Fields("euroexpenses_1_2").Value = rrcd0.Fields("euroexpenses_1_2").Value
            rrcd1.Fields("euroexpenses_2_2").Value = rrcd0.Fields("euroexpenses_2_2").Value

            rrcd1.Fields("euroexpenses_1_3").Value = rrcd0.Fields("euroexpenses_1_3").Value
            rrcd1.Fields("euroexpenses_2_3").Value = rrcd0.Fields("euroexpenses_2_3").Value

            rrcd1.Fields("euroexpenses_1_4").Value = rrcd0.Fields("euroexpenses_1_4").Value
            rrcd1.Fields("euroexpenses_2_4").Value = rrcd0.Fields("euroexpenses_2_4").Value

            rrcd1.Fields("euroexpenses_1_5").Value = rrcd0.Fields("euroexpenses_1_5").Value
            rrcd1.Fields("euroexpenses_2_5").Value = rrcd0.Fields("euroexpenses_2_5").Value

            rrcd1.Fields("euroexpenses_1_6").Value = rrcd0.Fields("euroexpenses_1_6").Value
            rrcd1.Fields("euroexpenses_2_6").Value = rrcd0.Fields("euroexpenses_2_6").Value

            rrcd1.Fields("Budget_1_1").Value = rrcd0.Fields("Budget_1_1").Value
            rrcd1.Fields("Budget_2_1").Value = rrcd0.Fields("Budget_2_1").Value
            rrcd1.Fields("Budget_1_2").Value = rrcd0.Fields("Budget_1_2").Value
            rrcd1.Fields("Budget_2_2").Value = rrcd0.Fields("Budget_2_2").Value

            rrcd1.Fields("Budget_1_3").Value = rrcd0.Fields("Budget_1_3").Value
            rrcd1.Fields("Budget_2_3").Value = rrcd0.Fields("Budget_2_3").Value

            rrcd1.Fields("Budget_1_4").Value = rrcd0.Fields("Budget_1_4").Value
            rrcd1.Fields("Budget_2_4").Value = rrcd0.Fields("Budget_2_4").Value

            rrcd1.Fields("Budget_1_5").Value = rrcd0.Fields("Budget_1_5").Value
            rrcd1.Fields("Budget_2_5").Value = rrcd0.Fields("Budget_2_5").Value

            rrcd1.Fields("Budget_1_6").Value = rrcd0.Fields("Budget_1_6").Value
            rrcd1.Fields("Budget_2_6").Value = rrcd0.Fields("Budget_2_6").Value

            ' These writes go to the source row in rrcd0, not to the temp row, so the copies
            ' further down carry 0 in place of a non-numeric value.
            If Not IsNumeric(rrcd0.Fields("BudgetRevised1").Value) Then rrcd0.Fields("BudgetRevised1").Value = 0
            If Not IsNumeric(rrcd0.Fields("Revision1").Value) Then rrcd0.Fields("Revision1").Value = 0
            If Not IsNumeric(rrcd0.Fields("BudgetRevised2").Value) Then rrcd0.Fields("BudgetRevised2").Value = 0
            If Not IsNumeric(rrcd0.Fields("Revision2").Value) Then rrcd0.Fields("Revision2").Value = 0

            If Not IsNumeric(rrcd0.Fields("BudgetRevised3").Value) Then rrcd0.Fields("BudgetRevised3").Value = 0
            If Not IsNumeric(rrcd0.Fields("Revision3").Value) Then rrcd0.Fields("Revision3").Value = 0
            If Not IsNumeric(rrcd0.Fields("BudgetRevised4").Value) Then rrcd0.Fields("BudgetRevised4").Value = 0
            If Not IsNumeric(rrcd0.Fields("Revision4").Value) Then rrcd0.Fields("Revision4").Value = 0


            If Not IsNumeric(rrcd0.Fields("BudgetRevised5").Value) Then rrcd0.Fields("BudgetRevised5").Value = 0
            If Not IsNumeric(rrcd0.Fields("Revision5").Value) Then rrcd0.Fields("Revision5").Value = 0

            If IsNt(rrcd0.Fields("PContribution").Value) Then
                rrcd1.Fields("PContribution").Value = 0
            Else
            End If
            If IsNt(rrcd0.Fields("O_Contribution").Value) Then
                rrcd1.Fields("O_Contribution").Value = 0
            Else
            End If

            If IsNt(rrcd0.Fields("QuotaOng").Value) Then
                rrcd1.Fields("QuotaOng").Value = 0
            Else
            End If

            If IsNt(rrcd0.Fields("QuotaTerzi").Value) Then
                rrcd1.Fields("QuotaTerzi").Value = 0
            Else
            End If

            If IsNt(rrcd0.Fields("QuotaAltri").Value) Then
                rrcd1.Fields("QuotaAltri").Value = 0
            Else
            End If

            ' Null contribution flags and shares become 0, and other values are copied as they
            ' are, to fit the NOT NULL columns.
            If IsNt(rrcd0.Fields("PContribution").Value) Then
                rrcd1.Fields("PContribution").Value = 0
            Else
                rrcd1.Fields("PContribution").Value = rrcd0.Fields("PContribution").Value
            End If

            If IsNt(rrcd0.Fields("O_Contribution").Value) Then
                rrcd1.Fields("O_Contribution").Value = 0
            Else
                rrcd1.Fields("O_Contribution").Value = rrcd0.Fields("O_Contribution").Value
            End If

            If IsNt(rrcd0.Fields("QuotaOng").Value) Then
                rrcd1.Fields("QuotaOng").Value = 0
            Else
                rrcd1.Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
            End If

            If IsNt(rrcd0.Fields("QuotaTerzi").Value) Then
                rrcd1.Fields("QuotaTerzi").Value = 0
            Else
                rrcd1.Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
            End If

            If IsNt(rrcd0.Fields("QuotaAltri").Value) Then
                rrcd1.Fields("QuotaAltri").Value = 0
            Else
                rrcd1.Fields("QuotaAltri").Value = rrcd0.Fields("QuotaAltri").Value
            End If

            rrcd1.Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value

            rrcd1.Fields("BudgetRevised1").Value = rrcd0.Fields("BudgetRevised1").Value
            rrcd1.Fields("Revision1").Value = rrcd0.Fields("Revision1").Value

            rrcd1.Fields("BudgetRevised2").Value = rrcd0.Fields("BudgetRevised2").Value
            rrcd1.Fields("Revision2").Value = rrcd0.Fields("Revision2").Value

            rrcd1.Fields("BudgetRevised3").Value = rrcd0.Fields("BudgetRevised3").Value
            rrcd1.Fields("Revision3").Value = rrcd0.Fields("Revision3").Value

            rrcd1.Fields("BudgetRevised4").Value = rrcd0.Fields("BudgetRevised4").Value
            rrcd1.Fields("Revision4").Value = rrcd0.Fields("Revision4").Value

            rrcd1.Fields("BudgetRevised5").Value = rrcd0.Fields("BudgetRevised5").Value
            rrcd1.Fields("Revision5").Value = rrcd0.Fields("Revision5").Value

            rrcd1.Update()

Vaiavanti:
            ' The step is added only while the total stays below Maximum. With Maximum 100 and 3
            ' rows, the bar reaches 33.33, then 66.67, then 99.99.
            If Passo_attuale + Passi < ProgressBar1.Maximum Then Passo_attuale += Passi
            ProgressBar1.Value = Passo_attuale

            rrcd0.MoveNext()
        End While

        ProgressBar1.Visible = False
        ' Removes any ".0" accounts still in the temp table, repeating the filter of the source
        ' query.
        tblinput = "delete from TmpRevision" & NomePc & " where contoreport like '%.0'"
        EseguiSqlComm(tblinput)

        Close_rrcd()

        ProgressBar1.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Selecting the whole text on entry lets new typing replace the old value.
	''' </summary>
	Private Sub Variazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Variazione.Enter
		With Variazione
			
			.Select(0, Len(.Text))
			
		End With
	End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) commits the value, and Handled stops the TextBox from processing the
	''' key itself. An empty box becomes 0. Focus then moves to BudgetRev, whose Enter handler
	''' recomputes the revised amount.
	''' </summary>
	Private Sub Variazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Variazione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(Variazione.Text) Then
                ImportoConVirgola = Variazione.Text
                Call ControllaVirgola(ImportoConVirgola)
                Variazione.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Variazione.Text = FormatNumber(0, 2)
            End If
            On Error Resume Next
            BudgetRev.Focus()
        End If
    End Sub
	
	''' <summary>
	''' Derives the revised amount as previous plus variation, so a previous budget of 1000 and a
	''' variation of 250 give 1250. The local somma hides the form's somma control inside this
	''' handler. The result is written unformatted, and a conversion error leaves BudgetRev as it
	''' was.
	''' </summary>
	Private Sub BudgetRev_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BudgetRev.Enter
		On Error Resume Next
		Dim somma As Double
		somma = CDbl(BudgetPrec.Text) + 0 + (CDbl(Variazione.Text) + 0)
		BudgetRev.Text = CStr(somma)
		With BudgetRev
			.Select(0, Len(.Text))
        End With
	End Sub
	
	''' <summary>
	''' Enter or Tab here works the other way round: the variation becomes revised minus previous,
	''' so 1200 against 1000 gives 200. An empty revised amount becomes 0, and the variation becomes
	''' minus the previous budget, for example -1000. The row is then stored and the grid reloaded.
	''' </summary>
	Private Sub BudgetRev_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BudgetRev.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(BudgetRev.Text) Then
                ImportoConVirgola = BudgetRev.Text
                ControllaVirgola(ImportoConVirgola)
                BudgetRev.Text = FormatNumber(ImportoConVirgola, 2)
                Dim Imp As Double
                Imp = CDbl(BudgetPrec.Text)
                Imp = CDbl(ImportoConVirgola) - Imp
                Variazione.Text = FormatNumber(Imp, 2)
            Else
                BudgetRev.Text = FormatNumber(0, 2)
                Dim Imp As Double
                Imp = CDbl(BudgetPrec.Text)
                Imp *= -1
                Variazione.Text = FormatNumber(Imp, 2)
            End If
            On Error Resume Next


            Salvataggio()
            Ridimensiona()
        End If
    End Sub
	
	''' <summary>
	''' Copies the current grid row into the edit boxes. Cell 4 goes to BudgetPrec, cell 5 to
	''' Variazione and cell 6 to BudgetRev, and C_rig takes the row id. The boxes are set to 0
	''' first, so a failed read under On Error Resume Next leaves them at zero, not at the previous
	''' row's values.
	''' </summary>
	Private Sub Visualizza()
		On Error Resume Next
		If IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If
		
		C_rig = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
		Contoreport.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(1).Value
		Nomeconto.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(2).Value
		BudgetPrec.Text = "0,00"
        Variazione.Text = "0,00"
		BudgetRev.Text = "0,00"
        BudgetPrec.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(4).Value, 2)
        Variazione.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(5).Value, 2)
        BudgetRev.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(6).Value, 2)
	End Sub
	
	''' <summary>
	''' Writes the edit boxes into the revisionN and budgetrevisedN columns of temp row C_rig, with
	''' N being the current revision. The text is converted when it is assigned to the money fields.
	''' Only the temp table changes here; the budget tables are updated later by SaveRecords.
	''' Afterwards the boxes are cleared and the grid and totals reloaded.
	''' </summary>
	Private Sub Salvataggio()
		If IsNt(C_rig) Then Exit Sub
		
		With rrcd1
			
			sql = "SELECT * FROM tmprevision" & NomePc & "  where id =" & CStr(C_rig)
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			
			If N_revisione = 1 Then
				.Fields("revision1").Value = Variazione.Text
				.Fields("budgetrevised1").Value = BudgetRev.Text
			ElseIf N_revisione = 2 Then 
				.Fields("revision2").Value = Variazione.Text
				.Fields("budgetrevised2").Value = BudgetRev.Text
			ElseIf N_revisione = 3 Then 
				.Fields("revision3").Value = Variazione.Text
				.Fields("budgetrevised3").Value = BudgetRev.Text
			ElseIf N_revisione = 4 Then 
				.Fields("revision4").Value = Variazione.Text
				.Fields("budgetrevised4").Value = BudgetRev.Text
			ElseIf N_revisione = 5 Then 
				.Fields("revision5").Value = Variazione.Text
				.Fields("budgetrevised5").Value = BudgetRev.Text
			End If
			
			.Update()
			.Close()
			
		End With
		
		C_rig = 0
		BudgetPrec.Text = "0,00"
        Variazione.Text = "0,00"
		BudgetRev.Text = "0,00"
		Contoreport.Text = ""
		Nomeconto.Text = ""
		Ridimensiona()
        Calcola_totali()
    End Sub


	
	''' <summary>
	''' Saves the scroll position and the current row for Ridimensiona to restore later. The row is
	''' loaded for editing only when its id cell holds a value.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next

        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then
            Call Visualizza()
            Variazione.Focus()
        End If
    End Sub
	
	''' <summary>
	''' F12 resets the template and every existing row to a height of 19 pixels.
	''' </summary>
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		If eventArgs.KeyCode = Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
			
        Else
        End If
    End Sub
    ''' <summary>
    ''' Sets the label texts from Id_LinguaClient. Case Else gives the Italian texts for "IT" and
    ''' for any code not listed.
    ''' </summary>
    Private Sub TraduciFormRevisione_budget()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"

                Label1.Text = "Previous budget"
                Label2.Text = "Revision"
                Label25.Text = "Budget Revisions - Insert, Update and Reports"

                Label3.Text = "Totali by column"
                Label4.Text = "Budget revised"


            Case "ES"

                Label1.Text = "Presupuesto anterior"
                Label2.Text = "Revisión"
                Label25.Text = "Enmiendas presupuestarias - inserción, actualización e Informes"

                Label3.Text = "Columna total"
                Label4.Text = "Presupuesto revisado"

            Case "PO"

                Label1.Text = "Orçamento Anterior"
                Label2.Text = "Revisão"
                Label25.Text = "Revisões do orçamento - Inserir, Editar e Relatórios"

                Label3.Text = "Coluna total"
                Label4.Text = "Orçamento rectificativo"

            Case "FR"

                Label1.Text = "Budget précédent"
                Label2.Text = "Révision"
                Label25.Text = "Révisions budgétaires - Insérer, Modifier et rapports"

                Label3.Text = "Total de la colonne"
                Label4.Text = "Budget modifiée"

            Case Else
                'IT
                Label1.Text = "Budget precedente"
                Label2.Text = "Revisione"
                Label25.Text = "Revisioni Budget - Inserimento, Modifica e Reports"

                Label3.Text = "Totali per colonna"
                Label4.Text = "Budget revised"
        End Select
    End Sub
End Class
