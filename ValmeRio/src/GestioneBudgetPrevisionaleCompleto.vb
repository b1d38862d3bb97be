' Builds a budget-and-spending summary per account for each project with an id above 10000001,
' shows it in two grids, and can export both grids to an Excel workbook. Pressing Enter in Anno
' loops over those projects. For each one, Carica_Budget spreads planned activity costs over
' months with Aggiorna_Budget_Conto, posts movements with Aggiorna_Spese_Conto, derives the
' remaining and balance figures, and then calls Ridimensiona_riepilogo to reload the grids. All of
' this works in a table whose name ends in NomePc, reached through the module-level ADODB
' recordsets rrcd1 and rrcd20, and each step closes these before the next step opens them again.
' Ridimensiona_riepilogo keeps the query behind each grid in StringaExportDataGrid1 and
' StringaExportDataGrid2, and Crea_Excel_2b runs those queries again to fill the two sheets of the
' template.
Partial Friend Class GestioneBudgetPrevisionaleCompleto
	Inherits System.Windows.Forms.Form
	Dim iii As Double
	Dim z As Double
	''' <summary>
	''' Holds the per-project totals shown in DataGrid2. Ridimensiona_riepilogo replaces it with a
	''' new DataTable on each reload and binds it through a BindingSource.
	''' </summary>
	Public WithEvents Elenco As New DataTable
	''' <summary>
	''' Holds the per-account rows shown in DataGrid1, replaced and bound the same way as Elenco on
	''' each reload.
	''' </summary>
	Public WithEvents Elenco1 As New DataTable
	''' <summary>
	''' Shared SqlCommand, taken from cs.CreateCommand before each grid load and disposed once its
	''' reader has been consumed. It is then passed to Cs_close together with cs.
	''' </summary>
	Dim Command As New SqlClient.SqlCommand
	''' <summary>
	''' SQL text last used to fill DataGrid2. Crea_Excel_2b runs it again through ADODB to copy the
	''' same rows into Excel, so its column order must stay in step with the captions written there.
	''' </summary>
	Dim StringaExportDataGrid2 As String
	''' <summary>
	''' Object name last used to fill DataGrid1, which the export opens again for the second sheet.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	Dim V_budget As Double
	Dim V_contabilità As Decimal
	Dim Nome_tabella As String
	''' <summary>
	''' Running progress position in ProgressBar1 units, capped at Maximum before each assignment.
	''' </summary>
	Dim Passo_attuale As Double
	''' <summary>
	''' Progress increment per processed record. For example, Maximum 100 over 8 records gives 12.5,
	''' and ProgressBar1.Value receives the integer conversion of the running sum.
	''' </summary>
	Dim Passi As Double
	Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
	''' <summary>
	''' Enter starts a full rebuild over the projects table; any other key passes through, because
	''' KeyChar is written back from its own code.
	''' </summary>
	Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Anno.KeyPress
		' Asc gives the character code of the typed key, and 13 is Enter.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			ProgressBar1.Visible = True
            ' Keyset cursor with pessimistic locking over the projects. Each row's id and its
            ' start, end and extension dates go into Id_Progetto and the date boxes before
            ' Carica_Budget runs, because Carica_Budget reads Id_Progetto and the export reads
            ' DataInizio and DataFine from there.
            rrcd0.Open("select * from progetti where id> 10000001", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			Do While rrcd0.EOF = False
				Id_Progetto = rrcd0.Fields("id").Value
				DataInizio.Text = rrcd0.Fields("IdDateStart").Value
				DataFine.Text = rrcd0.Fields("IdDateEnd").Value
				DataProroga.Text = rrcd0.Fields("IdDateProroga").Value
				Carica_Budget()
				rrcd0.MoveNext()
			Loop 
		End If 
		' KeyAscii is never changed in this handler, so this writes back the typed character
		' unchanged. The Handled branch below is reached only when the key's own code is 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Reloads both grids from the working table and lays out their columns. DataGrid2 gets one row
	''' per project title, summed over mastro-4 accounts, plus a grand-total row. DataGrid1 gets the
	''' object named in tblinput1. Load calls it when the form opens, and Carica_Budget calls it at
	''' the end of each run.
	''' </summary>
	Public Sub Ridimensiona_riepilogo()
        ' Removes every row of the NomePc-suffixed working table before the grid queries below
        ' read from it.
        EseguiSqlComm("delete * from TabellaRiepilogoProgetti" & NomePc)
        TblInput = "SELECT * from TabellaPrevisionaleOng"

        ' The first SELECT gives, for each project title, the sums of all 40 numeric columns: 5
        ' for earlier years, 24 for monthly budget and spending, 4 for the year budget and its
        ' shares, and 7 for the remaining and future figures. That makes 41 grid columns in all,
        ' index 0 to 40.
        TblInput = "SELECT "
        TblInput = TblInput & " progetti.TitoloBreve,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetPrecedente) AS SBudgetPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".SpesoPrecedente) AS SSpesoPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".DonorPrecedente) AS SDonorPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".OngPrecedente) AS SOngPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".PartnersPrecedente) AS SPartnersPrecedente,"

        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget1) AS SBudget1,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso1) AS SSpeso1,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget2) AS SBudget2,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso2) AS SSpeso2,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget3) AS SBudget3,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso3) AS SSpeso3,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget4) AS SBudget4,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso4) AS SSpeso4,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget5) AS SBudget5,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso5) AS SSpeso5,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget6) AS SBudget6,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso6) AS SSpeso6,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget7) AS SBudget7,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso7) AS SSpeso7,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget8) AS SBudget8,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso8) AS SSpeso8,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget9) AS SBudget9,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso9) AS SSpeso9,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget10) AS SBudget10,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso10) AS SSpeso10,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget11) AS SBudget11,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso11) AS SSpeso11,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget12) AS SBudget12,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso12) AS SSpeso12,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetAnno) AS SBudgetAnno,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoDonor) AS SBudgetAnnoDonor,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoOng) AS SBudgetAnnoOng,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoPartners) AS SBudgetAnnoPartners,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".SpesoAnno) AS SSpesoAnno,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".SpesoResiduo) AS SSpesoResiduo,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturo) AS SBudgetFuturo,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".SpesoFuturo) AS SSpesoFuturo,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoDonor) AS SBudgetFuturoDonor,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoONG) AS SBudgetFuturoONG,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoPartners) As SBudgetFuturoPartners"

        TblInput = TblInput & " FROM "
        TblInput = TblInput & " (TabellaRiepilogoProgetti" & NomePc & ""
        ' The inner joins drop working rows whose IdConto or IdProgetto has no match in conti or
        ' progetti.
        TblInput = TblInput & " INNER JOIN conti ON TabellaRiepilogoProgetti" & NomePc & ".IdConto = conti.IdConto)"
        TblInput = TblInput & " INNER JOIN progetti ON TabellaRiepilogoProgetti" & NomePc & ".IdProgetto = progetti.ID"

        ' IdMastro is also grouped on so that HAVING can keep only mastro 4. With one IdMastro
        ' left, the result has one row per TitoloBreve.
        TblInput = TblInput & " Group By"
        TblInput = TblInput & " progetti.TitoloBreve,"
        TblInput = TblInput & " conti.IdMastro"
        TblInput = TblInput & " Having (((conti.IdMastro) = 4))"

        ' The literal ZZ Totale fills the title column of the totals row. ORDER BY on the title
        ' then places that row after every title that sorts before it.
        TblInput = TblInput & " UNION SELECT " & """" & "ZZ Totale" & """" & " ,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetPrecedente) AS SBudgetPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".SpesoPrecedente) AS SSpesoPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".DonorPrecedente) AS SDonorPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".OngPrecedente) AS SOngPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".PartnersPrecedente) AS SPartnersPrecedente,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget1) AS SBudget1,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso1) AS SSpeso1,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget2) AS SBudget2,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso2) AS SSpeso2,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget3) AS SBudget3,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso3) AS SSpeso3,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget4) AS SBudget4,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso4) AS SSpeso4,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget5) AS SBudget5,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso5) AS SSpeso5,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget6) AS SBudget6,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso6) AS SSpeso6,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget7) AS SBudget7,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso7) AS SSpeso7,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget8) AS SBudget8,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso8) AS SSpeso8,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget9) AS SBudget9,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso9) AS SSpeso9,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget10) AS SBudget10,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso10) AS SSpeso10,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget11) AS SBudget11,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso11) AS SSpeso11,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Budget12) AS SBudget12,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".Speso12) AS SSpeso12,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetAnno) AS SBudgetAnno,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoDonor) AS SBudgetAnnoDonor,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoOng) AS SBudgetAnnoOng,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoPartners) AS SBudgetAnnoPartners,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".SpesoAnno) AS SSpesoAnno,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".SpesoResiduo) AS SSpesoResiduo,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturo) AS SBudgetFuturo,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".SpesoFuturo) AS SSpesoFuturo,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoDonor) AS SBudgetFuturoDonor,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoONG) AS SBudgetFuturoONG,"
        TblInput = TblInput & " Sum(TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoPartners) As SBudgetFuturoPartners"
        ' This branch joins only conti, so its totals also include mastro-4 rows that have no
        ' matching project.
        TblInput = TblInput & " FROM TabellaRiepilogoProgetti" & NomePc & " " & " INNER JOIN conti ON TabellaRiepilogoProgetti" & NomePc & ".IdConto = conti.IdConto"
        TblInput = TblInput & " Having (((conti.IdMastro) = 4))"
        ' In a UNION the ORDER BY applies to the combined result of both branches.
        TblInput = TblInput & " ORDER BY progetti.TitoloBreve"

        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = TblInput


        ' Kept so Crea_Excel_2b can run exactly this query again for the Tabella2B sheet.
        StringaExportDataGrid2 = Command.CommandText

        Elenco.Clear()

        ' Load reads the whole reader into Elenco, so the command can be disposed straight after.
        Elenco.Load(Command.ExecuteReader)


        Command.Dispose()

        DataGrid2.InitializeLifetimeService()

        ' Wrapping Elenco in a BindingSource gives the grid a source that supports filtering,
        ' which the header cells set next act on.
        Dim bs As BindingSource = New BindingSource(Elenco, Nothing)

        ' The grid is editable only while its data source and header cells are replaced, and it is
        ' locked again after the connection is closed.
        DataGrid2.ReadOnly = False

        DataGrid2.DataSource = bs
        If DataGrid2.DataSource IsNot Nothing Then
            ' Each column's header becomes an auto-filter header cell built from the existing one,
            ' and its cells use a 10.2-pixel Microsoft Sans Serif font.
            For Each c As DataGridViewColumn In DataGrid2.Columns
                c.HeaderCell = _
                    New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = _
                    New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        ' 19 pixels is also the height that F12 restores in the KeyUp handlers.
        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid2.ReadOnly = True

        ' From here on, errors are skipped and execution goes on with the next statement. A
        ' repeated CREATE VIEW, a missing object or a column index past the end therefore leaves
        ' things as they were, without any message.
        On Error Resume Next
        ' Defines a view over the working rows, adding category, ContoReport and NomeConto from
        ' conti after the three id columns. Its order runs from ID at 0, IdProgetto, IdConto,
        ' category, ContoReport and NomeConto (0-5), then IdSedecompetenza and TipoSpesa, the five
        ' Precedente columns at 8-12, Budget1 and Speso1 at 13 and 14, and so on up to Speso12 at
        ' 36, then the year, future and SaldoFin columns up to 48. DataGrid1's index layout below
        ' follows that order.
        sql = "create view Tab2Fianziari" & NomePc & " as( "
        sql = sql & vbCrLf & " SELECT TabellaRiepilogoProgetti" & NomePc & ".ID,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".IdProgetto,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".IdConto,"
        sql = sql + vbCrLf + " conti.category, conti.ContoReport, "
        sql = sql + vbCrLf + " conti.NomeConto,"

        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".IdSedecompetenza, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".TipoSpesa,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetPrecedente,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".SpesoPrecedente, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".DonorPrecedente, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".OngPrecedente,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".PartnersPrecedente, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget1, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso1,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget2, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso2, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget3,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso3, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget4, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso4,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget5, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso5, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget6,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso6, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget7, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso7,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget8, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso8, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget9,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso9 , "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget10, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso10,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget11 , "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso11, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Budget12,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".Speso12 , "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetAnno, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoDonor,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoOng , "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetAnnoPartners, "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".SpesoAnno,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".SpesoResiduo , "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturo,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".SpesoFuturo,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoDonor , "
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoONG,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".BudgetFuturoPartners ,"
        sql = sql & vbCrLf & " TabellaRiepilogoProgetti" & NomePc & ".SaldoFin"

        sql = sql + vbCrLf + " FROM "
        sql = sql + vbCrLf + " TabellaRiepilogoProgetti "
        sql = sql & vbCrLf & " INNER JOIN conti ON TabellaRiepilogoProgetti" & NomePc & ".IdConto = conti.IdConto"
        ' Mastro 4 is excluded here, the opposite of the rows that DataGrid2 sums.
        sql = sql + vbCrLf + " Where (((conti.IdMastro) <> 4))"
        sql = sql + vbCrLf + " ORDER BY conti.category, conti.ContoReport"
        sql = sql + vbCrLf + " )"
        ' Executed on cn, not on cs. Once a view of this name exists, CREATE VIEW raises an error,
        ' which On Error Resume Next skips.
        cn.Execute(sql)
        ' DataGrid1 is filled from the object named here, which is given to the command as its
        ' whole text.
        tblinput1 = "Tab2BFinanziari" & NomePc

        Apri_Cs()
        Elenco1 = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = tblinput1
        Dim bs1 As BindingSource = New BindingSource(Elenco1, Nothing)

        ' The name is stored for the export, which opens it as an ADODB source.
        StringaExportDataGrid1 = Command.CommandText
        Elenco1.Clear()
        Elenco1.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs1

        If DataGrid1.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True
        On Error Resume Next

        ' The loop from column 1 further down sets width 70 and right alignment on these same
        ' columns again, so its values are the ones that remain.
        For i = 8 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Width = 80
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' Column 0 is the project title, the only text column, so it gets the widest width.
        DataGrid2.Columns(0).Width = 200
        DataGrid2.Columns(0).HeaderText = "Progetto "

        ' Columns 1-5 hold the figures for years before the chosen one: budget, spending, then the
        ' donor, ONG and other-partner shares, in the SELECT's order.
        i = 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + "Per.Prec."

        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Spese " + vbNewLine + "Per.Prec."

        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Donor" + vbNewLine + "Per.Prec."

        i = i + 1
        DataGrid2.Columns(i).HeaderText = " ONG " + vbNewLine + "Per.Prec."

        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Altri" + vbNewLine + "Per.Prec."

        ' This loop fixes width 70 and right alignment for every numeric column, from 1 to 40; the
        ' title column keeps its 200.
        For i = 1 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Width = 70
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i

        ' Columns 6-29 alternate budget and spending from January to December. Month m's budget is
        ' at index 6 + 2(m-1) and its spending at the next index; for example, May (m = 5) is at
        ' 14 and 15.
        i = 6
        DataGrid2.Columns(i).HeaderText = " Budget " + vbNewLine + " Gen"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Spese " + vbNewLine + " Gen "

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + "  Feb"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Feb"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Mar"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Mar"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Apr"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Apr"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Mag"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Mag"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Giu"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Giu"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Lug"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Lug"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Ago"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Ago"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Set"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Set"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Ott"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Ott"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Nov"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Nov"

        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + " Dic"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese  " + vbNewLine + " Dic"

        ' Columns 30-40 follow the SELECT: year budget, its donor, ONG and other shares, year
        ' spending, remainder, then the next-years budget, spending and the three next-years
        ' shares.
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget " + vbNewLine + "Anno"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Anno" + vbNewLine + "Donor"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Anno" + vbNewLine + "  ONG"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Anno" + vbNewLine + " Altri"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Spese" + vbNewLine + "Anno"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = " Spese" + vbNewLine + "Resto"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Budget" + vbNewLine + "Next"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Spese" + vbNewLine + "Next"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Donor" + vbNewLine + "Next"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "ONG" + vbNewLine + "Next"
        i = i + 1
        DataGrid2.Columns(i).HeaderText = "Altri" + vbNewLine + "Next"

        ' Every DataGrid1 column becomes read-only and 18 wide. Then, from index 2 on, columns are
        ' widened to 80 and right-aligned.
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
            DataGrid1.Columns(i).Width = 18
        Next i
        For i = 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Width = 80
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' Following the view's order, indices 0-3 (ID, IdProgetto, IdConto, category) are hidden,
        ' 4 is ContoReport and 5 is NomeConto. Indices 6-7 (IdSedecompetenza, TipoSpesa) are
        ' hidden as well.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).Width = 52
        DataGrid1.Columns(4).HeaderText = "Conto " + vbNewLine + "Report"

        DataGrid1.Columns(5).Width = 180
        DataGrid1.Columns(6).Visible = False
        DataGrid1.Columns(7).Visible = False

        'fino a qua non modificare
        For i = 6 To DataGrid1.Columns.Count - 1
            ' From index 6 on, the width becomes 70, replacing the 80 set above; 4 and 5 keep 52
            ' and 180.
            DataGrid1.Columns(i).Width = 70
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' From index 8 on, only spending columns stay visible. These are 9 (SpesoPrecedente) and
        ' every even index from 14 to 36 (Speso1 to Speso12), because each month's budget sits
        ' just before its spending.
        i = 8
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).HeaderText = " Mov. " + vbNewLine + "Per.Prec."

        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        ' Index 13 is Budget1, so the next caption goes on 14, which is Speso1.
        i = 13
        DataGrid1.Columns(i).Visible = False
        i = i + 1

        DataGrid1.Columns(i).HeaderText = " Mov. " + vbNewLine + " Gen "
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1

        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Feb"
        i = i + 1
        DataGrid1.Columns(i).Visible = False

        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Mar"
        i = i + 1
        DataGrid1.Columns(i).Visible = False

        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Apr"
        i = i + 1
        DataGrid1.Columns(i).Visible = False


        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Mag"
        i = i + 1
        DataGrid1.Columns(i).Visible = False

        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Giu"
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1

        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Lug"
        i = i + 1
        DataGrid1.Columns(i).Visible = False

        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Ago"
        i = i + 1
        DataGrid1.Columns(i).Visible = False

        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Set"
        i = i + 1
        DataGrid1.Columns(i).Visible = False

        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Ott"
        i = i + 1
        DataGrid1.Columns(i).Visible = False

        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Nov"
        i = i + 1
        DataGrid1.Columns(i).Visible = False

        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Mov.  " + vbNewLine + " Dic"
        ' Indices 37-40 are the year budget and its donor, ONG and partner shares, all hidden.
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        ' Indices 41 and 42 are SpesoAnno and SpesoResiduo in the view's order.
        i = i + 1
        DataGrid1.Columns(i).HeaderText = " Mov." + vbNewLine + "Anno"
        i = i + 1
        DataGrid1.Columns(i).HeaderText = " Mov." + vbNewLine + "Resto"
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        ' Index 44 is SpesoFuturo. Index 43 (BudgetFuturo) and 45-48 (the three future shares and
        ' SaldoFin) are hidden.
        i = i + 1
        DataGrid1.Columns(i).HeaderText = " Mov." + vbNewLine + "Next"

        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        i = i + 1
        DataGrid1.Columns(i).Visible = False
        ' Index 49 is one past SaldoFin at 48, the view's last column. It gets this caption only
        ' if the loaded object has a column there; otherwise the error is skipped and nothing
        ' changes.
        i = i + 1
        DataGrid1.Columns(i).HeaderText = "Saldo" + vbNewLine + " Anno "

        ' Called only after every caption, width and visibility above has been set.
        TraduciPFormsCondDG_14.TraduciFormDataGrid_GestioneBudgetPrevisionaleCompleto()

	End Sub
	''' <summary>
	''' Posts one movement row of rrcd20 to the current rrcd1 row, adding dare minus avere by year
	''' and month. Carica_Budget positions rrcd1 on an existing or new row before the call and saves
	''' it afterwards.
	''' </summary>
	Private Sub Aggiorna_Spese_Conto()
		rrcd1.Fields("idconto").Value = rrcd20.Fields("idconto").Value
		rrcd1.Fields("idprogetto").Value = Id_Progetto
		Dim Data_Inizio_Conto As Date
		Dim iii As Double
		Dim z As Double
		' DataTransazionePerMese is read as text: characters 1-2 give the month, characters 4-7
		' give the year, and the day is fixed at 1. For example, 07, one separator and a
		' four-digit year give month 7 of that year. Text in another shape makes CInt throw.
		Data_Inizio_Conto = DateSerial(CInt(Mid(rrcd20.Fields("DataTransazionePerMese").Value, 4, 4)), CInt(Mid(rrcd20.Fields("DataTransazionePerMese").Value, 1, 2)), 1)
		z = Month(Data_Inizio_Conto)
		iii = 1
		' CDbl throws if Anno.Text is not a number. The three year tests exclude each other, so
		' each movement lands in exactly one of the earlier, future or current-year totals.
		If Year(Data_Inizio_Conto) < CDbl(Anno.Text) Then
			' Each sum starts from the row's current value, so the target fields must already hold
			' numbers. Only Aggiorna_Budget_Conto replaces nulls with 0.
			rrcd1.Fields("SpesoPrecedente").Value = rrcd1.Fields("SpesoPrecedente").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
		End If 
		If Year(Data_Inizio_Conto) > CDbl(Anno.Text) Then
			rrcd1.Fields("SpesoFuturo").Value = rrcd1.Fields("SpesoFuturo").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
		End If 
		If Year(Data_Inizio_Conto) = CDbl(Anno.Text) Then
			rrcd1.Fields("SpesoAnno").Value = rrcd1.Fields("SpesoAnno").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
			' Month m adds to Speso m. For example, a March movement with dare 500 and avere 120
			' adds 380 to Speso3 as well as to SpesoAnno.
			Select Case Month(Data_Inizio_Conto)
				Case 1
					rrcd1.Fields("Speso1").Value = rrcd1.Fields("Speso1").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 2
					rrcd1.Fields("Speso2").Value = rrcd1.Fields("Speso2").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 3
					rrcd1.Fields("Speso3").Value = rrcd1.Fields("Speso3").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 4
					rrcd1.Fields("Speso4").Value = rrcd1.Fields("Speso4").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 5
					rrcd1.Fields("Speso5").Value = rrcd1.Fields("Speso5").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 6
					rrcd1.Fields("Speso6").Value = rrcd1.Fields("Speso6").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 7
					rrcd1.Fields("Speso7").Value = rrcd1.Fields("Speso7").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 8
					rrcd1.Fields("Speso8").Value = rrcd1.Fields("Speso8").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 9
					rrcd1.Fields("Speso9").Value = rrcd1.Fields("Speso9").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 10
					rrcd1.Fields("Speso10").Value = rrcd1.Fields("Speso10").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 11
					rrcd1.Fields("Speso11").Value = rrcd1.Fields("Speso11").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
				Case 12
					rrcd1.Fields("Speso12").Value = rrcd1.Fields("Speso12").Value + (rrcd20.Fields("dare").Value - rrcd20.Fields("avere").Value)
			End Select
		End If 
	End Sub
	''' <summary>
	''' Spreads one planned activity line of rrcd20 over Durata months, starting at the month of
	''' StartDate. For every one of those months it adds the line's full converted amount,
	''' QuantitaBudget × PrezzoBudget / Tasso, to the earlier, current or future year fields of the
	''' current rrcd1 row.
	''' </summary>
	Private Sub Aggiorna_Budget_Conto()
		Dim iii As Double
		Dim z As Double
		Dim Data_Inizio_Conto As Date
		' A line without a start date, duration or rate is skipped entirely. The row then keeps
		' its fields as they are, including nulls on a freshly added row, and Carica_Budget still
		' saves it.
		If IsNt(rrcd20.Fields("StartDate").Value) = True Then Exit Sub
		If IsNt(rrcd20.Fields("Durata").Value) = True Then Exit Sub
		If IsNt(rrcd20.Fields("Tasso").Value) = True Then Exit Sub

		' Every accumulator that is null becomes 0, so the additions below and in
		' Aggiorna_Spese_Conto work on numbers. The working table's columns allow nulls and have
		' no defaults.
		If IsNt(rrcd1.Fields("BudgetPrecedente").Value) = True Then rrcd1.Fields("BudgetPrecedente").Value = 0
		If IsNt(rrcd1.Fields("SpesoPrecedente").Value) = True Then rrcd1.Fields("SpesoPrecedente").Value = 0
		If IsNt(rrcd1.Fields("DonorPrecedente").Value) = True Then rrcd1.Fields("DonorPrecedente").Value = 0
		If IsNt(rrcd1.Fields("OngPrecedente").Value) = True Then rrcd1.Fields("OngPrecedente").Value = 0
		If IsNt(rrcd1.Fields("PartnersPrecedente").Value) = True Then rrcd1.Fields("PartnersPrecedente").Value = 0

		If IsNt(rrcd1.Fields("BudgetAnno").Value) = True Then rrcd1.Fields("BudgetAnno").Value = 0
		If IsNt(rrcd1.Fields("SpesoAnno").Value) = True Then rrcd1.Fields("SpesoAnno").Value = 0
		If IsNt(rrcd1.Fields("BudgetAnnoDonor").Value) = True Then rrcd1.Fields("BudgetAnnoDonor").Value = 0
		If IsNt(rrcd1.Fields("BudgetAnnoOng").Value) = True Then rrcd1.Fields("BudgetAnnoOng").Value = 0
		If IsNt(rrcd1.Fields("BudgetAnnoPartners").Value) = True Then rrcd1.Fields("BudgetAnnoPartners").Value = 0
		If IsNt(rrcd1.Fields("SpesoResiduo").Value) = True Then rrcd1.Fields("SpesoResiduo").Value = 0

		If IsNt(rrcd1.Fields("SaldoFin").Value) = True Then rrcd1.Fields("SaldoFin").Value = 0

		If IsNt(rrcd1.Fields("Budget1").Value) = True Then rrcd1.Fields("Budget1").Value = 0
		If IsNt(rrcd1.Fields("Budget2").Value) = True Then rrcd1.Fields("Budget2").Value = 0
		If IsNt(rrcd1.Fields("Budget3").Value) = True Then rrcd1.Fields("Budget3").Value = 0
		If IsNt(rrcd1.Fields("Budget4").Value) = True Then rrcd1.Fields("Budget4").Value = 0
		If IsNt(rrcd1.Fields("Budget5").Value) = True Then rrcd1.Fields("Budget5").Value = 0
		If IsNt(rrcd1.Fields("Budget6").Value) = True Then rrcd1.Fields("Budget6").Value = 0
		If IsNt(rrcd1.Fields("Budget7").Value) = True Then rrcd1.Fields("Budget7").Value = 0
		If IsNt(rrcd1.Fields("Budget8").Value) = True Then rrcd1.Fields("Budget8").Value = 0
		If IsNt(rrcd1.Fields("Budget9").Value) = True Then rrcd1.Fields("Budget9").Value = 0
		If IsNt(rrcd1.Fields("Budget10").Value) = True Then rrcd1.Fields("Budget10").Value = 0
		If IsNt(rrcd1.Fields("Budget11").Value) = True Then rrcd1.Fields("Budget11").Value = 0
		If IsNt(rrcd1.Fields("Budget12").Value) = True Then rrcd1.Fields("Budget12").Value = 0

		If IsNt(rrcd1.Fields("Speso1").Value) = True Then rrcd1.Fields("Speso1").Value = 0
		If IsNt(rrcd1.Fields("Speso2").Value) = True Then rrcd1.Fields("Speso2").Value = 0
		If IsNt(rrcd1.Fields("Speso3").Value) = True Then rrcd1.Fields("Speso3").Value = 0
		If IsNt(rrcd1.Fields("Speso4").Value) = True Then rrcd1.Fields("Speso4").Value = 0
		If IsNt(rrcd1.Fields("Speso5").Value) = True Then rrcd1.Fields("Speso5").Value = 0
		If IsNt(rrcd1.Fields("Speso6").Value) = True Then rrcd1.Fields("Speso6").Value = 0
		If IsNt(rrcd1.Fields("Speso7").Value) = True Then rrcd1.Fields("Speso7").Value = 0
		If IsNt(rrcd1.Fields("Speso8").Value) = True Then rrcd1.Fields("Speso8").Value = 0
		If IsNt(rrcd1.Fields("Speso9").Value) = True Then rrcd1.Fields("Speso9").Value = 0
		If IsNt(rrcd1.Fields("Speso10").Value) = True Then rrcd1.Fields("Speso10").Value = 0
		If IsNt(rrcd1.Fields("Speso11").Value) = True Then rrcd1.Fields("Speso11").Value = 0
		If IsNt(rrcd1.Fields("Speso12").Value) = True Then rrcd1.Fields("Speso12").Value = 0

		If IsNt(rrcd1.Fields("BudgetFuturo").Value) = True Then rrcd1.Fields("BudgetFuturo").Value = 0
		If IsNt(rrcd1.Fields("BudgetFuturoDonor").Value) = True Then rrcd1.Fields("BudgetFuturoDonor").Value = 0
		If IsNt(rrcd1.Fields("BudgetFuturoONG").Value) = True Then rrcd1.Fields("BudgetFuturoONG").Value = 0
		If IsNt(rrcd1.Fields("BudgetFuturoPartners").Value) = True Then rrcd1.Fields("BudgetFuturoPartners").Value = 0
		If IsNt(rrcd1.Fields("SpesoFuturo").Value) = True Then rrcd1.Fields("SpesoFuturo").Value = 0

		rrcd1.Fields("idconto").Value = rrcd20.Fields("idconto").Value
		rrcd1.Fields("idprogetto").Value = Id_Progetto
		' Rebuilding the date with DateSerial keeps the year, month and day of StartDate and drops
		' any time part.
		Data_Inizio_Conto = DateSerial(Year(rrcd20.Fields("StartDate").Value), Month(rrcd20.Fields("StartDate").Value), Day(rrcd20.Fields("StartDate").Value))
		z = Month(Data_Inizio_Conto)
		' iii is the last month index counted from the start month, so the loop runs Durata times.
		' For example, start month 11 with Durata 4 runs jjj2 from 11 to 14. A Durata of 0 or less
		' makes iii smaller than z, so nothing is added.
		iii = (rrcd20.Fields("Durata").Value + z) - 1
		Dim jjj2 As Double
		jjj2 = z
		Do While jjj2 <= iii
			' The year is tested again on each pass because the date moves on by one month per
			' pass. With start month 11 in year Anno and Durata 4, months 11 and 12 go to
			' Budget11, Budget12 and BudgetAnno, and the next two months fall in the following
			' year and go to BudgetFuturo.
			If Year(Data_Inizio_Conto) < CDbl(Anno.Text) Then
				' Example: QuantitaBudget 2, PrezzoBudget 150 and Tasso 1.5 give 200 per month, so
				' 800 over four months. idRisorsa 3, 4 and 5 also add to the donor, ONG and
				' partner share; any other value counts only in the total.
				rrcd1.Fields("BudgetPrecedente").Value = rrcd1.Fields("BudgetPrecedente").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 3 Then rrcd1.Fields("DonorPrecedente").Value = rrcd1.Fields("DonorPrecedente").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 4 Then rrcd1.Fields("OngPrecedente").Value = rrcd1.Fields("OngPrecedente").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 5 Then rrcd1.Fields("PartnersPrecedente").Value = rrcd1.Fields("PartnersPrecedente").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
			End If 
			If Year(Data_Inizio_Conto) > CDbl(Anno.Text) Then
				rrcd1.Fields("BudgetFuturo").Value = rrcd1.Fields("BudgetFuturo").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 3 Then rrcd1.Fields("BudgetFuturoDonor").Value = rrcd1.Fields("BudgetFuturoDonor").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 4 Then rrcd1.Fields("BudgetFuturoONG").Value = rrcd1.Fields("BudgetFuturoONG").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 5 Then rrcd1.Fields("BudgetFuturoPartners").Value = rrcd1.Fields("BudgetFuturoPartners").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
			End If 
			If Year(Data_Inizio_Conto) = CDbl(Anno.Text) Then
				rrcd1.Fields("BudgetAnno").Value = rrcd1.Fields("BudgetAnno").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 3 Then rrcd1.Fields("BudgetAnnoDonor").Value = rrcd1.Fields("BudgetAnnoDonor").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 4 Then rrcd1.Fields("BudgetAnnoOng").Value = rrcd1.Fields("BudgetAnnoOng").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				If rrcd20.Fields("idRisorsa").Value = 5 Then rrcd1.Fields("BudgetAnnoPartners").Value = rrcd1.Fields("BudgetAnnoPartners").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				Select Case Month(Data_Inizio_Conto)
					Case 1
						rrcd1.Fields("Budget1").Value = rrcd1.Fields("Budget1").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 2
						rrcd1.Fields("Budget2").Value = rrcd1.Fields("Budget2").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 3
						rrcd1.Fields("Budget3").Value = rrcd1.Fields("Budget3").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 4
						rrcd1.Fields("Budget4").Value = rrcd1.Fields("Budget4").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 5
						rrcd1.Fields("Budget5").Value = rrcd1.Fields("Budget5").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 6
						rrcd1.Fields("Budget6").Value = rrcd1.Fields("Budget6").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 7
						rrcd1.Fields("Budget7").Value = rrcd1.Fields("Budget7").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 8
						rrcd1.Fields("Budget8").Value = rrcd1.Fields("Budget8").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 9
						rrcd1.Fields("Budget9").Value = rrcd1.Fields("Budget9").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 10
						rrcd1.Fields("Budget10").Value = rrcd1.Fields("Budget10").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 11
						rrcd1.Fields("Budget11").Value = rrcd1.Fields("Budget11").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
					Case 12
						rrcd1.Fields("Budget12").Value = rrcd1.Fields("Budget12").Value + ((rrcd20.Fields("QuantitaBudget").Value * rrcd20.Fields("PrezzoBudget").Value) / rrcd20.Fields("Tasso").Value)
				End Select
			End If 
			' DateSerial turns month 13 into January of the next year, which is how the year moves
			' on. A day beyond the next month's length rolls over as well; for example, day 31
			' with month 4 gives 1 May.
			Data_Inizio_Conto = DateSerial(Year(Data_Inizio_Conto), Month(Data_Inizio_Conto) + 1, Day(Data_Inizio_Conto))
			jjj2 = jjj2 + 1
		Loop 
	End Sub
	''' <summary>
	''' Rebuilds the figures for the project in Id_Progetto and the year in Anno in three passes
	''' over the working table: budget lines, then movements, then derived totals. It then reloads
	''' the grids.
	''' </summary>
	Private Sub Carica_Budget()
		' Without a project or a year, nothing is computed and the grids are not reloaded.
		If IsNt(Id_Progetto) = True Then Exit Sub
		If IsNt(Anno.Text) = True Then Exit Sub

        ' Sent on every call. All money columns are nullable Decimal(18,2), so rows added through
        ' ADODB start with nulls until Aggiorna_Budget_Conto sets them to 0.
        sql = "CREATE TABLE [" & "TabellaRiepilogoProgetti" & NomePc & "] ("
        sql = sql & vbCrLf & "[ID] int NOT NULL,"
        sql = sql & vbCrLf & "[IdProgetto] int NULL,"
        sql = sql & vbCrLf & "[IdConto] int NULL,"
        sql = sql & vbCrLf & "[IdSedecompetenza] int NULL,"
        sql = sql & vbCrLf & "[TipoSpesa] int NULL,"
        sql = sql & vbCrLf & "[BudgetPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[SpesoPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[DonorPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[OngPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[PartnersPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget1] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso1] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget2] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso2] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget3] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso3] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget4] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso4] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget5] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso5] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget6] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso6] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget7] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso7] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget8] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso8] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget9] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso9] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget10] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso10] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget11] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso11] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Budget12] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Speso12] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BudgetAnno] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BudgetAnnoDonor] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BudgetAnnoOng] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BudgetAnnoPartners] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[SpesoAnno] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[SpesoResiduo] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BudgetFuturo] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[SpesoFuturo] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BudgetFuturoDonor] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BudgetFuturoONG] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BudgetFuturoPartners] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[FondiInviatiPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[FondiRicevutiPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[ApportoOngPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[ApportoPartnersPrecedente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[FondiDaRicevere] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[SaldoFin] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[IdDonor] int NULL"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)

        ' Budget lines are the progettidettaglioattività rows whose idproposta equals the project
        ' id, which is concatenated into the SQL as text.
        TblInput = "select * from progettidettaglioattività where idproposta = " & Id_Progetto
		rrcd20.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The working table is opened by name as a keyset recordset with pessimistic locking, so
        ' rows can be filtered, added, updated and requeried one by one.
        rrcd1.Open("TabellaRiepilogoProgetti" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rrcd20.EOF Then

            ' MoveLast before reading RecordCount lets the keyset count every row. The step is
            ' Maximum divided by that count, and MoveFirst rewinds for the loop. An empty result
            ' leaves Passi at its previous value.
            rrcd20.MoveLast()
            Passo_attuale = 0
            Passi = ProgressBar1.Maximum / rrcd20.RecordCount
            ProgressBar1.Value = 0
            rrcd20.MoveFirst()
        End If
        Do While Not rrcd20.EOF

            ' The working rows are filtered to the current account. At EOF a new row is started;
            ' otherwise the first matching row is reused. The filter ignores the project, so a row
            ' already present for this account is reused and gets the current Id_Progetto.
            rrcd1.Filter = " idconto = " & rrcd20.Fields("idconto").Value
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
            Else
                rrcd1.MoveFirst()
            End If 

            Aggiorna_Budget_Conto()
            ' Update saves the row, and Requery refreshes the recordset so that a later line with
            ' the same account finds this row through its filter. All budget lines of one account
            ' therefore add into one row.
            rrcd1.Update()
            rrcd1.Requery()

            ' The running position is capped at Maximum before it is assigned, because a
            ' ProgressBar value above Maximum throws.
            If IsNt(Passi) = False Then
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = ProgressBar1.Maximum

                End If

                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            rrcd20.MoveNext()

        Loop
        rrcd20.Close()
        rrcd1.Requery()
        ' Movements come from EstraiDatiTabella2B, opened by name. No condition on project or year
        ' is added here.
        TblInput = "EstraiDatiTabella2B"
        rrcd20.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then

            rrcd20.MoveLast()
            Passo_attuale = 0

            ' With one record, the bar is set to half and Passi stays 1. Otherwise, Passi becomes
            ' Maximum divided by the count; for example, 100 / 4 gives 25. In either case the bar
            ' is reset to 0 just after.
            Passi = rrcd20.RecordCount
            If Passi = 1 Then
                ProgressBar1.Value = ProgressBar1.Maximum / 2
            Else
                ProgressBar1.Value = ProgressBar1.Maximum / Passi
                Passi = ProgressBar1.Maximum / Passi
            End If
            rrcd20.MoveFirst()
        End If
        ProgressBar1.Value = 0
        Do While rrcd20.EOF = False


            ' The same find-or-add on idconto as in the budget pass, so a movement lands on the
            ' row that pass made for its account, if there is one.
            rrcd1.Filter = " idconto = " & rrcd20.Fields("idconto").Value
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
            Else
                rrcd1.MoveFirst()
            End If

            Aggiorna_Spese_Conto()
            rrcd1.Update()
            rrcd1.Requery()
            If IsNt(Passi) = False Then
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = ProgressBar1.Maximum

                End If

                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            rrcd20.MoveNext()
        Loop 
        ' The third pass walks the working table after a Requery. It moves the progress bar once
        ' before the loop, using the same one-record rule as above, and does not move it inside
        ' the loop.
        rrcd1.Requery()
        If Not rrcd1.EOF Then

            rrcd1.MoveLast()
            Passo_attuale = 0

            Passi = rrcd1.RecordCount
            If Passi = 1 Then
                ProgressBar1.Value = ProgressBar1.Maximum / 2
            Else
                ProgressBar1.Value = ProgressBar1.Maximum / Passi
                Passi = ProgressBar1.Maximum / Passi
            End If

            If IsNt(Passi) = False Then
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = ProgressBar1.Maximum

                End If

                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            rrcd1.MoveFirst()
        End If
        Do While rrcd1.EOF = False

            With rrcd1
                ' Order matters, because SpesoResiduo is written first and then used for
                ' SpesoFuturo. Example: BudgetPrecedente 1000, BudgetAnno 600, BudgetFuturo 400,
                ' SpesoPrecedente 900 and SpesoAnno 450 give SpesoResiduo 150, SpesoFuturo
                ' 1000+600+400-900-450-150 = 500, and SaldoFin 1350.
                .Fields("SpesoResiduo").Value = .Fields("BudgetAnno").Value - .Fields("SpesoAnno").Value
                ' Since SpesoResiduo equals BudgetAnno - SpesoAnno, this comes down to
                ' BudgetPrecedente + BudgetFuturo - SpesoPrecedente. It replaces the future
                ' spending summed from movements in the second pass.
                .Fields("SpesoFuturo").Value = .Fields("BudgetPrecedente").Value + .Fields("BudgetAnno").Value + .Fields("BudgetFuturo").Value - .Fields("SpesoPrecedente").Value - .Fields("SpesoAnno").Value - .Fields("SpesoResiduo").Value
                .Fields("SaldoFin").Value = .Fields("SpesoPrecedente").Value + .Fields("SpesoAnno").Value


                .Update()
            End With 

            rrcd1.MoveNext()
        Loop 
        ' Opening an ADODB recordset that is already open raises an error, so both module-level
        ' recordsets are closed before anything opens them again.
        rrcd1.Close()

        rrcd20.Close()
        On Error Resume Next
        On Error Resume Next
        On Error Resume Next
        On Error Resume Next
        ' The grids are reloaded after each project, so a run started from Anno rebuilds them once
        ' per project.
        Ridimensiona_riepilogo()
        ProgressBar1.Visible = False

    End Sub
    ''' <summary>
    ''' Export runs only when a project and a year are set, the same guard that Carica_Budget uses.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(Id_Progetto) = True Then Exit Sub
        If IsNt(Anno.Text) = True Then Exit Sub
		Crea_Excel_2b()
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Captions are translated first, and then both grids are loaded while the form opens.
	''' </summary>
	Private Sub GestioneBudgetPrevisionaleCompleto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormGestioneBudgetPrevisionaleCompleto()
        On Error Resume Next
        On Error Resume Next

        Ridimensiona_riepilogo()

    End Sub
	''' <summary>
	''' Both grids follow the form width less 29 pixels. Label36 is placed at the top-left corner
	''' and stretched to the full width, keeping its height.
	''' </summary>
	Private Sub GestioneBudgetPrevisionaleCompleto_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 29
        DataGrid2.Width = Me.Width - 29
        Label36.Width = Me.Width
        Label36.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
	End Sub
	''' <summary>
	''' Back_Form runs when the form closes, and any error it raises is ignored.
	''' </summary>
	Private Sub GestioneBudgetPrevisionaleCompleto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		On Error Resume Next
		Back_Form()
	End Sub
	''' <summary>
	''' Opens the Tabella2B.xlsx template from NomeFolderTemp in a visible Excel. It fills sheet
	''' Tabella2B from DataGrid2's query and sheet Tabella2Bfin from DataGrid1's source, each with
	''' titles in rows 1-3, captions in row 6 and data from A7, and then saves the workbook through
	''' SalvaXls under the name Previsionale.
	''' </summary>
	Private Sub Crea_Excel_2b()
		Dim riga As Integer
		Dim t As Integer
		Dim A As Integer
		Dim i As Short
		Dim z As Short
		Dim jjj As Short
		Dim xxx As Single
		Dim nomefile As String
        Dim somma, Stringa As String

        GetExcel(NomeFolderTemp & "\Tabella2B.xlsx")
		MyXl.Application.Visible = True
		FocusSheet("Tabella2B")
		' Selecting every cell first makes the two font blocks below apply to the whole sheet; the
		' second block also sets the size to 8.
		MyXl.Application.Cells.Select()
		xlSheet.Range("A1").Activate()
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With 
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Size = 8
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With 
		ProgressBar1.Value = 0
		' E1 and F1 hold the year and the title; E2 and E3 hold the start and end dates taken from
		' the form.
		MyXl.Application.Cells(1, 5).Value = "Anno " & Anno.Text
		MyXl.Application.Cells(1, 6).Value = "Riepilogo Generale Previsionale"
		MyXl.Application.Cells(2, 5).Value = "Data Inizio " & DataInizio.Text
		MyXl.Application.Cells(3, 5).Value = " Data fine " & DataFine.Text

		' Excel columns start at 1, so grid index i goes to column i + 1. The captions follow
		' DataGrid2's 41 columns, but the loop runs up to DataGrid1's last index, and indices
		' above 40 reach the empty Case Else.
		jjj = DataGrid1.Columns.Count - 1
		For i = 0 To jjj
			Select Case i
				Case 0
					MyXl.Application.Cells(6, i + 1).Value = "Peogetto "

				Case 1
					MyXl.Application.Cells(6, i + 1).Value = "Budget Anni prec."

				Case 2
					MyXl.Application.Cells(6, i + 1).Value = " Spese Anni Prec."

				Case 3
					MyXl.Application.Cells(6, i + 1).Value = "Quota DonorAnni Prec."

				Case 4
					MyXl.Application.Cells(6, i + 1).Value = "Quota ONG Anni Prec."

				Case 5
					MyXl.Application.Cells(6, i + 1).Value = "Quota AltriAnni Prec."

				Case 6
					MyXl.Application.Cells(6, i + 1).Value = " Budget  Gen"

				Case 7
					MyXl.Application.Cells(6, i + 1).Value = " Spese  Gen "

				Case 8
					MyXl.Application.Cells(6, i + 1).Value = "Budget   Feb"

				Case 9
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Feb"

				Case 10
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Mar"

				Case 11
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Mar"

				Case 12
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Apr"

				Case 13
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Apr"

				Case 14
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Mag"

				Case 15
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Mag"

				Case 16
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Giu"

				Case 17
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Giu"

				Case 18
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Lug"

				Case 19
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Lug"

				Case 20
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Ago"

				Case 21
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Ago"

				Case 22
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Set"

				Case 23
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Set"

				Case 24
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Ott"

				Case 25
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Ott"

				Case 26
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Nov"

				Case 27
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Nov"

				Case 28
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Dic"

				Case 29
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Dic"

				Case 30
					MyXl.Application.Cells(6, i + 1).Value = "Budget Anno"

				Case 31
					MyXl.Application.Cells(6, i + 1).Value = "Quota  Anno Donor"

				Case 32
					MyXl.Application.Cells(6, i + 1).Value = "Quota  Anno ONG"
				Case 33
					MyXl.Application.Cells(6, i + 1).Value = "Quota  Anno Altri"
				Case 34
					MyXl.Application.Cells(6, i + 1).Value = " SpeseAnno"
				Case 35
					MyXl.Application.Cells(6, i + 1).Value = " SpeseResto"
				Case 36
					MyXl.Application.Cells(6, i + 1).Value = "BudgetNext"
				Case 37
					MyXl.Application.Cells(6, i + 1).Value = "SpeseNext"
				Case 38
					MyXl.Application.Cells(6, i + 1).Value = "Quota DonorNext"

				Case 39
					MyXl.Application.Cells(6, i + 1).Value = "Quota ONGNext"

				Case 40
					MyXl.Application.Cells(6, i + 1).Value = "Quota AltriNext"


				Case Else

			End Select
		Next i
        ' From here on, errors are skipped. An empty DataGrid2 jumps straight to saving, so
        ' neither sheet receives data and the second sheet gets no captions.
        On Error Resume Next
        If DataGrid2.Rows.Count = 0 Then GoTo Ok2
		' The stored SQL is run again on cn through ADODB instead of reading the grid. The sheet
		' therefore shows the table as it is at export time, in the query's column order.
		rrcd1.Open(StringaExportDataGrid2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


		MyXl.Application.Visible = True
		MyXl.Application.Cells.Select()

		xlSheet.Range("A7").Activate()

		' CopyFromRecordset writes every row starting at A7, without field names, so the captions
		' in row 6 are the only headers.
		xlSheet.Range("A7").CopyFromRecordset(rrcd1)
		' rrcd1 is closed so it can be opened again for the second sheet.
		rrcd1.Close()

		' The same selection and font setup is repeated for sheet Tabella2Bfin.
		FocusSheet("Tabella2Bfin")
		MyXl.Application.Cells.Select()
		xlSheet.Range("A1").Activate()
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With 
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Size = 8
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With 
		ProgressBar1.Value = 0
		MyXl.Application.Cells(1, 5).Value = "Anno " & Anno.Text
		' The second sheet's title adds Nome_Azienda, and its first caption cell is left empty.
		MyXl.Application.Cells(1, 6).Value = "Riepilogo Generale Previsionale " & Nome_Azienda
        i = DataGrid1.Columns.Count - 1
        i = 0
		Do While i <= DataGrid1.Columns.Count - 1
			Select Case i
				Case 0
					MyXl.Application.Cells(6, i + 1).Value = ""

				Case 1
					MyXl.Application.Cells(6, i + 1).Value = "Budget Anni prec."

				Case 2
					MyXl.Application.Cells(6, i + 1).Value = " Spese Anni Prec."

				Case 3
					MyXl.Application.Cells(6, i + 1).Value = "Quota DonorAnni Prec."

				Case 4
					MyXl.Application.Cells(6, i + 1).Value = "Quota ONG Anni Prec."

				Case 5
					MyXl.Application.Cells(6, i + 1).Value = "Quota AltriAnni Prec."

				Case 6
					MyXl.Application.Cells(6, i + 1).Value = " Budget  Gen"

				Case 7
					MyXl.Application.Cells(6, i + 1).Value = " Spese  Gen "

				Case 8
					MyXl.Application.Cells(6, i + 1).Value = "Budget   Feb"

				Case 9
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Feb"

				Case 10
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Mar"

				Case 11
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Mar"

				Case 12
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Apr"

				Case 13
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Apr"

				Case 14
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Mag"

				Case 15
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Mag"

				Case 16
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Giu"

				Case 17
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Giu"

				Case 18
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Lug"

				Case 19
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Lug"

				Case 20
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Ago"

				Case 21
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Ago"

				Case 22
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Set"

				Case 23
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Set"

				Case 24
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Ott"

				Case 25
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Ott"

				Case 26
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Nov"

				Case 27
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Nov"

				Case 28
					MyXl.Application.Cells(6, i + 1).Value = "Budget  Dic"

				Case 29
					MyXl.Application.Cells(6, i + 1).Value = "Spese   Dic"

				Case 30
					MyXl.Application.Cells(6, i + 1).Value = "Budget Anno"

				Case 31
					MyXl.Application.Cells(6, i + 1).Value = "Quota  Anno Donor"

				Case 32
					MyXl.Application.Cells(6, i + 1).Value = "Quota  Anno ONG"
				Case 33
					MyXl.Application.Cells(6, i + 1).Value = "Quota  Anno Altri"
				Case 34
					MyXl.Application.Cells(6, i + 1).Value = " SpeseAnno"
				Case 35
					MyXl.Application.Cells(6, i + 1).Value = " SpeseResto"
				Case 36
					MyXl.Application.Cells(6, i + 1).Value = "BudgetNext"
				Case 37
					MyXl.Application.Cells(6, i + 1).Value = "SpeseNext"
				Case 38
					MyXl.Application.Cells(6, i + 1).Value = "Quota DonorNext"

				Case 39
					MyXl.Application.Cells(6, i + 1).Value = "Quota ONGNext"

				Case 40
					MyXl.Application.Cells(6, i + 1).Value = "Quota AltriNext"


				Case Else

			End Select
            i = i + 1
        Loop
        On Error Resume Next
        ' An empty DataGrid1 skips only the second sheet's data, because its captions have already
        ' been written.
        If DataGrid1.Rows.Count = 0 Then GoTo Ok2
        ' The object name stored in StringaExportDataGrid1 is opened directly as the recordset
        ' source.
        rrcd1.Open(StringaExportDataGrid1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        MyXl.Application.Visible = True
        MyXl.Application.Cells.Select()

        xlSheet.Range("A7").Activate()

        xlSheet.Range("A7").CopyFromRecordset(rrcd1)
        rrcd1.Close()
' The normal path and both empty-grid jumps end here, so the workbook is saved and the cursor
' restored whenever the export gets this far.
Ok2:
        nomefile = "Previsionale"
        SalvaXls(nomefile)
        Cursor = Cursors.Default
        Exit Sub
        Resume Ok2
    End Sub
    ''' <summary>
    ''' Errors are ignored, and only F12 has an effect; other keys leave the grid as it is.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If
    End Sub
    ''' <summary>
    ''' The same F12 reset for DataGrid1, matching the 19-pixel row template set when the grid is
    ''' loaded.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        End If
    End Sub

