' Form event handlers that check the interim, date range, project and period inputs, then build
' Excel workbooks and database-backed Access reports. The report button checks the dates and loads
' a template into the shared MyXl workbook. It then runs a fixed chain of export calls, optionally
' adds per-year planning sheets and lookup lists, and saves under a name built from Nome, numero
' and the project's short title. Shared state such as Id_Progetto, N_revisione, cn and MyXl is
' read across handlers rather than passed. The end-date field reformats its text on Enter and
' refreshes the summary.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.Office.Interop.Excel
Partial Friend Class Gestione_BudgetReportAndSALExtra
	Inherits System.Windows.Forms.Form
	
	Public WithEvents DataClose As System.Windows.Forms.TextBox
	Public WithEvents DataAvvio As System.Windows.Forms.TextBox
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	
	''' <summary>
	''' Needs interim text, both dates, a project and a period. ControllaInterim runs before
	''' Analysis, Excel is hidden, and the workbook is saved with "CashA" in its name.
	''' </summary>
	Private Sub Command39_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command39.Click
		If IsNothing.IsNt(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		' Or, not OrElse, evaluates all three checks; any empty one shows the incomplete message
		' and returns focus to the interim box.
		If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Or IsNothing.IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(Id_periodo) Then
			MsgBox(S_NonCompleto)
			DCInterim.Focus()
			Exit Sub
		End If
		
		Call ControllaInterim()
		Call Analysis()
		MyXl.Application.Visible = False
		NomeFile = Nome & numero & "CashA" & CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
		Call Salva()
	End Sub
	
	Private Sub Command46_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command46.Click
		Dim rigat As Integer
		Dim colonna As Integer
		If IsNothing.IsNt(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Or IsNothing.IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(Colonne.Text) Then
			MsgBox(S_NonCompleto)
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataFine.Text) Then Exit Sub
		If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
		
		' These exits give no message, but they ensure the CDate conversions below get parseable
		' date text.
		If Not IsDate(DataFine.Text) Then Exit Sub
		If Not IsDate(DataInizio.Text) Then Exit Sub
		Call ControllaInterim()
		NomeContabilità = "partitadoppiaextra"
		Anno = Year(CDate(DataInizio.Text))
		Me.AnnoF = Year(CDate(DataFine.Text))
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Nome_tabella = NomeTabellaBudget
		' A missing revision defaults to 0. Passing it through Revisions.Text shows it on screen,
		' and CInt reads the integer back.
		If IsNothing.IsNt(N_revisione) Then N_revisione = 0
		Revisions.Text = N_revisione
		N_revisione = CInt(Revisions.Text)
		
		Call CreaViewDateReport(Id_Progetto)
		' The 2022 template is loaded when V_vellalor is False, otherwise the 2018 one.
		If V_vellalor = False Then
			Call GetExcel(NomeFolderTemp & "\NewStdTemplate2022.xlsx")
		Else
			Call GetExcel(NomeFolderTemp & "\NewStdTemplate2018.xlsx")
		End If
		
		Cursor.Current = System.Windows.Forms.Cursors.Default
		' These exports fill the same workbook in this order. The third passes DataInizio/DataFine
		' where the first two pass DataAvvio/DataClose.
		Call ExpWip(CInt(Colonne.Text), CDate(DataAvvio.Text), CDate(DataClose.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CShort(Colonne.Text), N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)
		Call EsportaStTemplate(CInt(Colonne.Text), CDate(DataAvvio.Text), CDate(DataClose.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CShort(Colonne.Text), N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)
		Call EsportaStTemplateExp(CInt(Colonne.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CShort(Colonne.Text), N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)
		
		Dim AnnoI As Integer
		AnnoI = Year(CDate(DataInizio.Text))
		Dim AnnoF As Integer
		AnnoF = Year(CDate(DataFine.Text))
		If MsgBox(S_AskExpDetMep, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
			Dim S_Id As Integer
			S_Id = CaricaValore("progetti", "IdSede", "id", Id_Progetto)
			Ripara_PrevisionaleRapido(Id_Progetto, False)
			Update_SpesoPrevSC(Id_Progetto, S_Id)
			Call CaricaMepTemp(Id_Progetto, 0, CDate(DataInizio.Text), CDate(DataFine.Text))
			FoglioNr = 1
			Dim rs As New ADODB.Recordset
			' Years come newest first. MoveLast then MoveFirst makes RecordCount cover the whole
			' set before the loop.
			rs.Open("SELECT ANNO FROM PrevisionaleAnno  where idproposta = " & Id_Progetto & " GROUP BY ANNO ORDER BY ANNO DESC", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not rs.EOF Then
				rs.MoveLast()
				Dim N_rec As Integer
				N_rec = rs.RecordCount
				rs.MoveFirst()
				' A single year fills PianFin directly. With several years, each gets a copy of
				' PianFin renamed "PianFin <year>". While FoglioNr stays 1, every copy lands at
				' index 10, so for 2024 then 2023 the 2023 sheet ends up before 2024.
				If N_rec = 1 Then
					AnnoPrev = rs.Fields("anno").Value
					MyXl.Application.Sheets("PianFin").Select()
					Call ExportPrevLocal(CInt(AnnoPrev))
				Else
					i = 1
					Do While Not rs.EOF
						AnnoPrev = rs.Fields("anno").Value
						MyXl.Application.Sheets("PianFin").Select()
						MyXl.Application.Sheets("PianFin").Copy(After:=MyXl.Application.Sheets(9 + FoglioNr - 1))
						MyXl.Application.Sheets(9).Select()
						Stringa = "PianFin " & AnnoPrev
						MyXl.Application.Sheets(9 + FoglioNr).name = Stringa
						FocusSheet(Stringa)
						Call ExportPrevLocal(CInt(AnnoPrev))
						rs.MoveNext()
					Loop 
				End If
			End If
			rs.Close()
			FocusSheet("Filtri")
			MyXl.Application.Cells.Select()
			xlSheet.Range("A1").Activate()
			rigat = rigat + 1
			colonna = 0
			rrcd1.Open("select descrizione from valute order by descrizione", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rigat = 8
			colonna = 43
			Stringa = "H8"
			MyXl.Application.Range(Stringa).Activate()
			xlSheet.Range(Stringa).CopyFromRecordset(rrcd1)
			
			rrcd1.Close()
			
			rrcd1.Open("select città from elencosedi order by città", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rigat = 8
			colonna = 42
			Stringa = Lettera(colonna)
			Stringa = "G8"
			MyXl.Application.Range(Stringa).Activate()
			xlSheet.Range(Stringa).CopyFromRecordset(rrcd1)
			
			rrcd1.Close()
			
			' Accounts come from fixed project 10000001, limited to mastro 4 and groups starting
			' "B.", and skipping report codes ending in ".0".
			rrcd1.Open("select Contoreport,Nomeconto from Conti where idprogetto = " & "10000001" & " and not contoreport like '%.0' and idmastro=4 and idgruppi like 'B.%' order by Contoreport", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rigat = 8
			colonna = 44
			Stringa = Lettera(colonna)
			Stringa = "I8"
			MyXl.Application.Range(Stringa).Activate()
			xlSheet.Range(Stringa).CopyFromRecordset(rrcd1)
			
			rrcd1.Close()
			
			rigat = 8
			MyXl.Application.Cells(6, 7).Select()
		End If
		
		MyXl.Application.Visible = False
		MyXl.Application.Visible = False
		' The assets export always runs; the accounting and journal exports run only after a Yes.
		' The journal export first makes Excel visible and focuses "Journal (2)".
		Call EsportaStTemplateAssets(CInt(Colonne.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CShort(Colonne.Text), N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)
		If MsgBox(S_AskExpDetContab, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
			Call Exp_StdPD(CInt(Colonne.Text), CDate(DataAvvio.Text), CDate(DataClose.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CShort(Colonne.Text), N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)
		End If
		MyXl.Application.Visible = False
		If MsgBox(S_AskExpDetCP, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
			MyXl.Application.Visible = True
			FocusSheet("Journal (2)")
			Call Exp_StdJournal(Id_Progetto, DCValute.Text, CDate(DataAvvio.Text), CDate(DataClose.Text), CDate(DataInizio.Text), CDate(DataFine.Text))
		End If
		' "Report" in the name keeps this file apart from the "CashA" export of the same project.
		NomeFile = Nome & numero & "Report" & CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
		Call Salva()
	End Sub
	
	Private Sub CommandEco_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandEco.Click
		' Opens the Access report "Sal" from the database at Percorso_db.
		Call AccessReport(Percorso_db, "Sal", 2)
	End Sub
	
	Private Sub CommandClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandClose.Click
		Me.Close()
	End Sub
	
	Private Sub CommandFin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandFin.Click
		
		' Resume Next lets the DROP fail silently when the view does not exist yet. Err.Clear
		' before CREATE means only a creation failure is shown.
		On Error Resume Next
		
		sql = "Drop view QueryStampaSal"
		cn.Execute(sql)
		
		' The view is rebuilt on every click so the report reads only the current project's
		' Stampasal rows.
		sql = "Create view QueryStampaSal as ("
		sql = sql & vbCrLf & " Select * from Stampasal where idprogetto = " & Id_Progetto
		
		sql = sql & vbCrLf & " )"
		Err.Clear()
		cn.Execute(sql)
		If Err.Number <> 0 Then
			MsgBox(Err.Description)
			Exit Sub
		End If
		
		Call AccessReport(Percorso_db, "ReportStampaSal", 2)
	End Sub
	
	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
		With DataFine
			' Selecting the whole text on entry lets typing replace the date outright.
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' On Enter, Formatta_data normalises the text and sets valida; invalid input leaves the
		' field as typed. After that, the view is rebuilt, empty start or end dates are filled
		' from DataAvvio or DataClose, and the summary is resized, refilled and totalled in that
		' order.
		If KeyAscii = 13 Then
			If IsNothing.IsNt(DataFine.Text) Then Exit Sub
			Val_Data = DataFine.Text
			Call Formatta_data(Val_Data, valida)
			If Not valida Then Exit Sub
			DataFine.Text = Val_Data

			Call CreaVista()
			If IsNothing.IsNt(DataInizio.Text) Then DataInizio.Text = CStr(DataAvvio.Text)
			If IsNothing.IsNt(DataFine.Text) Then DataFine.Text = CStr(DataClose.Text)
			
			Call Ridimensiona_riepilogo()
			Call VisualizzaFinanziari()
			Call Calcola_totali()
		End If
		' The key is written back unchanged; only a zero code would be marked handled and dropped.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
