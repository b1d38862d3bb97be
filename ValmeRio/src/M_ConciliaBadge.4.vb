' Reconciles a badge's recorded costs against actual costs for one account, using a per-computer
' temporary ledger table named TempLgg plus NomePc. Loading the form empties that table, fills the
' site and project combos, and calls CaricaValori. CaricaValori sums the badge's movements, shows
' the two companion forms and derives Sopravvenienza from their totals. Ridimensiona binds the
' temporary table to DataGrid1, and Salvataggio validates the selections before adding or editing
' one of its rows. State is shared through globals such as P_Badge, Id_conto and the C_ variables,
' which must be set before the form opens and are cleared when it closes.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Data.SqlClient
Partial Friend Class M_ConciliaBadge
	Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
#End Region 
	
	''' <summary>
	''' Closes the form at once if no badge or account was supplied, so callers must set P_Badge and
	''' Id_conto before loading.
	''' </summary>
	Private Sub CaricaValori()
		If IsNothing.IsNt(P_Badge) Then Close() : Exit Sub
		If IsNothing.IsNt(Id_conto) Then Close() : Exit Sub
		
		' The net cost is withdrawals minus deposits. For example, rows of 100 withdrawn and 30
		' deposited give 70.
		sql = "select sum (europrelievi-eurodepositi) as Costi"
		sql = sql & vbCrLf & " from partitadoppia"
		sql = sql & vbCrLf & " where idconto = " & Id_conto
		' Single quotes are doubled so a badge such as O'Neil becomes O''Neil inside the literal.
		sql = sql & vbCrLf & " and badge = '" & Replace(P_Badge, "'", "''") & "'"
		' The date range is applied only when both bounds are filled in. If only one is filled,
		' every date for the badge is summed.
		If Not IsNothing.IsNt(Me.DataInizio.Text) And Not IsNothing.IsNt(Me.DataFine.Text) Then
			sql = sql & vbCrLf & " and datatransazione between "
			sql = sql & StringaData(CDate(DataInizio.Text))
			sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
		End If
		
		Dim adoTablePointer As New Recordset
		' SUM over no matching rows returns NULL, so in that case TotaleBadge keeps whatever text
		' it already had.
		TotaleOriginale.Text = "0,00"
		adoTablePointer.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If adoTablePointer.EOF = False Then
			If Not IsNothing.IsNt(adoTablePointer.Fields("costi").Value) Then
				TotaleBadge.Text = FormatNumber(adoTablePointer.Fields("costi").Value, 2)
			End If
		End If
		adoTablePointer.Close()
		adoTablePointer = Nothing
		
		' Both companion forms are shown and refreshed before their TotaleBadge values are read
		' below.
		M_ConciliaBadgeCosti.Visible = True
		M_ConciliaBadgeCosti.Refresh()

		TreatForms.LoadForm("M_ConciliaBadgeDebiti", False)
		M_ConciliaBadgeDebiti.Visible = True
		M_ConciliaBadgeDebiti.Refresh()
		' The result is the costs total minus the debts total, and each part counts only when its
		' text is filled. For example, 1250 and 200 give 1.050,00 under a comma-decimal culture.
		Sopravvenienza.Text = "0,00"
		If Not IsNothing.IsNt(M_ConciliaBadgeCosti.TotaleBadge.Text) Then Sopravvenienza.Text = FormatNumber(CDbl(M_ConciliaBadgeCosti.TotaleBadge.Text) + 0, 2)
		If Not IsNothing.IsNt(M_ConciliaBadgeDebiti.TotaleBadge.Text) Then Sopravvenienza.Text = FormatNumber(CDbl(Sopravvenienza.Text) + 0 - (CDbl(M_ConciliaBadgeDebiti.TotaleBadge.Text) + 0), 2)
		
	End Sub
	''' <summary>
	''' Errors from here on are skipped, so a missing temporary table or a failed combo query does
	''' not stop the load.
	''' </summary>
	Private Sub M_ConciliaBadge_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		TraduciFormM_ConciliaBadge()
		On Error Resume Next
		CreaTemp()
		' The table is emptied here and again on close, so each opening starts with no rows.
		EseguiSqlComm("delete  from templgg" & NomePc)
		Close_rrcd()
		Label21.Text = "Conciliazione Costi Badge e Costi Effettivi -  €"

		CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(DcProgetto, "SELECT ID,TitoloBreve From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
		
		Non_Possibile = False
		On Error Resume Next
		' On a single-line If, both colon-joined statements before Else belong to the Then branch.
		If UsaSedeAmm() Then ComboSedeAmm.Visible = True : Label24.Visible = True Else ComboSedeAmm.Visible = False : Label24.Visible = False

		Quota.Text = "0,00"
		
		Combo3.Text = CaricaValore("conti", "nomeconto", "idconto", Id_conto)
		Ref_Nr.Text = P_Badge
		
		' When a competence site is known, an empty administrative site defaults to it.
		If Not IsNothing.IsNt(C_SedeC) Then
			If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If
		Me.Visible = True
		Dare.Text = "0,00"
		CaricaValori()
		
		' If a date text cannot be converted, CDate raises an error and execution jumps to L0,
		' skipping the check.
		On Error GoTo L0
		If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), id_progettoOrigine, 0) = False Then
			MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			DataInizioElaborazione()
			' DateSerial rolls past the month end, so a DataDef of 31 January gives 1 February.
			DataOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
			DatareportOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
			Exit Sub
		End If
