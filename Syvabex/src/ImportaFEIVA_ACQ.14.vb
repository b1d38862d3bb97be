' Finalises an invoice held in the per-workstation table FE_Temp<NomePc>. Command8_Click checks
' the header and the rows, writes project, site, date, contact, currency and payment values into
' them, and refuses a contact/date/number that Partitadoppia already holds. It then calls the save
' and registration routines and rebuilds the work tables for the next invoice. AddComboConti,
' AddComboIdTraiva and AddComboBadge each add a lookup combo column to DataGrid3 only when that
' column is absent, and FillCella copies stored values from hidden cells into those combos. The
' DCProgetti handlers move focus through the header fields in entry order.
Option Explicit On
Imports ADODB
Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form
	Private Sub Command8_Click (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click

		' The payment id is written to row ID 1 before any validation, so it is kept even when a
		' check below fails.
		If Not IsNothing.IsNt(C_Pagamento) Then
			sql = "UPDATE FE_Temp" & NomePc & " Set IdPagamento = " & C_Pagamento & " WHERE ID = 1"
			cn.Execute(sql)
		End If
		
		' Only the first failing check in this chain shows its message and moves focus; nothing is
		' saved on that path.
		If Not IsNumeric(C_Valuta) Then
			MsgBox(S_SelCurr())
		ElseIf Not IsDate(Data.Text) Then 
			MsgBox(S_WrongDate)
			Data.Focus()
			Errore = True
		ElseIf Not IsDate(Data_report.Text) Then 
			MsgBox(S_WrongDate)
			Data_report.Focus()
			Errore = True
		ElseIf Not IsDate(Data_report.Text) Then 
			MsgBox(S_WrongDate)
			Data_report.Focus()
			Errore = True
		ElseIf IsNothing.IsNt(C_ProgettoR) Then 
			MsgBox(S_MancaProgetto)
			Errore = True
		ElseIf IsNothing.IsNt(C_SedeComp) Then 
			MsgBox(S_MancaSede)
			DCProgetti.Focus()
			Errore = True
		Else
			' Without a separate administrative site, the competence site stands in for it, so the
			' next check only fails when the competence site itself is missing.
			If Not UsaSedeAmm Then
				C_SedeAmm = C_SedeComp
			End If
			If IsNothing.IsNt(C_SedeAmm) Then 
				MsgBox(S_MancaSede)
				ComboSedeAmm.Focus()
				Errore = True
			ElseIf IsNothing.IsNt(C_Pagamento) Then 
				MsgBox("Mancano le condizioni di pagamento")
				DataPagamto.Focus()
				Errore = True
			Else
				sql = "UPDATE FE_Temp" & NomePc & " Set IdPagamento = " & C_Pagamento & " WHERE ID = 1"
				cn.Execute(sql)
				Dim d1 As Date
				Dim d2 As Date
				d1 = CDate(Data.Text) : d2 = CDate(Data_report.Text)
				' ControllaDate must return True for the chosen project and site and also for
				' project 0 with Id_SedeGlobale, or the save stops.
				If Not ControllaDate(d1, d2, C_ProgettoR, C_SedeComp) Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					
					Exit Sub
				Else
					d1 = CDate(Data.Text) : d2 = CDate(Data_report.Text)
					If Not ControllaDate(d1, d2, 0, Id_SedeGlobale) Then 
						MsgBox(S_WrongDate, MsgBoxStyle.Critical)
						
						Exit Sub
					End If
				End If
				' The payment branch is optional. When DataPag is filled, an account is required,
				' plus a contact if F_UsaContatto says so, and the date must pass both the global
				' and the project ControllaDate checks.
				If IsNothing.IsNt(DataPag.Text) Then
				Else
					If IsNothing.IsNt(C_contoPag) Then 
						MsgBox(S_MancaConto)
						DCBItem.Focus()
						Exit Sub
					Else
						' The same payment date is passed as both dates, so the check is on a
						' single day.
						d1 = CDate(DataPag.Text) : d2 = CDate(DataPag.Text)
						If Not ControllaDate(d1, d2, 0, Id_SedeGlobale) Then
							MsgBox(S_WrongDate, MsgBoxStyle.Critical)
							
							DataPag.Focus()
							Exit Sub
						End If
						If F_UsaContatto(C_contoPag) Then 
							If IsNothing.IsNt(C_ContattoPag) Then 
								MsgBox(S_MancaDebitor)
								DcConto.Focus()
								Exit Sub
							End If
						End If
						d1 = CDate(DataPag.Text) : d2 = CDate(DataPag.Text)
						If Not ControllaDate(d1, d2, C_ProgettoR, C_SedeComp) Then
							MsgBox(S_WrongDate, MsgBoxStyle.Critical)
							
							DataPag.Focus()
							Exit Sub
						End If
					End If
				End If
				
				' Rows with a non-zero taxable amount and no positive IdTraiva block the save.
				' Rows whose taxable amount is zero or NULL may lack a VAT treatment.
				sql = "SELECT * FROM FE_Temp" & NomePc & " where (IdTraiva Is NULL Or Not IdTraiva > 0) And (ImponibileImporto <>0 ) And Not ImponibileImporto Is NULL"
				rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not rrcd1.EOF Then
					rrcd1.Close()
					MsgBox("Manca Trattamento IVA !!")
					
					Exit Sub
				End If
				
				rrcd1.Close()
				
				' The same rule applies to the account: every row with a taxable amount needs a
				' positive idConto.
				sql = "SELECT * FROM FE_Temp" & NomePc & " where (idConto Is NULL Or Not idConto > 0) And (ImponibileImporto <>0 ) And Not ImponibileImporto Is NULL"
				rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not rrcd1.EOF Then
					rrcd1.Close()
					MsgBox(S_MancaConto)
					
					Exit Sub
				End If
				
				rrcd1.Close()
				
				' Row ID 1 carries the header fields. The keyset cursor with pessimistic locking
				' lets rrcd1 be updated in place.
				sql = "SELECT * FROM FE_Temp" & NomePc & " where id = 1 order by ID"
				rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not rrcd1.EOF Then
					rrcd1.Fields("IdProgettorendiconto").Value = C_ProgettoR
					rrcd1.Fields("IdSedeComp").Value = C_SedeComp
					rrcd1.Fields("IdSedeAmm").Value = C_SedeAmm
					rrcd1.Fields("DataTransazione").Value = Data.Text
					rrcd1.Fields("DataReport").Value = Data_report.Text
					rrcd1.Fields("IdContatto").Value = C_Contatto
					rrcd1.Fields("IdValuta").Value = C_Valuta
					rrcd1.Fields("IdPagamento").Value = C_Pagamento
					rrcd1.Update()
				End If
				
				rrcd1.Close()
				
				' Only rows whose ImponibileImporto+Imposta is non-zero and not NULL get the
				' project and sites. For example, 100 taxable and -100 tax sum to 0, so that row
				' is left unchanged. The sum is NULL if either column is NULL.
				sql = "SELECT * FROM FE_Temp" & NomePc & " where (ImponibileImporto+Imposta <> 0) and not (ImponibileImporto+Imposta IS NULL) order by ID"
				rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				Do While Not rrcd1.EOF
					rrcd1.Fields("IdProgettorendiconto").Value = C_ProgettoR
					rrcd1.Fields("IdSedeComp").Value = C_SedeComp
					rrcd1.Fields("IdSedeAmm").Value = C_SedeAmm
					
					rrcd1.Update()
					rrcd1.MoveNext()
				Loop
				 
				rrcd1.Close()
				
				' An invoice counts as a duplicate when Partitadoppia has the same contact,
				' invoice date and purchase invoice number as any staged row.
				sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
				sql = sql & vbCrLf & " where exists" 
				sql = sql & vbCrLf & "(Select idcontatto from Partitadoppia" 
				sql = sql & vbCrLf & "      Where idcontatto = F.idcontatto" 
				sql = sql & vbCrLf & "      And datafattura = F.data" 
				sql = sql & vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"
				rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not rrcd1.EOF Then
					rrcd1.Close()
					
					MsgBox("Fattura già registrata!!!!") : Exit Sub
				End If
				
				rrcd1.Close()
				
				' The contact record is saved before the accounting registration, and the invoice
				' after it.
				SalvaAnagrafica()
				
				' A Tipoiva containing V anywhere takes the LggRegistraV path; every other value
				' takes LggRegistraA.
				If Tipoiva Like "*V*" Then
					LggRegistraV()
				Else
					LggRegistraA()
				End If
				
				SalvaFattura()
				
				'PAGAMENTO
				On Error Resume Next
				' From here On Error Resume Next is in force, so a failing payment registration
				' does not stop the rest. Its error is shown once below and then cleared.
				If Not IsNothing.IsNt(DataPag.Text) And Not IsNothing.IsNt(C_contoPag) Then
					If F_UsaContatto(C_contoPag) Then
						If Not IsNothing.IsNt(C_ContattoPag) Then LggRegistraPag()
					Else
						LggRegistraPag()
					End If
				End If
				If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()
				
				'FINE PAGAMENTO 
				
				RidimensionaRipartisci()
				' Errors are still being resumed, so the DROP may fail when the table does not
				' exist without stopping the CREATE.
				sql = "DROP TABLE FatturaEl_" & NomePc
				cn.Execute(sql)
				sql = "CREATE TABLE FatturaEl_" & NomePc & "("
				sql = sql & vbCrLf & "  id int Not NULL Identity(1,1)"
				sql = sql & vbCrLf & ",  Testo nvarchar (4000)  NULL "
				sql = sql & vbCrLf & ") "
				cn.Execute(sql)
				
				On Error Resume Next
				sql = "DROP TABLE RIFatturaEl_" & NomePc
				cn.Execute(sql)
				' Unlike FatturaEl_, this table's Testo column is nvarchar(MAX), so it is not
				' capped at 4000 characters.
				sql = "CREATE TABLE RIFatturaEl_" & NomePc & "("
				sql = sql & vbCrLf & "  id int NOT NULL Identity(1,1)"
				sql = sql & vbCrLf & ",  Testo nvarchar (MAX)  NULL "
				sql = sql & vbCrLf & ") "
				cn.Execute(sql)
				
				' The header state is cleared so the form is ready for the next invoice.
				Data_report.Text = ""
				DataDoc.Text = ""
				
				TFatt.Text = "0,00"
				C_Contatto = 0
				C_Valuta = 0
				C_Pagamento = 0
				C_Tipo_Contatto = 0

				InitFE()
				RidimensionaIntestazione()
				RidimensionaDettaglio()
				RidimensionaPiede()
				RidimensionaXML()
				AzzeraAnagrafica()
				' Reports any error raised since the clear after the payment step, including the
				' table rebuild and the resets.
				If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical) : Err.Clear()
			End If
		End If
		
	End Sub

	Private Sub CommandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandClose.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Builds the account combo from the current project and adds it only when DataGrid3 has no
	''' BLine column yet. The badge and VAT columns are chained from here.
	''' </summary>
	Private Sub AddComboConti()
		If IsNothing.IsNt(C_ProgettoR) Then Exit Sub
		Apri_Cs()
		DtBLine = New DataTable
		
		Dim Stringa As String : Stringa = ""
		
		If DataGrid3.Columns("BLine") Is Nothing Then
			'-------------------------------------------------------------BLine-----------------------------------------------
			
			Stringa = "SELECT "
			Stringa = Stringa & vbCrLf & " IDConto"
			' Option10 sets the label order, and the same expression is used in ORDER BY so the
			' list sorts by its shown text.
			If Option10.Checked Then
				Stringa = Stringa & vbCrLf & "  , ContoReport  + ' ' + NomeConto "
			Else

				Stringa = Stringa & vbCrLf & "  , NomeConto + ' ' + ContoReport "
			End If
			Stringa = Stringa & vbCrLf & " as BLine "
			
			Stringa = Stringa & vbCrLf & " FROM  Conti  "
			Stringa = Stringa & vbCrLf & " where "
			
			' Project 10000001 is treated as the general project and limited to its Idmastro 4
			' accounts. Any other project lists its own accounts.
			If Not IsNothing.IsNt(C_ProgettoR) And C_ProgettoR <> 10000001 Then
				Stringa = Stringa & vbCrLf & " (IdProgetto = " & C_ProgettoR & ")" 
			Else
				Stringa = Stringa & vbCrLf & " (IdProgetto = 10000001 and  Idmastro = 4) "        'solo i conti economici  
			End If
			
			' With Option12 checked, a specific project also gets the general Idmastro 4 accounts.
			' For example, project 25 gives IdProgetto=25 OR (10000001, 4) OR the B.% clause
			' below.
			If Option12.Checked And Not IsNothing.IsNt(C_ProgettoR) And C_ProgettoR <> 10000001 Then
				'aggiunge solo i conti generali ( proprio del progetto)
				Stringa = Stringa & vbCrLf & " OR (IdProgetto = 10000001 and Idmastro = 4)"
			End If
			
			' General accounts of mastro 3 whose IdGruppi starts with "B." are always offered.
			Stringa = Stringa & vbCrLf & " OR (IdProgetto = 10000001 and Idmastro = 3 and IdGruppi like 'B.%')"
			
			Stringa = Stringa & vbCrLf & " ORDER by "
			If Option10.Checked Then
				Stringa = Stringa & vbCrLf & " ContoReport  + ' ' + NomeConto "
			Else

				Stringa = Stringa & vbCrLf & " NomeConto + ' ' + ContoReport "
			End If
			
			Dim cmdBLine As New SqlClient.SqlCommand(Stringa, cs)
			Dim daBLine As New SqlClient.SqlDataAdapter(cmdBLine)
			
			DtBLine.Clear()
			DtBLine.Load(cmdBLine.ExecuteReader())
			ColBLine.Name = "BLine"
			ColBLine.DataSource = DtBLine
			ColBLine.DisplayMember = "BLine"
			ColBLine.DataPropertyName = "BLine"
			ColBLine.ValueMember = "IDConto"
			ColBLine.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
			BsBLine.DataSource = DtBLine
			
			
			' The connection is closed once DtBLine has been loaded; the column keeps its rows
			' because they are held in DtBLine.
			Cs_close(cs, cmdBLine)
			
			DataGrid3.Columns.Add(ColBLine)
			ColBLine.Width = 300
			DataGrid3.Columns("BLine").Visible = True
			'------------------------------------------------------------------------------------------
			
			If L_BadgeCol = True Then
				' The badge column and the cell fill run only when L_BadgeCol is True, while the
				' VAT column is added in every case.
				AddComboBadge()
				FillCella()
			End If
			
			AddComboIdTraiva()
		End If
	End Sub
	Private Sub AddComboIdTraiva()
		Apri_Cs()
		
		DtTipoIva = New DataTable
		If DataGrid3.Columns("CBTraiva") Is Nothing Then
			
			sql = "SELECT IdAutoNumber, Descrizione,Tipo, Sigla, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
			sql = sql & vbCrLf & " From IvaTrattamento IT"
			' BETWEEN is inclusive, so treatments with Tipo 2 through 89 are listed.
			sql = sql & vbCrLf & " WHERE Tipo between 2 and 89"
			sql = sql & vbCrLf & "  ORDER BY Tipo, Sigla, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
			SalvaInTxtComando(sql)

			Dim cmd As New SqlClient.SqlCommand(sql, cs)
			Dim da As New SqlClient.SqlDataAdapter(cmd)
			DtTipoIva.Clear()
			DtTipoIva.Load(cmd.ExecuteReader())
			ColTipoIva.Name = "CBTraiva"
			ColTipoIva.DataSource = DtTipoIva
			ColTipoIva.DisplayMember = "Descrizione"
			ColTipoIva.DataPropertyName = "Descrizione"
			' The combo shows the description and holds IdAutoNumber as its value.
			ColTipoIva.ValueMember = "IdAutoNumber"
			ColTipoIva.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
			BsTipoIva.DataSource = DtTipoIva
			
			Cs_close(cs, cmd)
			
			DataGrid3.Columns.Add(ColTipoIva)
			ColTipoIva.Width = 200
			DataGrid3.Columns("CBTraiva").Visible = True
		End If
	End Sub
	Private Sub AddComboBadge()
		Apri_Cs()
		DtBadge = New DataTable
		
		Dim Stringa As String : Stringa = ""
		'solo il dgr3
		If DataGrid3.Columns("CBadge") Is Nothing Then
			'-------------------------------------------------------------Badge-----------------------------------------------
			
			Stringa = "SELECT "
			Stringa = Stringa & vbCrLf & " IDContatto"
			' ISNULL keeps a contact whose company name or badge is missing in the list, instead
			' of giving a NULL label.
			Stringa = Stringa & vbCrLf & "  , ISNULL(NomeSocietà, '') + ' ' + ISNULL(Badge, '') "
			Stringa = Stringa & vbCrLf & " as CBadge "
			
			Stringa = Stringa & vbCrLf & " FROM  Contatti  "
			
			Stringa = Stringa & vbCrLf & " ORDER by "
			Stringa = Stringa & vbCrLf & " NomeSocietà + ' ' + Badge "
			
			Dim cmdBadge As New SqlClient.SqlCommand(Stringa, cs)
			Dim daBadge As New SqlClient.SqlDataAdapter(cmdBadge)
			
			DtBadge.Clear()
			DtBadge.Load(cmdBadge.ExecuteReader())
			ColBadge.Name = "CBadge"
			ColBadge.DataSource = DtBadge
			ColBadge.DisplayMember = "CBadge"
			ColBadge.DataPropertyName = "CBadge"
			ColBadge.ValueMember = "IDContatto"
			ColBadge.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
			BsBadge.DataSource = DtBadge
			
			
			Cs_close(cs, cmdBadge)
			
			DataGrid3.Columns.Add(ColBadge)
			ColBadge.Width = 180
			'-----------------------------------------------------------------------------------
			DataGrid3.Columns("CBadge").Visible = True
			
		End If
	End Sub
	''' <summary>
	''' Loads each combo cell from the value stored in a companion cell (Check1, DesIva, Check2) of
	''' the same row, in DataGrid3 and DataGrid1.
	''' </summary>
	Private Sub FillCella()
		Dim i As Integer
		If DataGrid3 Is Nothing Then
			
			Exit Sub
		ElseIf IsNothing.IsNt(DataGrid3.Rows.Count) Then 
			Exit Sub
		End If
		' Errors while setting cells are ignored, so one row that cannot be set does not stop the
		' rest.
		On Error Resume Next
		DataGrid3.Rows(0).Selected = True
		
		For i = 0 To DataGrid3.RowCount - 1
			DataGrid3.Rows(i).Selected = True
			With DataGrid3.Rows(i)
				If Not IsNothing.IsNt(DataGrid3.Rows(i).Cells("Check1").Value) Then
					Stringa = DataGrid3.Rows(i).Cells("Check1").Value
					Dim bl As DataGridViewComboBoxCell : bl = .Cells("Bline")
					bl.Value = Stringa
				End If
				' A row without DesIva gets an empty VAT combo, so no value is left over from
				' before.
				If Not IsNothing.IsNt(DataGrid3.Rows(i).Cells("DesIva").Value) Then
					Stringa = DataGrid3.Rows(i).Cells("DesIva").Value
					Dim bg As DataGridViewComboBoxCell : bg = .Cells("CBTraiva")
					bg.Value = Stringa
				Else
					
					Stringa = ""
					Dim bg As DataGridViewComboBoxCell : bg = .Cells("CBTraiva")
					bg.Value = Stringa
				End If
				If Not DataGrid3.Columns("CBadge") Is Nothing Then
					
					' For an account where F_UsaBadge is False, the badge cell is tinted and the
					' staged badge is cleared in the FE_Temp row whose ID equals the grid index i.
					If Not IsDBNull(DataGrid3.Rows(i).Cells("IdConto").Value) Then
						Dim ck As Double : ck = DataGrid3.Rows(i).Cells("IdConto").Value
						If Not IsNothing.IsNt(ck) And Not F_UsaBadge(ck) Then
							DataGrid3.Rows(i).Cells("CBadge").Style.BackColor = Color.LightYellow
							
							sql = "Update FE_Temp" & NomePc & " Set Badge = NULL, IdContattobadge=0   where ID = " & i
							cn.Execute(sql)
						End If
					End If
					
					
					If Not IsNothing.IsNt(DataGrid3.Rows(i).Cells("Check2").Value) Then
						Stringa = DataGrid3.Rows(i).Cells("Check2").Value
						Dim bl As DataGridViewComboBoxCell : bl = .Cells("CBadge")
						bl.Value = Stringa
						
					End If
				End If
			End With
			DataGrid3.Rows(i).Selected = False
		Next
		
		
		' DataGrid1 gets only the account combo, named Blined, loaded from Check1.
		For i = 0 To DataGrid1.Rows.Count - 1
			DataGrid1.Rows(i).Selected = True
			If Not IsNothing.IsNt(DataGrid1.Rows(i).Cells("Check1").Value) Then
				Stringa = DataGrid1.Rows(i).Cells("Check1").Value
				Dim bl As DataGridViewComboBoxCell : bl = DataGrid1.Rows(i).Cells("Blined")
				bl.Value = Stringa
				
			End If
			DataGrid1.Rows(i).Selected = False
		Next
	End Sub
	Private Sub FillCellaDG1()
		Dim i As Integer

		If DataGrid1 Is Nothing Then
			
			Exit Sub
		ElseIf IsNothing.IsNt(DataGrid1.Rows.Count) Then 
			Exit Sub
		End If
		DataGrid1.Rows(0).Selected = True
		
		' The outer For Each repeats the full inner pass once per row, so n rows give n×n copies
		' of the same values.
		For Each w As DataGridViewRow In DataGrid1.Rows
			
			For i = 0 To DataGrid1.Rows.Count - 1
				DataGrid1.Rows(i).Selected = True
				If Not IsNothing.IsNt(DataGrid1.Rows(i).Cells("Check1").Value) Then
					Stringa = DataGrid1.Rows(i).Cells("Check1").Value
					Dim bl As DataGridViewComboBoxCell : bl = DataGrid1.Rows(i).Cells("Blined")
					bl.Value = Stringa
					
				End If
			Next
		Next
		
	End Sub
	
    ''' <summary>
    ''' Focus goes back to Combo4 or DCSezionale while the VAT type or VAT register is unset.
    ''' Otherwise the current project title is shown and selected, so typing replaces it.
    ''' </summary>
    Private Sub DCProgetti_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCProgetti.Enter
        If IsNothing.IsNt(Tipoiva) Then
            Combo4.Focus()
        ElseIf IsNothing.IsNt(Sezionale_Iva) Then 
			DCSezionale.Focus()
        Else


            If Not IsNothing.IsNt(C_ProgettoR) Then DCProgetti.Text = CaricaValoriControlli.CaricaValore("Progetti", "TitoloBreve", "ID", C_ProgettoR)
            DCProgetti.Select(0, Len(DCProgetti.Text))
        End If
    End Sub

    Private Sub DCProgetti_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DCProgetti.KeyPress
        ' Only Enter (13) and Tab (9) move on. A project above 10000001 goes to the administrative
        ' site when UsaSedeAmm is on, otherwise to the date. Project 10000001 itself goes to
        ' ComboSede.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_ProgettoR) Then
                If C_ProgettoR > 10000001 Then
                    If UsaSedeAmm() Then
                        ComboSedeAmm.Focus()
                    Else
                        Data.Focus()
                    End If
                Else
                    ComboSede.Focus()
                End If
            End If
        End If
    End Sub
End Class
