' Lists the cost postings in partitadoppia that are linked to the badge in P_Badge and fall in the
' date range set on M_ConciliaBadge, and lets the user tick some of them and write them out as
' reconciliation records. Ridimensiona builds one of two SELECTs, chosen by Check1: one row per
' posting, or rows grouped by account, group and site. It loads the result into DataGrid1 and
' recomputes the totals. Ticks are written straight to partitadoppia.Seleziona by the click and
' key handlers, which then reload the grid, so the grid always shows the stored ticks.
' Command2_Click may first pick one ticked transaction to take only in part, leaving N_TParz,
' C_SedeParz and Perc for Salvataggio. Salvataggio then appends one TempLgg row per ticked grid
' row, clears the ticks and resets that state.
Partial Friend Class M_ConciliaBadgeCosti
	Inherits System.Windows.Forms.Form
	Public WithEvents E_C As New System.Data.DataTable
	Dim pos As Integer

	''' <summary>
	''' Reused by Ridimensiona for each grid load; it is replaced by cs.CreateCommand every time and
	''' disposed after the reader is consumed.
	''' </summary>
	Dim Command As New SqlClient.SqlCommand
	''' <summary>
	''' First visible row index, saved by the click and key handlers before they change data;
	''' Ridimensiona scrolls back to it after reloading.
	''' </summary>
	Dim PosStart1 As Double
	''' <summary>
	''' Index of the current row, saved together with PosStart1; Ridimensiona reselects this row
	''' after the reload.
	''' </summary>
	Dim PosDgv1 As Double
	''' <summary>
	''' Holds the text of the last query Ridimensiona loaded into the grid.
	''' </summary>
	Private StringaExportDataGrid1 As String

	Dim C_Valuta As Double
	''' <summary>
	''' N_TParz and C_SedeParz are the transaction number and site of the ticked transaction taken
	''' only in part. Command2_Click sets them, Salvataggio reads them and then sets them back to 0.
	''' </summary>
	Dim N_TParz As Double
	''' <summary>
	''' Share of the partial transaction to write, between its computed value and 100. Set in
	''' Command2_Click and applied in Salvataggio.
	''' </summary>
	Dim Perc As Double
	Dim C_SedeParz As Double
	''' <summary>
	''' Amount by which the ticked total overshoots the remaining amount (negative on overshoot);
	''' computed in Command2_Click and negated into Totale by Salvataggio.
	''' </summary>
	Dim Diff As Double
	Dim Totale As Double
	''' <summary>
	''' Recordset opened by ApriRcd and read by Command2_Click. It must be closed before ApriRcd
	''' opens it again.
	''' </summary>
	Dim EC As New ADODB.Recordset
	Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
	'---------------------------------------------------------------------------------------------------------------------
	Private Sub CaricaValori()
		' Single entry point for reloading the grid, used by Load, the Check1 click and
		' Salvataggio.
		Ridimensiona()
	End Sub
	''' <summary>
	''' Rebuilds the query for the current Check1 mode, loads it into a fresh DataTable bound to
	''' DataGrid1, and sets column formats by position. It then translates the labels, recomputes
	''' the totals and restores the scroll and selection saved by the handlers.
	''' </summary>
	Private Sub Ridimensiona()
		Dim dt As DataTable
		Dim bs As BindingSource
		' Unchecked means detail mode: each row keeps its transaction date, number, description
		' and Ref_nr, and carries IDTransazione so a single posting can be ticked.
		If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			sql = "SELECT      "
			sql = sql & vbCrLf & " P.seleziona, "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto, "
			sql = sql & vbCrLf & " p.datatransazione,"
			sql = sql & vbCrLf & " p.numerotransazione,"
			sql = sql & vbCrLf & " p.description,"
			sql = sql & vbCrLf & " p.Ref_nr,"
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " p.idsede,"
			' Costo is deposits minus withdrawals for the row. Storno sums withdrawals minus
			' deposits of postings that PartitaDoppiaRipartizioni links back to this transaction
			' and site, on the same account and group. The CASE turns a NULL Storno (no such
			' postings) into 0, so later Costo - storno arithmetic gets a number. Example: Costo
			' 150 and linked postings withdrawing 40 give Storno 40, so the net is 110.
			sql = sql & vbCrLf & " SUM(P.EuroDepositi - P.EuroPrelievi) AS Costo,"
			sql = sql & vbCrLf & " Case WHEN"
			sql = sql & vbCrLf & "     (SELECT     "
			sql = sql & vbCrLf & "       SUM(PP.EuroPrelievi - PP.EuroDepositi) AS Storno"
			sql = sql & vbCrLf & "       FROM      partitadoppia AS PP "
			sql = sql & vbCrLf & "       INNER JOIN  PartitaDoppiaRipartizioni AS PR ON PP.NumeroTransazione = PR.NumeroTransazione "
			sql = sql & vbCrLf & "                                                       AND PP.IdSede = PR.IdSede"
			sql = sql & vbCrLf & "                     WHERE      (PR.NumeroTransazioneOrigine = P.NumeroTransazione) "
			sql = sql & vbCrLf & "                               AND (PR.IdSedeOrigine = P.IdSede) "
			sql = sql & vbCrLf & "                               AND (PP.IDConto = P.IDConto) "
			sql = sql & vbCrLf & "                               AND (PP.idgruppo = P.idgruppo)"
			sql = sql & vbCrLf & "      ) "
			sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
			sql = sql & vbCrLf & "     (SELECT     "
			sql = sql & vbCrLf & "       SUM(PP.EuroPrelievi - PP.EuroDepositi) AS Storno"
			sql = sql & vbCrLf & "       FROM      partitadoppia AS PP "
			sql = sql & vbCrLf & "       INNER JOIN  PartitaDoppiaRipartizioni AS PR ON PP.NumeroTransazione = PR.NumeroTransazione "
			sql = sql & vbCrLf & "                                                       AND PP.IdSede = PR.IdSede"
			sql = sql & vbCrLf & "                     WHERE      (PR.NumeroTransazioneOrigine = P.NumeroTransazione) "
			sql = sql & vbCrLf & "                               AND (PR.IdSedeOrigine = P.IdSede) "
			sql = sql & vbCrLf & "                               AND (PP.IDConto = P.IDConto) "
			sql = sql & vbCrLf & "                               AND (PP.idgruppo = P.idgruppo)"
			sql = sql & vbCrLf & "      ) "
			sql = sql & vbCrLf & " END AS Storno ,"
			sql = sql & vbCrLf & " P.IDConto, "
			' Inside this branch the test always holds, so IDTransazione is always selected here;
			' DataGrid1_CellMouseClick reads it in detail mode.
			If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then
				sql = sql & vbCrLf & " P.IDTransazione, "
			End If
			sql = sql & vbCrLf & " P.idgruppo "
			sql = sql & vbCrLf & " FROM         "
			sql = sql & vbCrLf & " partitadoppia AS P "
			' conti is joined twice on the same key. Alias c serves the IdMastro filter, and the
			' unaliased copy supplies ContoReport and NomeConto.
			sql = sql & vbCrLf & " INNER JOIN conti AS c ON c.IdConto = P.IDConto"
			sql = sql & vbCrLf & " INNER JOIN  conti ON P.IDConto = conti.IdConto"
			sql = sql & vbCrLf & " INNER JOIN elencosedi E ON P.IdSede = E.IdSede"
			' Only accounts with IdMastro 1 or 4 are kept, and only postings carrying the fixed
			' idprogettorendiconto value used throughout this form.
			sql = sql & vbCrLf & " WHERE     (c.IdMastro = 1 OR c.IdMastro = 4) and idprogettorendiconto = 10000001 "
			' The date filter is added only when both boxes on M_ConciliaBadge are filled. If
			' either is empty, no date limit applies.
			If Not IsNt(M_ConciliaBadge.DataInizio.Text) And Not IsNt(M_ConciliaBadge.DataFine.Text) Then
				sql = sql & vbCrLf & " and datatransazione between " & StringaData(CDate(M_ConciliaBadge.DataInizio.Text))
				sql = sql & vbCrLf & " and " & StringaData(CDate(M_ConciliaBadge.DataFine.Text))
			End If

			' A posting qualifies if any posting of the same transaction and site has the contact
			' id from F_IdBadge, or if it carries the badge text itself. Quotes in P_Badge are
			' doubled to stay inside the literal. Because the match uses LIKE, % or _ in the badge
			' act as wildcards.
			sql = sql & vbCrLf & " AND (EXISTS"
			sql = sql & vbCrLf & "   (SELECT     IDContatto"
			sql = sql & vbCrLf & "       FROM          "
			sql = sql & vbCrLf & "       partitadoppia AS PP"
			sql = sql & vbCrLf & "       WHERE      (IDContatto = " & F_IdBadge(P_Badge) & " ) "
			sql = sql & vbCrLf & "       AND (P.NumeroTransazione = NumeroTransazione) AND (P.IdSede = IdSede))"
			sql = sql & vbCrLf & "       or      (p.badge like '" & Replace(P_Badge, "'", "''") & "' and p.idprogettorendiconto = 10000001)) "
			sql = sql & vbCrLf & " GROUP BY "
			sql = sql & vbCrLf & " P.seleziona, "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto, "
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " p.idconto,"
			sql = sql & vbCrLf & " p.idgruppo,"
			sql = sql & vbCrLf & " p.datatransazione,"
			sql = sql & vbCrLf & " p.numerotransazione,"
			sql = sql & vbCrLf & " p.description,"
			sql = sql & vbCrLf & " p.Ref_nr,"
			sql = sql & vbCrLf & " P.IDTransazione, "
			sql = sql & vbCrLf & " p.idsede"
			sql = sql & vbCrLf & " ORDER BY "
			' The test holds throughout this branch, so detail rows are always ordered by date and
			' transaction number first.
			If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then
				sql = sql & vbCrLf & " p.datatransazione, p.numerotransazione,"
			End If
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto "
		Else
			sql = "SELECT      "
			sql = sql & vbCrLf & " P.seleziona, "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto, "
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " p.idsede,"
			sql = sql & vbCrLf & " SUM(P.EuroDepositi - P.EuroPrelievi) AS Costo,"
			sql = sql & vbCrLf & " Case WHEN"
			sql = sql & vbCrLf & "     (SELECT     "
			sql = sql & vbCrLf & "       SUM(PP.EuroPrelievi - PP.EuroDepositi) AS Storno"
			sql = sql & vbCrLf & "       FROM      partitadoppia AS PP "
			sql = sql & vbCrLf & "       INNER JOIN  PartitaDoppiaRipartizioni AS PR ON PP.NumeroTransazione = PR.NumeroTransazione "
			sql = sql & vbCrLf & "                                                       AND PP.IdSede = PR.IdSede"
			' Without a single transaction per row, Storno here is matched through the badge on
			' the redistribution postings and the origin site, not through the origin transaction
			' number.
			sql = sql & vbCrLf & "                     WHERE     "
			sql = sql & vbCrLf & "                               (pP.badge like '" & Replace(P_Badge, "'", "''") & "' and pp.idprogettorendiconto = 10000001) "
			sql = sql & vbCrLf & "                               AND (PR.IdSedeOrigine = P.IdSede) "
			sql = sql & vbCrLf & "                               AND (PP.IDConto = P.IDConto) "
			sql = sql & vbCrLf & "                               AND (PP.idgruppo = P.idgruppo)"
			sql = sql & vbCrLf & "      ) "
			sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
			sql = sql & vbCrLf & "     (SELECT     "
			sql = sql & vbCrLf & "       SUM(PP.EuroPrelievi - PP.EuroDepositi) AS Storno"
			sql = sql & vbCrLf & "       FROM      partitadoppia AS PP "
			sql = sql & vbCrLf & "       INNER JOIN  PartitaDoppiaRipartizioni AS PR ON PP.NumeroTransazione = PR.NumeroTransazione "
			sql = sql & vbCrLf & "                                                       AND PP.IdSede = PR.IdSede"
			sql = sql & vbCrLf & "                     WHERE     "
			sql = sql & vbCrLf & "                               (pp.badge like '" & Replace(P_Badge, "'", "''") & "' and pp.idprogettorendiconto = 10000001) "
			sql = sql & vbCrLf & "                               AND (PR.IdSedeOrigine = P.IdSede) "
			sql = sql & vbCrLf & "                               AND (PP.IDConto = P.IDConto) "
			sql = sql & vbCrLf & "                               AND (PP.idgruppo = P.idgruppo)"
			sql = sql & vbCrLf & "      ) "
			sql = sql & vbCrLf & " END AS Storno ,"
			sql = sql & vbCrLf & " P.IDConto, "
			sql = sql & vbCrLf & " P.idgruppo "
			sql = sql & vbCrLf & " FROM         "
			sql = sql & vbCrLf & " partitadoppia AS P "
			sql = sql & vbCrLf & " INNER JOIN conti AS c ON c.IdConto = P.IDConto"
			sql = sql & vbCrLf & " INNER JOIN  conti ON P.IDConto = conti.IdConto"
			sql = sql & vbCrLf & " INNER JOIN elencosedi E ON P.IdSede = E.IdSede"
			sql = sql & vbCrLf & " WHERE     (c.IdMastro = 1 OR c.IdMastro = 4) and idprogettorendiconto = 10000001 "
			If Not IsNt(M_ConciliaBadge.DataInizio.Text) And Not IsNt(M_ConciliaBadge.DataFine.Text) Then
				sql = sql & vbCrLf & " and datatransazione between " & StringaData(CDate(M_ConciliaBadge.DataInizio.Text))
				sql = sql & vbCrLf & " and " & StringaData(CDate(M_ConciliaBadge.DataFine.Text))
			End If

			sql = sql & vbCrLf & " AND (EXISTS"
			sql = sql & vbCrLf & "   (SELECT     IDContatto"
			sql = sql & vbCrLf & "       FROM          "
			sql = sql & vbCrLf & "       partitadoppia AS PP"
			sql = sql & vbCrLf & "       WHERE      (IDContatto = " & F_IdBadge(P_Badge) & " ) "
			sql = sql & vbCrLf & "       AND (P.NumeroTransazione = NumeroTransazione) AND (P.IdSede = IdSede))"
			sql = sql & vbCrLf & "       or      (p.badge like '" & Replace(P_Badge, "'", "''") & "' and p.idprogettorendiconto = 10000001)) "
			sql = sql & vbCrLf & " GROUP BY "
			sql = sql & vbCrLf & " P.seleziona, "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto, "
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " p.idconto,"
			sql = sql & vbCrLf & " p.idgruppo,"
			sql = sql & vbCrLf & " p.idsede"
			sql = sql & vbCrLf & " ORDER BY "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " conti.NomeConto "
		End If

		Apri_Cs()
		dt = New DataTable
		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDataGrid1 = Command.CommandText
		dt.Clear()
		' DataTable.Load drains the reader, so the command can be disposed right after.
		dt.Load(Command.ExecuteReader())
		Command.Dispose()
		Me.DataGrid1.InitializeLifetimeService()
		' The grid is left editable only while the header cells are swapped, and is set back to
		' read-only below.
		bs = New BindingSource(dt, Nothing)
		Me.DataGrid1.ReadOnly = False
		Me.DataGrid1.DataSource = bs


		If Not (DataGrid1.DataSource Is Nothing) Then
			For Each col As DataGridViewColumn In DataGrid1.Columns()
				' Each header is replaced by an auto-filter header cell built from the previous
				' one, so each column gets a filter dropdown.
				col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
				col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
			Next
		End If
		Me.DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command)
		Me.DataGrid1.ReadOnly = True
		' The column indexes below follow the SELECT order of the chosen mode. Any index that does
		' not exist is skipped instead of stopping the load.
		On Error Resume Next

		Me.DataGrid1.Columns(0).Width = 50
		Me.DataGrid1.Columns(1).Width = 100
		Me.DataGrid1.Columns(2).Width = 300

		' Detail layout: 0 seleziona, 1 ContoReport, 2 NomeConto, 3 date, 4 number, 5 description,
		' 6 Ref_nr, 7 città, 8 idsede, 9 Costo, 10 Storno, 11 IDConto, 12 IDTransazione, 13
		' idgruppo. Reordering the SELECT means changing these indexes too.
		If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			Me.DataGrid1.Columns(3).Width = 120
			Me.DataGrid1.Columns(4).Width = 120
			Me.DataGrid1.Columns(5).Width = 250
			Me.DataGrid1.Columns(6).Width = 120
			Me.DataGrid1.Columns(7).Width = 100
			Me.DataGrid1.Columns(8).Visible = False
			Me.DataGrid1.Columns(9).Width = 110
			Me.DataGrid1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			Me.DataGrid1.Columns(9).DefaultCellStyle.Format = "#,##0.00"
			Me.DataGrid1.Columns(10).Width = 110
			Me.DataGrid1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			Me.DataGrid1.Columns(10).DefaultCellStyle.Format = "#,##0.00"
			Me.DataGrid1.Columns(11).Visible = False
			Me.DataGrid1.Columns(12).Visible = False
			Me.DataGrid1.Columns(13).Visible = False


		Else
			' Grouped layout: 0 seleziona, 1 ContoReport, 2 NomeConto, 3 città, 4 idsede, 5 Costo,
			' 6 Storno, 7 IDConto, 8 idgruppo.
			Me.DataGrid1.Columns(4).Visible = False
			Me.DataGrid1.Columns(5).Width = 110
			Me.DataGrid1.Columns(5).Width = 110
			Me.DataGrid1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			Me.DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.00"

			Me.DataGrid1.Columns(6).Width = 110
			Me.DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			Me.DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"

			Me.DataGrid1.Columns(7).Visible = False
			Me.DataGrid1.Columns(8).Visible = False
		End If
		For i = 0 To Me.DataGrid1.Columns.Count - 1
			Me.DataGrid1.Columns(i).ReadOnly = True
		Next

		TraduciFormM_ConciliaBadgeCosti()
		' Totals are recomputed after every reload, so they follow the ticks just written to the
		' database.
		CalcolaTotali()
		On Error Resume Next
		Me.DataGrid1.Rows(0).Selected = False

		' Restores the position saved before the change. It scrolls to PosStart1 first so the
		' reselected row is in view. An index past the new row count is skipped by the error
		' handler.
		If Not IsNt(PosDgv1) Then

			Me.DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			Me.DataGrid1.Rows(Me.DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			Me.DataGrid1.Rows(0).Selected = False
			Me.DataGrid1.Rows(PosDgv1).Selected = True

		End If


	End Sub
	''' <summary>
	''' Opens EC with the same SELECT as Ridimensiona for the current mode, plus optional filters.
	''' SiNo keeps only ticked postings, and N_P and N_S narrow to one transaction number and site.
	''' It opens on cn with a keyset, pessimistic cursor, whereas the grid load runs on cs.
	''' </summary>
	Private Sub ApriRcd(ByVal SiNo As Boolean, ByVal N_P As Double, ByVal N_S As Double)
		If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			sql = "SELECT      "
			sql = sql & vbCrLf & " P.seleziona, "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto, "
			sql = sql & vbCrLf & " p.datatransazione,"
			sql = sql & vbCrLf & " p.numerotransazione,"
			sql = sql & vbCrLf & " p.description,"
			sql = sql & vbCrLf & " p.Ref_nr,"
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " p.idsede,"
			sql = sql & vbCrLf & " SUM(P.EuroDepositi - P.EuroPrelievi) AS Costo,"
			sql = sql & vbCrLf & " Case WHEN"
			sql = sql & vbCrLf & "     (SELECT     "
			sql = sql & vbCrLf & "       SUM(PP.EuroPrelievi - PP.EuroDepositi) AS Storno"
			sql = sql & vbCrLf & "       FROM      partitadoppia AS PP "
			sql = sql & vbCrLf & "       INNER JOIN  PartitaDoppiaRipartizioni AS PR ON PP.NumeroTransazione = PR.NumeroTransazione "
			sql = sql & vbCrLf & "                                                       AND PP.IdSede = PR.IdSede"
			sql = sql & vbCrLf & "                     WHERE      (PR.NumeroTransazioneOrigine = P.NumeroTransazione) "
			sql = sql & vbCrLf & "                               AND (PR.IdSedeOrigine = P.IdSede) "
			sql = sql & vbCrLf & "                               AND (PP.IDConto = P.IDConto) "
			sql = sql & vbCrLf & "                               AND (PP.idgruppo = P.idgruppo)"
			sql = sql & vbCrLf & "      ) "
			sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
			sql = sql & vbCrLf & "     (SELECT     "
			sql = sql & vbCrLf & "       SUM(PP.EuroPrelievi - PP.EuroDepositi) AS Storno"
			sql = sql & vbCrLf & "       FROM      partitadoppia AS PP "
			sql = sql & vbCrLf & "       INNER JOIN  PartitaDoppiaRipartizioni AS PR ON PP.NumeroTransazione = PR.NumeroTransazione "
			sql = sql & vbCrLf & "                                                       AND PP.IdSede = PR.IdSede"
			sql = sql & vbCrLf & "                     WHERE      (PR.NumeroTransazioneOrigine = P.NumeroTransazione) "
			sql = sql & vbCrLf & "                               AND (PR.IdSedeOrigine = P.IdSede) "
			sql = sql & vbCrLf & "                               AND (PP.IDConto = P.IDConto) "
			sql = sql & vbCrLf & "                               AND (PP.idgruppo = P.idgruppo)"
			sql = sql & vbCrLf & "      ) "
			sql = sql & vbCrLf & " END AS Storno ,"
			sql = sql & vbCrLf & " P.IDConto, "
			If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then sql = sql & vbCrLf & " P.IDTransazione, "
			sql = sql & vbCrLf & " P.idgruppo "
			sql = sql & vbCrLf & " FROM         "
			sql = sql & vbCrLf & " partitadoppia AS P "
			sql = sql & vbCrLf & " INNER JOIN conti AS c ON c.IdConto = P.IDConto"
			sql = sql & vbCrLf & " INNER JOIN  conti ON P.IDConto = conti.IdConto"
			sql = sql & vbCrLf & " INNER JOIN elencosedi E ON P.IdSede = E.IdSede"
			sql = sql & vbCrLf & " WHERE     (c.IdMastro = 1 OR c.IdMastro = 4) and idprogettorendiconto = 10000001 "
			' Seleziona <> 0 is the stored tick written by the grid handlers.
			If SiNo = True Then sql = sql & vbCrLf & "  and     P.Seleziona <> 0"
			If Not IsNt(N_P) Then sql = sql & vbCrLf & "  and    P.numerotransazione =" & N_P
			If Not IsNt(N_S) Then sql = sql & vbCrLf & "  and   P.idsede = " & N_S

			If Not IsNt(M_ConciliaBadge.DataInizio.Text) And Not IsNt(M_ConciliaBadge.DataFine.Text) Then
				sql = sql & vbCrLf & " and datatransazione between " & StringaData(CDate(M_ConciliaBadge.DataInizio.Text))
				sql = sql & vbCrLf & " and " & StringaData(CDate(M_ConciliaBadge.DataFine.Text))
			End If

			sql = sql & vbCrLf & " AND (EXISTS"
			sql = sql & vbCrLf & "   (SELECT     IDContatto"
			sql = sql & vbCrLf & "       FROM          "
			sql = sql & vbCrLf & "       partitadoppia AS PP"
			sql = sql & vbCrLf & "       WHERE      (IDContatto = " & F_IdBadge(P_Badge) & " ) "
			sql = sql & vbCrLf & "       AND (P.NumeroTransazione = NumeroTransazione) AND (P.IdSede = IdSede))"
			sql = sql & vbCrLf & "       or      (p.badge like '" & Replace(P_Badge, "'", "''") & "' and p.idprogettorendiconto = 10000001)) "
			sql = sql & vbCrLf & " GROUP BY "
			sql = sql & vbCrLf & " P.seleziona, "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto, "
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " p.idconto,"
			sql = sql & vbCrLf & " p.idgruppo,"
			sql = sql & vbCrLf & " p.datatransazione,"
			sql = sql & vbCrLf & " p.numerotransazione,"
			sql = sql & vbCrLf & " p.description,"
			sql = sql & vbCrLf & " p.Ref_nr,"
			sql = sql & vbCrLf & " P.IDTransazione, "
			sql = sql & vbCrLf & " p.idsede"
			sql = sql & vbCrLf & " ORDER BY "
			If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then sql = sql & vbCrLf & " p.datatransazione, p.numerotransazione,"
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto "
		Else
			sql = "SELECT      "
			sql = sql & vbCrLf & " P.seleziona, "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto, "
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " p.idsede,"
			sql = sql & vbCrLf & " SUM(P.EuroDepositi - P.EuroPrelievi) AS Costo,"
			sql = sql & vbCrLf & " Case WHEN"
			sql = sql & vbCrLf & "     (SELECT     "
			sql = sql & vbCrLf & "       SUM(PP.EuroPrelievi - PP.EuroDepositi) AS Storno"
			sql = sql & vbCrLf & "       FROM      partitadoppia AS PP "
			sql = sql & vbCrLf & "       INNER JOIN  PartitaDoppiaRipartizioni AS PR ON PP.NumeroTransazione = PR.NumeroTransazione "
			sql = sql & vbCrLf & "                                                       AND PP.IdSede = PR.IdSede"
			sql = sql & vbCrLf & "                     WHERE     "
			sql = sql & vbCrLf & "                               (pP.badge like '" & Replace(P_Badge, "'", "''") & "' and pp.idprogettorendiconto = 10000001) "
			sql = sql & vbCrLf & "                               AND (PR.IdSedeOrigine = P.IdSede) "
			sql = sql & vbCrLf & "                               AND (PP.IDConto = P.IDConto) "
			sql = sql & vbCrLf & "                               AND (PP.idgruppo = P.idgruppo)"
			sql = sql & vbCrLf & "      ) "
			sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
			sql = sql & vbCrLf & "     (SELECT     "
			sql = sql & vbCrLf & "       SUM(PP.EuroPrelievi - PP.EuroDepositi) AS Storno"
			sql = sql & vbCrLf & "       FROM      partitadoppia AS PP "
			sql = sql & vbCrLf & "       INNER JOIN  PartitaDoppiaRipartizioni AS PR ON PP.NumeroTransazione = PR.NumeroTransazione "
			sql = sql & vbCrLf & "                                                       AND PP.IdSede = PR.IdSede"
			sql = sql & vbCrLf & "                     WHERE     "
			sql = sql & vbCrLf & "                               (pp.badge like '" & Replace(P_Badge, "'", "''") & "' and pp.idprogettorendiconto = 10000001) "
			sql = sql & vbCrLf & "                               AND (PR.IdSedeOrigine = P.IdSede) "
			sql = sql & vbCrLf & "                               AND (PP.IDConto = P.IDConto) "
			sql = sql & vbCrLf & "                               AND (PP.idgruppo = P.idgruppo)"
			sql = sql & vbCrLf & "      ) "
			sql = sql & vbCrLf & " END AS Storno ,"
			sql = sql & vbCrLf & " P.IDConto, "
			sql = sql & vbCrLf & " P.idgruppo "
			sql = sql & vbCrLf & " FROM         "
			sql = sql & vbCrLf & " partitadoppia AS P "
			sql = sql & vbCrLf & " INNER JOIN conti AS c ON c.IdConto = P.IDConto"
			sql = sql & vbCrLf & " INNER JOIN  conti ON P.IDConto = conti.IdConto"
			sql = sql & vbCrLf & " INNER JOIN elencosedi E ON P.IdSede = E.IdSede"
			sql = sql & vbCrLf & " WHERE     (c.IdMastro = 1 OR c.IdMastro = 4) and idprogettorendiconto = 10000001 "
			If SiNo = True Then sql = sql & vbCrLf & "  and     P.Seleziona <> 0"
			If Not IsNt(N_P) Then sql = sql & vbCrLf & "  and    P.numerotransazione =" & N_P
			If Not IsNt(N_S) Then sql = sql & vbCrLf & "  and   P.idsede = " & N_S
			If Not IsNt(M_ConciliaBadge.DataInizio.Text) And Not IsNt(M_ConciliaBadge.DataFine.Text) Then
				sql = sql & vbCrLf & " and datatransazione between " & StringaData(CDate(M_ConciliaBadge.DataInizio.Text))
				sql = sql & vbCrLf & " and " & StringaData(CDate(M_ConciliaBadge.DataFine.Text))
			End If

			sql = sql & vbCrLf & " AND (EXISTS"
			sql = sql & vbCrLf & "   (SELECT     IDContatto"
			sql = sql & vbCrLf & "       FROM          "
			sql = sql & vbCrLf & "       partitadoppia AS PP"
			sql = sql & vbCrLf & "       WHERE      (IDContatto = " & F_IdBadge(P_Badge) & " ) "
			sql = sql & vbCrLf & "       AND (P.NumeroTransazione = NumeroTransazione) AND (P.IdSede = IdSede))"
			sql = sql & vbCrLf & "       or      (p.badge like '" & Replace(P_Badge, "'", "''") & "' and p.idprogettorendiconto = 10000001)) "
			sql = sql & vbCrLf & " GROUP BY "
			sql = sql & vbCrLf & " P.seleziona, "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " conti.NomeConto, "
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " p.idconto,"
			sql = sql & vbCrLf & " p.idgruppo,"
			sql = sql & vbCrLf & " p.idsede"
			sql = sql & vbCrLf & " ORDER BY "
			sql = sql & vbCrLf & " conti.ContoReport, "
			sql = sql & vbCrLf & " E.città,"
			sql = sql & vbCrLf & " conti.NomeConto "
		End If
		' EC must be closed before this runs again; Command2_Click closes it after each pass.
		EC.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
	End Sub
	''' <summary>
	''' Walks every grid row. TotaleBadge adds Costo - storno for all rows, and TotaleStorno adds it
	''' only for rows whose Seleziona is true. Each running total is parsed from its own text and
	''' reformatted to two decimals. Example: rows (100, 10, ticked) and (50, 0, unticked) give
	''' TotaleBadge 140,00 and TotaleStorno 90,00.
	''' </summary>
	Private Sub CalcolaTotali()
		On Error Resume Next

		If IsNt(Me.DataGrid1.Rows.Count) Then Exit Sub

		' The seed texts use a comma decimal; CDbl parses them with the current culture on the
		' next addition.
		TotaleBadge.Text = "0,00"
		TotaleStorno.Text = "0,00"
		C_rig = 0

		Do Until C_rig = Me.DataGrid1.Rows.Count
			If Not IsNt(Me.DataGrid1.Rows(C_rig).Cells("Costo").Value - Me.DataGrid1.Rows(C_rig).Cells("storno").Value) Then
				TotaleBadge.Text = FormatNumber(CDbl(TotaleBadge.Text) + 0 + Me.DataGrid1.Rows(C_rig).Cells("Costo").Value - Me.DataGrid1.Rows(C_rig).Cells("storno").Value, 2)
			End If
			If Me.DataGrid1.Rows(C_rig).Cells("Seleziona").Value Then

				If Not IsNt(Me.DataGrid1.Rows(C_rig).Cells("Costo").Value - Me.DataGrid1.Rows(C_rig).Cells("storno").Value) Then
					TotaleStorno.Text = FormatNumber(CDbl(TotaleStorno.Text) + 0 + Me.DataGrid1.Rows(C_rig).Cells("Costo").Value - Me.DataGrid1.Rows(C_rig).Cells("storno").Value, 2)
				End If

			End If
			C_rig = C_rig + 1
		Loop
		On Error Resume Next

	End Sub
	''' <summary>
	''' Switching between detail and grouped mode rebuilds the query and the column layout.
	''' </summary>
	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		CaricaValori()
	End Sub
	''' <summary>
	''' When the ticked total exceeds the amount in M_ConciliaBadge.Importo, the last ticked
	''' transaction is taken only in part before saving. The save and the reload run in either case.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		On Error Resume Next
		If CDbl(TotaleStorno.Text) > CDbl(M_ConciliaBadge.Importo.Text) Then
			Totale = 0
			' Diff = TotaleOriginale - Importo - TotaleStorno. Example: 1000 - 600 - 500 = -100,
			' an overshoot of 100.
			Diff = M_ConciliaBadge.TotaleOriginale.Text

			If Not IsNt(M_ConciliaBadge.Importo.Text) Then Diff = Diff - M_ConciliaBadge.Importo.Text

			Diff = Diff - TotaleStorno.Text
			' In detail mode EC is ordered by date and transaction number, so MoveLast lands on
			' the latest ticked transaction. Its number and site are then used to reopen EC on
			' that one transaction.
			ApriRcd(True, 0, 0)
			' With no ticked postings the handler leaves at once, and neither the reload nor the
			' save runs.
			If EC.EOF Then EC.Close() : Exit Sub
			EC.MoveLast()
			N_TParz = EC.Fields("numerotransazione").Value
			C_SedeParz = EC.Fields("idsede").Value
			EC.Close()
			ApriRcd(True, N_TParz, C_SedeParz)
			On Error Resume Next

			Do Until EC.EOF
				' Totale becomes the net Costo - storno of every ticked posting of the chosen
				' transaction.
				Totale = Totale + EC.Fields("Costo").Value - EC.Fields("storno").Value
				EC.MoveNext()
			Loop


			' Share of the chosen transaction that fits. With Totale 250 and Diff -100: (250 -
			' 100) / 250 * 100 = 60, so 60% of each of its rows is written. The cap stops a
			' positive Diff from pushing the share above 100.
			Perc = (Totale + Diff) / Totale * 100
			If Perc > 100 Then Perc = 100
			EC.Close()
		End If
		On Error Resume Next

		' The reload runs before Salvataggio, which reads the grid rows and the partial state set
		' above.
		Ridimensiona()
		Salvataggio()
		M_ConciliaBadge.Activate()
		M_ConciliaBadge.Refresh()
	End Sub
	''' <summary>
	''' Only clicks on the Seleziona column act. The tick is written straight to partitadoppia and
	''' the grid reloaded. In line mode the update targets the single posting by IDtransazione; in
	''' grouped mode it targets the account, group and site, limited to the badge's postings in the period.
	''' </summary>
	Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
		On Error Resume Next
		If Me.DataGrid1 Is Nothing Then Exit Sub
		If IsNt(Me.DataGrid1.Rows.Count) Then Exit Sub
		Dim ColName As String
		Dim Valore As Integer
		ColName = Me.DataGrid1.Columns(e.ColumnIndex).Name
		If Not LCase(ColName) = "seleziona" Then Exit Sub
		' The value to store comes from ControllaCheckCell for the clicked column.
		Valore = ControllaCheckCell(Me.DataGrid1, e.ColumnIndex)
		' Position is saved before the update so Ridimensiona can restore it after the reload.
		PosStart1 = Me.DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = Me.DataGrid1.CurrentRow.Index
		sql = "update partitadoppia set Seleziona = " & Valore

		If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			' Detail mode: only the posting behind this row is ticked or unticked.
			sql = sql & vbCrLf & " where IDtransazione=" & Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
		Else
			sql = sql & vbCrLf & " where IDconto=" & Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("idconto").Value
			sql = sql & vbCrLf & " and IDGruppo=" & Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("IdGruppo").Value
			sql = sql & vbCrLf & " and IDsede=" & Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("idsede").Value
			' Only the postings the grouped row sums: the badge's, of the period, as in Ridimensiona.
			Dim cmdSpunta As New ADODB.Command
			cmdSpunta.ActiveConnection = cn
			sql = sql & vbCrLf & " and idprogettorendiconto = 10000001"
			If Not IsNt(M_ConciliaBadge.DataInizio.Text) And Not IsNt(M_ConciliaBadge.DataFine.Text) Then
				' The ? placeholders are positional, so parameters must be appended in the order
				' they appear in the text: inizio, fine, idbadge, badge. The date pair is present
				' only when both dates are filled.
				sql = sql & vbCrLf & " and datatransazione between ? and ?"
				cmdSpunta.Parameters.Append(cmdSpunta.CreateParameter("inizio", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, , CDate(M_ConciliaBadge.DataInizio.Text)))
				cmdSpunta.Parameters.Append(cmdSpunta.CreateParameter("fine", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, , CDate(M_ConciliaBadge.DataFine.Text)))
			End If
			sql = sql & vbCrLf & " and (exists (select IDContatto from partitadoppia as PP where PP.IDContatto = ?"
			sql = sql & vbCrLf & " and PP.NumeroTransazione = partitadoppia.NumeroTransazione and PP.IdSede = partitadoppia.IdSede)"
			sql = sql & vbCrLf & " or badge like ?)"
			cmdSpunta.Parameters.Append(cmdSpunta.CreateParameter("idbadge", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , F_IdBadge(P_Badge)))
			' The badge parameter is declared 20 characters long, and LIKE still treats % and _ as
			' wildcards.
			cmdSpunta.Parameters.Append(cmdSpunta.CreateParameter("badge", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 20, CStr(P_Badge)))
			cmdSpunta.CommandText = sql
			' The grouped update runs here on cn and the grid is reloaded; Exit Sub keeps the
			' EseguiSqlComm path below for detail mode only.
			cmdSpunta.Execute()
			Ridimensiona()
			Exit Sub
		End If
		EseguiSqlComm(sql)
		On Error Resume Next

		Ridimensiona()
	End Sub
	''' <summary>
	''' Saves the scroll and row position on every key, then handles F12, the help keys, and Ctrl+Z
	''' / Ctrl+X for ticking or unticking everything shown.
	''' </summary>
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next

		If Me.DataGrid1 Is Nothing Then Exit Sub
		PosStart1 = Me.DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = Me.DataGrid1.CurrentRow.Index

		'********************************************************************************************************
		' F12: altezza delle righe
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			' F12 sets every existing row and the template back to 19 pixels, the height
			' Ridimensiona uses.
			Me.DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In Me.DataGrid1.Rows
				r.Height = 19
			Next

		Else
			' ***************************************************************************************
			' F3:  Help selezione righe
			' ***************************************************************************************
			If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
				MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll)
				Exit Sub
			Else
				If IsNt(Me.DataGrid1.Rows.Count) Then Exit Sub

				On Error Resume Next


				PosStart1 = Me.DataGrid1.FirstDisplayedScrollingRowIndex
				PosDgv1 = Me.DataGrid1.CurrentRow.Index

				On Error Resume Next


				' Ctrl+Z ticks the postings behind every row currently in the grid. Each update is
				' keyed by account, group, transaction number and site, so it relies on the
				' numerotransazione column of the detail query.
				If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
					On Error Resume Next

					Close_rrcd()
					C_rig = 0

					Do Until C_rig = Me.DataGrid1.Rows.Count
						' One UPDATE runs per grid row; the grid is reloaded once, after the loop.
						sql = "Update partitadoppia set Seleziona = 1 "
						sql = sql & vbCrLf & " where IDconto=" & Me.DataGrid1.Rows(C_rig).Cells("idconto").Value
						sql = sql & vbCrLf & " and IDGruppo=" & Me.DataGrid1.Rows(C_rig).Cells("IdGruppo").Value
						sql = sql & vbCrLf & " and numerotransazione=" & Me.DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
						sql = sql & vbCrLf & " and IDsede=" & Me.DataGrid1.Rows(C_rig).Cells("idsede").Value
						EseguiSqlComm(sql)
						C_rig = C_rig + 1
					Loop
					On Error Resume Next

					Ridimensiona()
				End If

				' Ctrl+X is the same row-by-row walk, writing 0 to clear the ticks.
				If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
					C_rig = 0

					Do Until C_rig = Me.DataGrid1.Rows.Count
						sql = "Update partitadoppia set Seleziona = 0 "
						sql = sql & vbCrLf & " where IDconto=" & Me.DataGrid1.Rows(C_rig).Cells("idconto").Value
						sql = sql & vbCrLf & " and IDGruppo=" & Me.DataGrid1.Rows(C_rig).Cells("IdGruppo").Value
						sql = sql & vbCrLf & " and numerotransazione=" & Me.DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
						sql = sql & vbCrLf & " and IDsede=" & Me.DataGrid1.Rows(C_rig).Cells("idsede").Value
						EseguiSqlComm(sql)
						C_rig = C_rig + 1
					Loop
					On Error Resume Next

					Ridimensiona()
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Checks the origin and report dates and the project and site globals; on failure it sets
	''' Errore and focuses the field or form involved. It then reloads the grid and appends one
	''' record per qualifying row to the TempLgg table named with NomePc, unticking every row in the
	''' database as it goes.
	''' </summary>
	Private Sub Salvataggio()
		If Not IsDate(M_ConciliaBadge.DataOrigine.Text) Then
			Errore = True
			M_ConciliaBadge.Data.Focus()
		Else
			If Not IsDate(M_ConciliaBadge.DatareportOrigine.Text) Then
				Errore = True
				M_ConciliaBadge.Data_report.Focus()
			Else
				' A missing project stops the save and sends the user to M_ConciliaBadgeDebiti.
				If IsNt(Id_Progetto) Then Errore = True : MsgBox(S_QSelRigaCheck) : M_ConciliaBadgeDebiti.Activate() : Exit Sub

				' For project ids above the fixed idprogettorendiconto value, the competence site
				' is read from Sede_progetto and overrides the current one.
				If Not IsNt(Id_Progetto) And Id_Progetto > 10000001 Then
					Dim IdSede As Double

					IdSede = Sede_progetto(Id_Progetto)
					Id_SedeCompetenza = IdSede
				End If
				If IsNt(Id_SedeCompetenza) Then Errore = True : MsgBox(S_QSelRigaCheck) : M_ConciliaBadgeDebiti.Activate() : Exit Sub


				' When no administrative site is set, it falls back to the competence site.
				If IsNt(Id_SedeAmm) And Not IsNt(Id_SedeCompetenza) Then Id_SedeAmm = Id_SedeCompetenza
				' Totale restarts from the overshoot as a positive amount, and each partial row
				' written below is subtracted from it.
				Totale = (Diff) * -1
				C_Valuta = 1001
				' Reloading first makes the loop below read the ticks as stored, including any
				' change made by Command2_Click.
				CaricaValori()
				sql = "Select * from TempLgg" & NomePc & " "
				rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				C_rig = 0
				Do Until C_rig = Me.DataGrid1.Rows.Count
					With rrcd1
						' Only rows that pass the IsNt test on Seleziona produce a record; all
						' rows are unticked afterwards.
						If Not IsNt(DataGrid1.Rows(C_rig).Cells("Seleziona").Value) Then
							.AddNew()
							.Fields("idsedeamm").Value = Id_SedeAmm
							.Fields("idsedecompetenza").Value = Id_SedeCompetenza
							.Fields("numerotransazione").Value = 0
							.Fields("dataTransazione").Value = M_ConciliaBadge.DataOrigine.Text
							.Fields("idconto").Value = DataGrid1.Rows(C_rig).Cells("idconto").Value
							.Fields("idContatto").Value = 0
							.Fields("idprogettoadmin").Value = 0
							.Fields("idProgettoRendiconto").Value = Id_Progetto
							' idprogetto is looked up from the account just copied into this new
							' record.
							.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
							.Fields("idsede").Value = 0
							.Fields("IdValuta").Value = C_Valuta
							.Fields("importodepositi").Value = 0
							.Fields("importoprelievi").Value = 0


							' Without partial state every row gets its full net. Otherwise only
							' rows of the chosen transaction and site get the rounded share.
							' Example: net 250 at Perc 60 gives 150.00, and Totale drops by 150.
							If IsNt(N_TParz) Or IsNt(C_SedeParz) Or IsNt(Perc) Then
								.Fields("eurodepositi").Value = DataGrid1.Rows(C_rig).Cells("Costo").Value - DataGrid1.Rows(C_rig).Cells("storno").Value
							Else
								If Not DataGrid1.Rows(C_rig).Cells("numerotransazione").Value = N_TParz Or Not DataGrid1.Rows(C_rig).Cells("idsede").Value = C_SedeParz Then
									.Fields("eurodepositi").Value = DataGrid1.Rows(C_rig).Cells("Costo").Value - DataGrid1.Rows(C_rig).Cells("storno").Value
								Else
									.Fields("eurodepositi").Value = System.Math.Round(((DataGrid1.Rows(C_rig).Cells("Costo").Value - DataGrid1.Rows(C_rig).Cells("storno").Value) * Perc) / 100, 2)
									Totale = Totale - .Fields("eurodepositi").Value
								End If
							End If
							On Error Resume Next
							.Fields("europrelievi").Value = 0
							.Fields("Description").Value = "Conciliazione Progetto"

							' The stored description is "CP " followed by the grid row's
							' description; the value set just above is replaced.
							.Fields("Description").Value = "CP " & DataGrid1.Rows(C_rig).Cells("Description").Value

							.Fields("Ref_Nr").Value = DataGrid1.Rows(C_rig).Cells("Ref_Nr").Value
							' Ref_Nr is the row's Ref_nr, a space, then its transaction number.
							.Fields("Ref_Nr").Value = .Fields("Ref_Nr").Value & " " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
							.Fields("DataReport").Value = M_ConciliaBadge.DatareportOrigine.Text

							.Fields("IdGruppo").Value = DataGrid1.Rows(C_rig).Cells("IdGruppo").Value
							' The origin site and transaction number tie the new record back to
							' the posting it came from.
							.Fields("idsedeorigine").Value = DataGrid1.Rows(C_rig).Cells("idsede").Value
							.Fields("Numerotransazioneorigine").Value = DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
							rrcd1.Update()
						End If
					End With

					' Clearing runs for every row, whether or not a record was added, so the next
					' load starts with nothing ticked for these postings.
					sql = "Update partitadoppia set Seleziona = 0 "
					sql = sql & vbCrLf & " where IDconto=" & Me.DataGrid1.Rows(C_rig).Cells("idconto").Value
					sql = sql & vbCrLf & " and IDGruppo=" & Me.DataGrid1.Rows(C_rig).Cells("IdGruppo").Value
					sql = sql & vbCrLf & " and numerotransazione=" & Me.DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
					sql = sql & vbCrLf & " and IDsede=" & Me.DataGrid1.Rows(C_rig).Cells("idsede").Value
					EseguiSqlComm(sql)
					C_rig = C_rig + 1
				Loop
				If Not rrcd1.EOF Then
					If rrcd1.Fields("Numerotransazioneorigine").Value = N_TParz And rrcd1.Fields("idsedeorigine").Value = C_SedeParz Then
						rrcd1.Update()
					End If
				End If

				rrcd1.Close()

				' The partial-allocation state is cleared so it cannot carry into the next save.
				Perc = 0
				C_SedeParz = 0
				N_TParz = 0
				On Error Resume Next

				Ridimensiona()
				M_ConciliaBadge.Focus()
			End If
		End If
	End Sub

	''' <summary>
	''' Loads the grid on opening. Ridimensiona already translates the labels, so the second
	''' translation repeats the same texts.
	''' </summary>
	Private Sub M_ConciliaBadgeCosti_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		CaricaValori()
		TraduciFormM_ConciliaBadgeCosti()
	End Sub
	Private Sub M_ConciliaBadgeCosti_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		On Error Resume Next

		' The grid follows the form width minus 19 pixels, and Label21 is stretched across the top
		' edge.
		DataGrid1.Width = Me.Width - 19
		Label21.Width = Me.Width
		Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
	End Sub
	''' <summary>
	''' Id_LinguaClient selects the label texts for EN, ES, PO or FR; any other value falls back to
	''' the Italian texts.
	''' </summary>
	Private Sub TraduciFormM_ConciliaBadgeCosti()
		On Error Resume Next

		Select Case Id_LinguaClient

			Case "EN"

				Label1.Text = "Total selected"
				Label17.Text = "Total BADGE"
				Label21.Text = "Real Costs By BADGE"
				Label7.Text = "Group"

			Case "ES"

				Label1.Text = "Seleccionadas Total"
				Label17.Text = "Totales BADGE"
				Label21.Text = "Gasto BADGE Efectiva"
				Label7.Text = "Grupo"

			Case "PO"

				Label1.Text = "Total de Selecionados"
				Label17.Text = "Total de BADGEs"
				Label21.Text = "Custo BADGEs eficazes"
				Label7.Text = "Grupo"

			Case "FR"

				Label1.Text = "Total sélectionné"
				Label17.Text = "Total BADGE"
				Label21.Text = "Coût BADGE efficaces"
				Label7.Text = "Groupe"

			Case Else
				Label1.Text = "Totale Selezionato"
				Label17.Text = "Totale BADGE"
				Label21.Text = "Costi Effettivi BADGE"
				Label7.Text = "Raggr."

		End Select
	End Sub
End Class