L0: 
		
		' The grid is loaded only after the temporary table has been prepared.
		CaricaTempRipartizioniBis()
		DataOrigine.Focus()
		Ridimensiona()
		If IsNothing.IsNt(TotaleBadge.Text) Then
			MsgBox(S_NoRcd(), MsgBoxStyle.OkOnly)
		End If
		C_Valuta = 1001
		
		' TotaleOriginale was set to 0,00 in CaricaValori, so ImportoDaRipartire starts from that
		' text.
		ImportoDaRipartire = CDbl(TotaleOriginale.Text)
		Calcola_balance()
		' Empty posting and report dates default to the range end date, when one is given.
		If IsNothing.IsNt(Data.Text) And IsNothing.IsNt(DataFine.Text) = False Then Data.Text = DataFine.Text
		If IsNothing.IsNt(Data_report.Text) And IsNothing.IsNt(DataFine.Text) = False Then Data_report.Text = DataFine.Text
		
		' N_Badge keeps the badge value because P_Badge is cleared when the form closes.
		N_Badge = P_Badge
		
	End Sub
	''' <summary>
	''' Resets the entry fields. With C_SedeAmm at 0, the site combo shows whatever the lookup
	''' returns for id 0.
	''' </summary>
	Private Sub Azzera()
		
		DCBItem.Text = ""
		C_Conto = 0
		C_Contatto = 0
		C_IdGruppo = 0
		C_SedeAmm = 0
		C_Donor = 0
		
		Importo.Text = CStr(0)
		DataCombo2.Text = ""
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
	End Sub
	
	''' <summary>
	''' Sets verofalso to True when the account's Idmastro differs from the group's IdMacro, or when
	''' either id is missing. Otherwise it sets verofalso to False.
	''' </summary>
	Private Sub ControllaQuadriBilancio()
		verofalso = False
		
		On Error Resume Next
		Dim rs As New Recordset
		Dim rs2 As New Recordset
		If IsNothing.IsNt(C_Conto) = False And IsNothing.IsNt(C_IdGruppo) = False Then
			rs.Open("select * from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rs.EOF = False Then rs.MoveFirst()
			rs2.Open("select * from gruppicoge where idgruppo = " & C_IdGruppo, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rs2.EOF = False Then rs2.MoveFirst()
		Else
			rs.Close()
			rs2.Close()
			verofalso = True
			Exit Sub
		End If
		If rs2.Fields("IdMacro").Value <> rs.Fields("Idmastro").Value Then
			MsgBox(S_WarnNonCompatibile())
			verofalso = True
		Else
			verofalso = False
		End If
		rs.Close()
		rs2.Close()
	End Sub
	
	''' <summary>
	''' Stops at the first failing check, sets Errore and focuses the offending control. Errore is
	''' only ever set to True here, so the caller must clear it beforehand.
	''' </summary>
	Private Sub Salvataggio()

		' The missing administrative site is filled from the competence site, but the save still
		' stops so the user sees the change.
		If IsNothing.IsNt(C_SedeAmm) And IsNothing.IsNt(C_SedeC) = False Then
			Errore = True
			C_SedeAmm = C_SedeC
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			If UsaSedeAmm() Then ComboSedeAmm.Focus()
		ElseIf IsNothing.IsNt(C_SedeAmm) Then 
			Errore = True
			If UsaSedeAmm() Then ComboSedeAmm.Focus() Else ComboSede.Focus()
		ElseIf IsNothing.IsNt(C_Conto) Then 
			Errore = True
			DCBItem.Focus()
		ElseIf IsNothing.IsNt(C_IdGruppo) Then 
			Errore = True
			MsgBox(S_WarnNonCompatibile())
			DCBItem.Focus()
		ElseIf IsDate(Data.Text) = False Then 
			Errore = True
		ElseIf IsDate(Data_report.Text) = False Then 
			Errore = True
		ElseIf IsNothing.IsNt(C_Conto) Then 
			Errore = True
			MsgBox(S_MancaConto())
		ElseIf IsNothing.IsNt(C_SedeC) Then 
			Errore = True
			ComboSede.Focus()
		Else
			
			' Project ids above 10000001 take their competence site from Sede_progetto.
			If IsNothing.IsNt(Id_Progetto) = False And Id_Progetto > 10000001 Then
				C_SedeC = Sede_progetto(Id_Progetto)
			End If
			
			If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), Id_Progetto, Id_SedeGlobale) = False Then
				MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
				Errore = True
				Data.Focus()
				Exit Sub
			End If
			
			
			C_Valuta = 1001
			
			' An empty N_riga adds a new row marked with numerotransazione -2. Otherwise the row
			' whose IDTransazione equals N_riga is edited.
			If IsNothing.IsNt(N_riga) Then
				sql = "Select * from TempLgg" & NomePc & " "
				rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				rrcd1.AddNew()
				rrcd1.Fields("numerotransazione").Value = -2
			Else
				sql = "Select * from TempLgg" & NomePc & " where IDTransazione=" & N_riga
				rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				rrcd1.MoveFirst()
			End If
			
			rrcd1.Fields("idsedeamm").Value = C_SedeAmm
			rrcd1.Fields("idsedecompetenza").Value = C_SedeC
			
			rrcd1.Fields("dataTransazione").Value = Data.Text
			rrcd1.Fields("dataFattura").Value = Data.Text
			rrcd1.Fields("idconto").Value = C_Conto
			rrcd1.Fields("idContatto").Value = 0
			rrcd1.Fields("idprogettoadmin").Value = C_Contatto
			' The project is derived from the account just assigned, so idconto must be set first.
			rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)
			
			rrcd1.Fields("idprogettorendiconto").Value = Id_Progetto
			rrcd1.Fields("idsede").Value = 0
			rrcd1.Fields("IdValuta").Value = C_Valuta
			
			rrcd1.Fields("importodepositi").Value = 0
			rrcd1.Fields("importoprelievi").Value = 0
			' The amount is stored only as a euro deposit, and the original-currency amounts stay
			' zero.
			rrcd1.Fields("eurodepositi").Value = FormatNumber(Importo.Text, 2)
			rrcd1.Fields("europrelievi").Value = 0
			
			rrcd1.Fields("Description").Value = C_descrizione
			
			rrcd1.Fields("DataReport").Value = Data_report.Text
			rrcd1.Fields("IdGruppo").Value = CDbl(C_IdGruppo)
			
			rrcd1.Update()
			Close_rrcd()
		End If
	End Sub
	
	''' <summary>
	''' Clears the shared globals and the temporary table, then closes both companion forms before
	''' returning to the previous form.
	''' </summary>
	Private Sub M_ConciliaBadge_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Id_Progetto = 0
		Id_conto = 0
		P_Badge = ""
		Id_Transazione = 0
		EseguiSqlComm("delete  from templgg" & NomePc)
		Close_rrcd()
		M_ConciliaBadgeCosti.Close()
		M_ConciliaBadgeDebiti.Close()
		Back_Form()
	End Sub
	''' <summary>
	''' The INNER JOIN hides temporary rows without a matching gruppicoge group, while the LEFT JOIN
	''' keeps rows without an account.
	''' </summary>
	Private Sub Ridimensiona()
		On Error Resume Next
		Dim Rs_DataTable As DataTable
		Dim BindingSource1 As BindingSource
		Dim Colonna As DataGridViewColumn
		Stringa_sql = "SELECT "
		Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".IDTransazione,  "
		Stringa_sql = Stringa_sql & " gruppicoge.Dettagli as budgetitem, "
		Stringa_sql = Stringa_sql & " conti.NomeConto +' ' + Conti.Contoreport as NomeConto, "
		Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Description, "
		Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Ref_Nr, "
		Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".euroDepositi, "
		Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".euroPrelievi, "
		Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".DataReport"
		Stringa_sql = Stringa_sql & " FROM (TempLgg" & NomePc & " "
		Stringa_sql = Stringa_sql & " LEFT JOIN Conti ON TempLgg" & NomePc & ".IDConto = Conti.IdConto) "
		Stringa_sql = Stringa_sql & " INNER JOIN gruppicoge ON TempLgg" & NomePc & ".idGruppo = gruppicoge.IDGruppo"
		Apri_Cs()
		Rs_DataTable = New DataTable
		Command01 = cs.CreateCommand()
		Command01.CommandText = Stringa_sql
		' The query text is kept in StringaExportDataGrid1 for later export of the grid.
		StringaExportDataGrid1 = Command01.CommandText
		Rs_DataTable.Clear()
		Rs_DataTable.Load(Command01.ExecuteReader())
		Command01.Dispose()
		DataGrid1.InitializeLifetimeService()
		BindingSource1 = New BindingSource(Rs_DataTable, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = BindingSource1
		If Not DataGrid1.DataSource Is Nothing Then
			For Each Colonna In DataGrid1.Columns
				' Each header is wrapped in an auto-filter cell, giving every column a filter
				' drop-down.
				Colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Colonna.HeaderCell)
				Colonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
			Next
		End If
		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command01)
		
		DataGrid1.ReadOnly = True
		On Error Resume Next
		Dim Nr_col As Integer
		On Error Resume Next
		' Column indexes follow the SELECT order: 0 IDTransazione, 1 budgetitem, 2 NomeConto, 3
		' Description, 4 Ref_Nr, 5 euroDepositi, 6 euroPrelievi, 7 DataReport.
		Nr_col = DataGrid1.Columns.Count - 1
		For i = 0 To Nr_col 
			DataGrid1.Columns.Item(i).ReadOnly = True
		Next i
		DataGrid1.Columns.Item(0).Visible = False
		DataGrid1.Columns.Item(1).HeaderText = "Conto"
		DataGrid1.Columns.Item(1).Visible = False
		DataGrid1.Columns.Item(2).HeaderText = "Budget Item"
		DataGrid1.Columns.Item(2).Width = 520
		DataGrid1.Columns.Item(3).HeaderText = "Descrizione"
		DataGrid1.Columns.Item(3).Width = 300
		DataGrid1.Columns.Item(4).HeaderText = "Ref_Nr"
		DataGrid1.Columns.Item(4).Width = 150
		DataGrid1.Columns.Item(5).HeaderText = "DARE"
		DataGrid1.Columns.Item(6).HeaderText = "AVERE"
		DataGrid1.Columns.Item(7).Width = 100
		' Columns 5 and 6 are the amount columns, shown with two decimals and right-aligned.
		For i = 5 To 6
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns.Item(i).Width = 120
			DataGrid1.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next 
		For i = 1 To 6
			DataGrid1.Columns.Item(i).ReadOnly = True
		Next i
		TraduciFormDataGrid_m_ConciliaBadge()
		Calcola_balance()
	End Sub
	''' <summary>
	''' Setting N_riga to 0 makes the next Salvataggio add a new row instead of editing one.
	''' </summary>
	Private Sub Prepara_inserimento()
		Azzera()
		N_riga = 0
		C_Conto = 0
		C_IdGruppo = 0
		C_Donor = 0
		DataCombo2.Text = ""
		DcProgetto.Focus()
	End Sub
End Class
