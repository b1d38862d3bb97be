' Generates currency-rate period rows for a project and handles keyboard flow and validation for
' the project form's fields. Memorizza_Tassi reads the project's local currencies and its report
' dates, then adds rows to cambi so each currency has back-to-back periods from the project start
' up to each report date, every new row with Tasso 1 and TassoCalcolato 0. The other handlers
' select a field's text when it is entered, move focus along a fixed field order on Enter or Tab,
' check dates through Formatta_data, and build and duplicate-check the project description. All of
' it shares the connection cn, the record sets rrcd0, rrcd1, rrcd2 and rrcd10, the query text
' TblInput, and Id_Progetto and C_Sede.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class Project
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Does nothing when the site or project is empty, when the project's InfoEuro flag is true, or
	''' when cambi already holds any row for the project, so rate periods are only generated into an
	''' empty table for that project.
	''' </summary>
	Private Sub Memorizza_Tassi()
		If IsNothing.IsNt(C_Sede) Then Exit Sub
		If IsNothing.IsNt(Id_Progetto) Then Exit Sub
		TblInput = "Select infoeuro from progetti where id = " & Id_Progetto
		rrcd2.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' With InfoEuro set, Aggiorna_DateIE runs instead and no rate rows are written.
		If rrcd2.Fields("InfoEuro").Value Then
			Call Aggiorna_DateIE()
			Close_rrcd()
			Exit Sub
		Else
			rrcd2.Close()
		End If
		
		TblInput = "Select * FROM  cambi  "
		
		
		TblInput = TblInput & " where Idprogetto = " & Id_Progetto
		rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rrcd0.EOF Then
			rrcd0.Close()
			Exit Sub
		End If
		
		' Joins the site's local currencies to the project so that each row carries the currency
		' id plus the project start (IdDateStart) and end (IdDateProroga) dates used as the date
		' window.
		TblInput = "Select valuteloco.*, progetti.id As IdProgetto, progetti.IdDateStart As DataInizio, progetti.IdDateProroga As DataFine " & "from valuteloco INNER JOIN progetti On valuteloco.IdSede = progetti.IdSede"
		TblInput = TblInput & " Where (progetti.id  = " & Id_Progetto & ")"
		rrcd2.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		Do While Not rrcd2.EOF
			' A currency row with id 1001 ends the whole method at once, after closing record sets
			' through Close_rrcd.
			If rrcd2.Fields("id").Value = 1001 Then
				Close_rrcd()
				
				Exit Sub
			End If
			If IsNothing.IsNt(rrcd2.Fields("id").Value) Then Exit Do
			
			' Dates are written as year-month-day and parsed with CONVERT style 102; the ascending
			' order lets each period start the day after the previous report date.
			TblOutput = "Select IdData From datereport WHERE (ID = " & Id_Progetto & " ) And (KindOfReport Like N'report') " & "AND (IdData BETWEEN  CONVERT(DATETIME, '" & Year(rrcd2.Fields("Datainizio").Value) & "-" & Month(rrcd2.Fields("Datainizio").Value) & "-" & Day(rrcd2.Fields("Datainizio").Value) & "', 102) AND " & " CONVERT(DATETIME, '" & Year(rrcd2.Fields("DataFine").Value) & "-" & Month(rrcd2.Fields("DataFine").Value) & "-" & Day(rrcd2.Fields("DataFine").Value) & "', 102)  ) order by iddata"
			
			
			rrcd10.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			
			' Exit Do here leaves the currency loop, not a date loop, so a project without report
			' dates in its window gets no rows for this or any later currency.
			If rrcd10.EOF Then
				Exit Do
			End If
			' DataInizio is the cursor: the first day not yet covered by a period for this
			' currency. It starts at the project start and carries over from one report date to
			' the next.
			Dim DataInizio As Date = rrcd2.Fields("Datainizio").Value
			rrcd10.MoveFirst()
			Do While Not rrcd10.EOF
				Dim D_Data As Date = DateSerial(Year(rrcd10.Fields("iddata").Value), Month(rrcd10.Fields("iddata").Value), Day(rrcd10.Fields("iddata").Value))
				
				
				' Each pass must move DataInizio past D_Data or onto a later day, or the loop
				' would not end.
				Do While DataInizio <= D_Data
					
					Stringa = DataInizio
					
					
					' Finds this currency's existing periods that start on or after the cursor,
					' earliest first, so the first row is the one nearest the cursor.
					TblInput = "SELECT * FROM  cambi  "
					
					
					TblInput = TblInput & " where idValuta =" & rrcd2.Fields("id").Value
					
					TblInput = TblInput & " and Inizio >= CONVERT(DATETIME,  '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "',102)"
					
					TblInput = TblInput & " and Idprogetto = " & Id_Progetto
					TblInput = TblInput & " and idsede = " & C_Sede
					TblInput = TblInput & " order by inizio, fine"
					
					
					rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					
					' No later period exists: a new row covers cursor to report date. Example:
					' cursor 1 Jan, report 31 Mar gives 1 Jan–31 Mar and moves the cursor to 1
					' Apr; DateSerial rolls day 32 into the next month.
					If rrcd1.EOF Then
						rrcd1.AddNew()
						
						rrcd1.Fields("Fine").Value = D_Data
						rrcd1.Fields("Inizio").Value = DataInizio
						
						
						rrcd1.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
						rrcd1.Fields("TassoCalcolato").Value = 0
						rrcd1.Fields("Tasso").Value = 1
						rrcd1.Fields("idsede").Value = C_Sede
						rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
						rrcd1.Update()
						DataInizio = DateSerial(Year(D_Data), Month(D_Data), Day(D_Data) + 1)
					Else
						rrcd1.MoveFirst()
						' A row whose Inizio lies after its Fine is first reset to start on its
						' Fine, so the comparisons below see a valid range.
						If rrcd1.Fields("Inizio").Value > rrcd1.Fields("Fine").Value Then
							rrcd1.Fields("Inizio").Value = rrcd1.Fields("Fine").Value
							rrcd1.Update()
							rrcd1.MoveFirst()
						End If
						
						' From here to the end of the method, run-time errors skip to the next
						' statement instead of stopping it.
						On Error Resume Next
						Dim D_Data1 As Date = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value))
						' Because the query only returns rows with Inizio on or after the cursor,
						' this branch is taken when the row starts on the cursor's own day;
						' DateSerial drops any time part.
						If DataInizio >= D_Data1 Then
							' The report date reaches or passes the row's end, or the row ends in
							' year 2025: the row is kept as it is and the cursor jumps to the day
							' after its Fine.
							If D_Data > rrcd1.Fields("Fine").Value Or D_Data = rrcd1.Fields("Fine").Value Or Year(rrcd1.Fields("Fine").Value) = 2025 Then
								
								DataInizio = rrcd1.Fields("Fine").Value + 1
							Else
								' The report date falls inside the row, so it is split. Example:
								' row 1 Jan–30 Jun, report 31 Mar, cursor 1 Jan gives the old row
								' 1 Apr–30 Jun, a new row 1 Jan–31 Mar, and a cursor of 1 Apr.
								rrcd1.Fields("Inizio").Value = System.DateTime.FromOADate(D_Data.ToOADate + 1)
								rrcd1.Update()
								rrcd1.AddNew()
								
								rrcd1.Fields("Fine").Value = D_Data
								rrcd1.Fields("Inizio").Value = DataInizio
								' Keeps a new row from ending before it starts.
								If rrcd1.Fields("Fine").Value < rrcd1.Fields("Inizio").Value Then
									rrcd1.Fields("Fine").Value = rrcd1.Fields("Inizio").Value
								End If
								
								
								rrcd1.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
								rrcd1.Fields("TassoCalcolato").Value = 0
								rrcd1.Fields("Tasso").Value = 1
								rrcd1.Fields("idsede").Value = C_Sede
								rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
								DataInizio = rrcd1.Fields("Fine").Value + 1
								rrcd1.Update()
							End If
						Else
							
							' The nearest row starts after the cursor. D_Data1 is the day before
							' that row starts: if it equals the report date, the gap ends exactly
							' at the report date and the cursor skips past the row; otherwise a
							' gap row is inserted.
							D_Data1 = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value) - 1)
							Select Case D_Data1
								Case D_Data
									DataInizio = rrcd1.Fields("Fine").Value + 1
								Case Else
									' Example: cursor 1 Jan, next row starting 1 May, report 31
									' Mar gives D_Data1 30 Apr, a new row 1 Jan–30 Apr and a
									' cursor of 1 May, which ends the loop for this report date.
									rrcd1.AddNew()
									
									rrcd1.Fields("Fine").Value = D_Data1
									rrcd1.Fields("Inizio").Value = DataInizio
									If rrcd1.Fields("Fine").Value < rrcd1.Fields("Inizio").Value Then
										rrcd1.Fields("Fine").Value = rrcd1.Fields("Inizio").Value
									End If
									
									
									rrcd1.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
									rrcd1.Fields("TassoCalcolato").Value = 0
									rrcd1.Fields("Tasso").Value = 1
									rrcd1.Fields("idsede").Value = C_Sede
									rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
									DataInizio = rrcd1.Fields("Fine").Value + 1
									rrcd1.Update()
									
							End Select
							
						End If
					End If
					' Closed on each pass so the next pass can reopen it with the moved cursor.
					rrcd1.Close()
				Loop
				rrcd10.MoveNext()
			Loop
			rrcd10.Close()
			rrcd2.MoveNext()
		Loop
		' Ends by closing every record set with errors ignored, because some are already closed or
		' were never opened on this path.
		On Error Resume Next
		rrcd0.Close()
		rrcd1.Close()
		rrcd2.Close()
		rrcd3.Close()
		rrcd20.Close()
		rrcd21.Close()
		Close_rrcd()
	End Sub
	
	''' <summary>
	''' Back_Form runs on close with errors ignored.
	''' </summary>
	Private Sub Project_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Call Back_Form()
	End Sub
	
	''' <summary>
	''' Selecting all text on entry lets typing replace the value; the other Enter handlers below
	''' follow the same pattern.
	''' </summary>
	Private Sub Giorni_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Giorni.Enter
		With Giorni
			.SelectionStart = 0
			.SelectionLength = Len(Giorni.Text)
		End With
	End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) is marked handled so the key adds no character, and focus moves to the
	''' next field in a fixed order.
	''' </summary>
	Private Sub Giorni_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Giorni.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			GiorniFR.Focus()
		End If
	End Sub
	
	Private Sub GiorniFR_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GiorniFR.Enter
		With GiorniFR
			
			.SelectionStart = 0
			.SelectionLength = Len(GiorniFR.Text)
		End With
	End Sub
	
	Private Sub GiorniFR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GiorniFR.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			DcAreaBil.Focus()
		End If
	End Sub
	
	Private Sub MesiExtra_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' An empty field shows 0 before its text is selected.
		If IsNothing.IsNt(MesiExtra.Text) Then MesiExtra.Text = 0
		With MesiExtra
			
			.SelectionStart = 0
			.SelectionLength = Len(MesiExtra.Text)
		End With
	End Sub
	
	Private Sub MesiExtra_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			DcAreaBil.Focus()
		End If
	End Sub
	
	Private Sub IdDateEnd_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddateend.Enter
		With Iddateend
			
			.SelectionStart = 0
			.SelectionLength = Len(Iddateend.Text)
		End With
	End Sub
	
	Private Sub Iddateend_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddateend.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim DatoControllato As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Dim DataTesto As String = Iddateend.Text
			' DataTesto and DatoControllato are read after the call as the formatted text and a
			' flag for whether the date was accepted.
			Formatta_data(DataTesto, DatoControllato)
			' Rejected non-empty text keeps focus with the text selected. Empty rejected text does
			' nothing, so the field may stay blank.
			If DatoControllato = False And Not IsNothing.IsNt(DataTesto) Then
				With Iddateend
					
					.SelectionStart = 0
					.SelectionLength = Len(Iddateend.Text)
					.Focus()
				End With
			Else
				If DatoControllato Then
					Iddateend.Text = DataTesto
					' OrElse keeps CDate from running on an empty start date. A missing start
					' date, or one after the end date, sends the user back to the start field.
					If IsNothing.IsNt(Iddatestart.Text) OrElse CDate(Iddatestart.Text) > CDate(Iddateend.Text) Then
						
						Iddatestart.Focus()
					Else
						IdDateProroga.Focus()
					End If
				End If
			End If
		End If
	End Sub
	
	Private Sub IdDateProroga_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdDateProroga.Enter
		' An empty extension date starts out as a copy of the end date.
		If Not IsNothing.IsNt(Iddateend.Text) And IsNothing.IsNt(IdDateProroga.Text) Then IdDateProroga.Text = Iddateend.Text
		With IdDateProroga
			
			.SelectionStart = 0
			.SelectionLength = Len(IdDateProroga.Text)
		End With
	End Sub
	
	Private Sub IdDateProroga_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IdDateProroga.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim DatoControllato As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Dim DataTesto As String = IdDateProroga.Text
			Formatta_data(DataTesto, DatoControllato)
			If DatoControllato = False And Not IsNothing.IsNt(DataTesto) Then
				With IdDateProroga
					
					.SelectionStart = 0
					.SelectionLength = Len(IdDateProroga.Text)
					.Focus()
				End With
			Else
				If DatoControllato Then
					IdDateProroga.Text = DataTesto
					' Focus returns to the start date when the extension is before the start or
					' before the end date; only an extension on or after both moves on to
					' DataCombo1.
					If CDate(Iddatestart.Text) > CDate(IdDateProroga.Text) Then
						
						Iddatestart.Focus()
					Else
						If IsNothing.IsNt(IdDateProroga.Text) Then
							IdDateProroga.Focus()
						Else
							If CDate(Iddateend.Text) > CDate(IdDateProroga.Text) Then
								
								Iddatestart.Focus()
							Else
								DataCombo1.Focus()
							End If
						End If
					End If
				End If
			End If
		End If
	End Sub
	
	Private Sub IdDateStart_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddatestart.Enter
		With Iddatestart
			
			.SelectionStart = 0
			.SelectionLength = Len(Iddatestart.Text)
		End With
	End Sub
	
	Private Sub Iddatestart_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddatestart.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim DatoControllato As Boolean
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Dim DataTesto As String = Iddatestart.Text
			Formatta_data(DataTesto, DatoControllato)
			' Unlike the end and extension dates, the start date has no exception for empty text:
			' anything rejected by Formatta_data keeps focus here.
			If DatoControllato = False Then
				With Iddatestart
					
					.SelectionStart = 0
					.SelectionLength = Len(Iddatestart.Text)
					.Focus()
				End With
				Exit Sub
			End If
			If DatoControllato Then
				Iddatestart.Text = DataTesto
				Iddateend.Focus()
			End If
		End If
	End Sub
	
	Private Sub KindOfProject_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles kindofproject.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Tab is handled, and focus moves on only when a kind of project has been entered.
		If KeyAscii = 9 Then
			eventArgs.Handled = True
			If Not IsNothing.IsNt(kindofproject.Text) Then QuotaOng.Focus()
		End If
	End Sub
	
	Private Sub Number_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Number.Enter
		With Number
			
			.SelectionStart = 0
			.SelectionLength = Len(Number.Text)
		End With
	End Sub
	
	Private Sub Number_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Number.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Number.Text = Trim(Number.Text)
			Titolobreve.Focus()
		End If
	End Sub
	
	Private Sub Number_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Number.Leave
		' Without a tipo, no description is built and focus goes to DcFinanziatore.
		Number.Text = Controlla_stringa(Number.Text)
		If tipo.Text = "" Then
			DcFinanziatore.Focus()
		Else
			' Description is tipo and Number joined by an underscore, or tipo alone when Number is
			' empty. Example: tipo "ABC", Number "12" gives "ABC_12".
			Description.Text = Trim(tipo.Text) & "_" & Trim(Number.Text)
			If Number.Text = "" Then
				Description.Text = Trim(tipo.Text)
			End If
			Description.Text = Controlla_stringa(Description.Text)
			' Single quotes are doubled so the description stays a valid SQL string literal.
			TblInput = "select * from progetti where description = '" & Replace(Description.Text, "'", "''") & "'"
			rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' For a project with no id yet, any project with the same description is a duplicate,
			' and saving of the name is skipped.
			If IsNothing.IsNt(Id_Progetto) Then
				If Not rrcd1.EOF Then
					MsgBox(S_WarnProjExists())
					rrcd1.Close()
					DcFinanziatore.Focus()
					Exit Sub
				End If
			Else
				If Not rrcd1.EOF Then
					' For an existing project its own row may match once, so more than one
					' match, or a single match on another project, is a duplicate.
					If rrcd1.RecordCount > 1 Or rrcd1.Fields("id").Value <> Id_Progetto Then
						MsgBox(S_WarnNrContrattoProgetto())
						Number.Focus()
					End If
				End If
			End If
			rrcd1.Close()
			' NomeFuturo keeps the built description; it is also set when a duplicate warning was
			' shown for an existing project.
			NomeFuturo = Description.Text
		End If
	End Sub
	
	Private Sub ProjectLocation_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ProjectLocation.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 9 Then
			eventArgs.Handled = True
			If Not IsNothing.IsNt(ProjectLocation.Text) Then
				kindofproject.Focus()
			End If
			
		End If
	End Sub
	
	Private Sub ProjectLocation_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		' An empty location sends focus back to the field.
		If ProjectLocation.Text = "" Then
			ProjectLocation.Focus()
		End If
		
		
	End Sub
	
	
	Private Sub QuotaOng_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaOng.Enter
		' An empty share shows 0,00, written with a comma as the decimal separator.
		If IsNothing.IsNt(QuotaOng.Text) Then QuotaOng.Text = "0,00"
		With QuotaOng
			
			.SelectionStart = 0
			.SelectionLength = Len(QuotaOng.Text)
		End With
	End Sub
	
End Class