#Region "Traduzione Lingua"
    ''' <summary>
    ''' Sets button and label captions from Id_LinguaClient. EN, ES, PO and FR have their own texts;
    ''' any other value, including an unset one, falls to the Italian texts. Label1 and Label6 get
    ''' the same text in every language.
    ''' </summary>
    Private Sub TraduciFormGestioneBudgetPrevisionaleCompleto()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "Export to Excel"
                Label1.Text = "Year to be processed"
                Label36.Text = "Work in Progress"
                Label5.Text = "Start Date"
                Label6.Text = "Year to be processed"
                Label7.Text = "End Date"
                Label9.Text = "Date extension"
            Case "ES"
                Command1.Text = "Exportar a Excel"
                Label1.Text = "Año a procesar"
                Label36.Text = "Progreso de los proyectos"
                Label5.Text = "Fecha De Inicio"
                Label6.Text = "Año a procesar"
                Label7.Text = "Fecha Final"
                Label9.Text = "Extensión Fecha"
            Case "PO"
                Command1.Text = "Exportar para Excel"
                Label1.Text = "Ano de processo"
                Label36.Text = "Progresso dos projectos"
                Label5.Text = "Data Inicial"
                Label6.Text = "Ano de processo"
                Label7.Text = "Data Final"
                Label9.Text = "Data de extensão"
            Case "FR"
                Command1.Text = "Exporter vers Excel"
                Label1.Text = "Année de processus"
                Label36.Text = "Avancement des projets"
                Label5.Text = "Date De Début"
                Label6.Text = "Année de processus"
                Label7.Text = "Date de fin"
                Label9.Text = "Date de l'extension"
            Case Else
                Command1.Text = "Esporta in Excel"
                Label1.Text = "Anno da elaborare"
                Label36.Text = "Stato avanzamento progetti"
                Label5.Text = "Data Inizio"
                Label6.Text = "Anno da elaborare"
                Label7.Text = "Data Fine"
                Label9.Text = "Data proroga"
        End Select

    End Sub
#End Region


End Class
