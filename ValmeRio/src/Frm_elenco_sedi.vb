' Edits one office record in the elencosedi table together with its links in AreeGeografiche, the
' table that ties each office to a geographic area and a main office. On load the combos are
' filled, the office whose key is in Id_sede is read into the fields by Visualizza, and
' RidimensionaCoord fills DataGridCoord. The save button runs Salvataggio, which writes
' elencosedi, may add currency rows, syncs ElencoSediDipendenze with CheckField and then hands the
' new key to SalvaCoordinamento. The fields C_Stato, C_Area, C_SedeP, C_Autonumber and
' C_StatoCoord hold the keys picked in the combos or grid; both saving and the grid query read
' them. The recordsets rrcd0, rrcd1 and rrcd23–rrcd25 are reused, so each must be closed before it
' is opened again.
Imports ADODB
Partial Friend Class Frm_elenco_sedi
	Inherits System.Windows.Forms.Form

       Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
       Dim valida As Boolean
	Dim Val_Data As String
	Dim StringaExportDataGrid1 As String
	Dim StringaExportDataGrid2 As String
	''' <summary>
	''' IdStato of the current office's country. It is set from comuni when the city combo is left,
	''' or from the stored record. It is written to elencosedi.IdStato and also used as a grid
	''' filter.
	''' </summary>
	Dim C_Stato As Double
	''' <summary>
	''' idstatoCoordinamento of the AreeGeografiche row loaded for this office. RidimensionaCoord
	''' adds it as an extra OR filter.
	''' </summary>
	Dim C_StatoCoord As Double
	''' <summary>
	''' comuni IdAutoNumber of the chosen city. DataCombo1_Leave uses it to fill province, CAP and
	''' country.
	''' </summary>
	Dim C_Id As Double
	Dim C_Contatto As Double
	Dim Id_dettaglio As Double
	Dim C_Sede As Double
	''' <summary>
	''' idsede of the main office chosen in DataSede2 or taken from the grid. It is written to
	''' AreeGeografiche.idsedePrincipale and reset to 0 whenever the coordination choice is cleared.
	''' </summary>
	Dim C_SedeP As Double
       ''' <summary>
       ''' Replaced with a new command from cs.CreateCommand on each grid reload.
       ''' </summary>
       Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand
       ''' <summary>
       ''' PosStart1 and PosDgv1 hold the first visible row and the current row, captured on grid
       ''' double-click. After a reload, RidimensionaCoord uses them to bring back the scroll
       ''' position and the selection.
       ''' </summary>
       Dim PosStart1 As Double
       Dim PosDgv1 As Double
	''' <summary>
	''' Holds the text of the last query used to fill DataGridCoord.
	''' </summary>
	Dim StringaExportDataGridCoord As String
	''' <summary>
	''' idareageo of the chosen area. It is reset to 0 when the area is cleared; SalvaCoordinamento
	''' assigns a new value when a typed description is not found.
	''' </summary>
	Dim C_Area As Double
	''' <summary>
	''' IdAutonumber of the AreeGeografiche row shown. It is used to look up the area description
	''' that appears in DataArea.
	''' </summary>
	Dim C_Autonumber As Double
	Private Sub Salvataggio()
		' Any error jumps to L2, which shows the message and resumes at the next statement. A
		' failing step therefore does not stop the steps after it.
		On Error GoTo L2

		' Nothing is saved without a city. Command2_Click checks the same thing before calling
		' here.
		If IsNt(DataCombo1.Text) Then Exit Sub
		If IsNt(C_Stato) Then
               MsgBox(S_WarnStatoVuoto())
               Exit Sub
		End If

		' With no current key a row is appended to the whole table; otherwise only the row with
		' that idsede is opened and edited. Both use a keyset cursor with pessimistic locking.
		If IsNt(Id_sede) Then
			TblInput = "select * from elencosedi"
               rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
               rrcd1.AddNew()
		Else
			TblInput = "select * from elencosedi " & " where elencosedi.idsede=" & Id_sede
               rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

               rrcd1.MoveFirst()

		End If

           rrcd1.Fields("città").Value = DataCombo1.Text
           rrcd1.Fields("indirizzo").Value = Indirizzo.Text
           rrcd1.Fields("statooprovincia").Value = StatoOProvincia.Text
           rrcd1.Fields("cap").Value = CAP.Text
           rrcd1.Fields("IdStato").Value = C_Stato

           rrcd1.Fields("telefonoufficio").Value = TelefonoUfficio.Text
           rrcd1.Fields("numerofax").Value = NumeroFax.Text
           rrcd1.Fields("indirizzopostaelettronica").Value = IndirizzoPostaElettronica.Text
           rrcd1.Fields("Note").Value = Note.Text

           ' The row is committed first, so the idsede that the database assigned can be read
           ' back. The code never writes idsede itself, and later steps use C_IdSede as the office
           ' key.
           rrcd1.Update()
           Dim C_IdSede As Integer
           C_IdSede = rrcd1.Fields("idsede").Value

           rrcd1.Update()
           rrcd1.Close()

		' Only a newly created office triggers the currency setup. First a Valute row with id 1001
		' and description "Euro" is added if none exists. Then, unless C_Stato is 1, the country's
		' isoValuta may add a further currency.
		If IsNt(Id_sede) Then
			TblInput = "Select * From Valute where Valute.Id = "
			TblInput = TblInput & 1001
               rrcd24.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

               ' EOF means no row with id 1001 exists, so control falls through to AddNew;
               ' otherwise the insert is skipped.
               If rrcd24.EOF Then
               Else
                   GoTo ProssimaValuta
               End If

               rrcd24.AddNew()

               rrcd24.Fields("id").Value = 1001
               rrcd24.Fields("Descrizione").Value = "Euro"
               rrcd24.Fields("idsede").Value = 1

               Cn_rcd1Update(rrcd24)

ProssimaValuta:
               rrcd24.Close()
			If C_Stato = 1 Then 'esci dalla prosimsa valuta
			Else
				TblInput = "Select isoValuta From stati where Idstato = "
				TblInput = TblInput & C_Stato
                   rrcd23.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                   If Not rrcd23.EOF Then
                       Dim ValutaNuova As String
                       ValutaNuova = rrcd23.Fields("IsoValuta").Value

					ValutaNuova = Trim(ValutaNuova)
                       ' An empty ISO value means there is no currency to add.
                       If IsNt(ValutaNuova) Then
                           rrcd23.Close()
                           GoTo FineValute
                       End If

					' The value is lower-cased before the test, so "EUR", "Eur" and "eur" all
					' match "eur*" and are skipped.
					If LCase(ValutaNuova) Like "eur*" Then
                           rrcd23.Close()
                           GoTo FineValute
                       End If

					rrcd23.Close()
                       ' Single quotes are doubled so the value stays inside the SQL literal; for
                       ' example O'X becomes 'O''X'. LIKE without wildcards matches the whole
                       ' description.
                       TblInput = "Select * From Valute where descrizione like '" & Replace(Trim(ValutaNuova), "'", "''") & "'"
                       rrcd24.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                       If Not rrcd24.EOF Then
                           rrcd24.Close()
                       Else

                           rrcd24.AddNew()
                           Dim C_ID_Valuta As Integer
                           C_ID_Valuta = 0
                           ' New id = current maximum + 1. The 1001 row was ensured just above, so
                           ' max_id is at least 1001 and the new id at least 1002. The same id
                           ' goes into ValuteLoco as both id and idold.
                           TblInput = "select max(id) as max_id from valute "
                           rrcd25.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                           C_ID_Valuta = rrcd25.Fields("max_id").Value
                           rrcd25.Close()
                           rrcd24.Fields("id").Value = C_ID_Valuta + 1
                           rrcd24.Fields("Descrizione").Value = Trim(ValutaNuova)
                           rrcd24.Fields("idsede").Value = 1

                           Cn_rcd1Update(rrcd24)
                           rrcd24.Close()
                           TblInput = "Select * From ValuteLoco "
                           rrcd24.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                           rrcd24.AddNew()
                           rrcd24.Fields("id").Value = C_ID_Valuta + 1
                           rrcd24.Fields("idold").Value = C_ID_Valuta + 1
                           rrcd24.Fields("Descrizione").Value = ValutaNuova
                           ' The Valute row above is stored with idsede 1, while its ValuteLoco
                           ' twin carries the key of the office just saved.
                           rrcd24.Fields("idsede").Value = C_IdSede
                           rrcd24.Update()

                           rrcd24.Close()
                       End If
                   End If
               End If
           End If

FineValute:
           ' Unchecked removes the dependency rows for both the saved key and the previous
           ' Id_sede. Checked copies the office row into ElencoSediDipendenze with IdDipendenza 0;
           ' the NOT EXISTS clause stops a second copy for the same idsede.
           If CheckField.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			cn.Execute("Delete from ElencoSediDipendenze where idsede=" & C_IdSede)
               cn.Execute("Delete from ElencoSediDipendenze where idsede=" & Id_sede)
           Else
               If Not IsNt(C_IdSede) Then
                   sql = " INSERT INTO ElencoSediDipendenze"
                   sql = sql & vbCrLf & "            (IdSede"
                   sql = sql & vbCrLf & "            ,Città"
                   sql = sql & vbCrLf & "            ,Indirizzo"
                   sql = sql & vbCrLf & "            ,StatoOProvincia"
                   sql = sql & vbCrLf & "            ,CAP"
                   sql = sql & vbCrLf & "            ,IdStato"
                   sql = sql & vbCrLf & "            ,TelefonoUfficio"
                   sql = sql & vbCrLf & "            ,NumeroFax"
                   sql = sql & vbCrLf & "            ,IndirizzoPostaElettronica"
                   sql = sql & vbCrLf & "            ,Note"
                   sql = sql & vbCrLf & "            ,idDataInvio"
                   sql = sql & vbCrLf & "            ,IdDipendenza)"
                   sql = sql & vbCrLf & "      SELECT"
                   sql = sql & vbCrLf & " IdSede"
                   sql = sql & vbCrLf & "            ,Città"
                   sql = sql & vbCrLf & "            ,Indirizzo"
                   sql = sql & vbCrLf & "            ,StatoOProvincia"
                   sql = sql & vbCrLf & "            ,CAP"
                   sql = sql & vbCrLf & "            ,IdStato"
                   sql = sql & vbCrLf & "            ,TelefonoUfficio"
                   sql = sql & vbCrLf & "            ,NumeroFax"
                   sql = sql & vbCrLf & "            ,IndirizzoPostaElettronica"
                   sql = sql & vbCrLf & "            ,Note"
                   sql = sql & vbCrLf & "            ,idDataInvio"
                   sql = sql & vbCrLf & "            ,0"
                   sql = sql & vbCrLf & "    FROM ElencoSedi"
                   sql = sql & vbCrLf & "    where idsede=" & C_IdSede
                   sql = sql & vbCrLf & "    AND NOT EXISTS (Select idSede From ElencoSediDipendenze where idsede = Elencosedi.IdSede)"
                   cn.Execute(sql)
               End If
           End If

           ' From here on, errors are ignored and the remaining steps still run.
           On Error Resume Next


           SalvaCoordinamento(C_IdSede)


		' Refreshes the copied columns of every AreeGeografiche row from elencosedi.
		' idstatoCoordinamento takes the main office's country, Sede takes the office's city and
		' idstatoSede takes the office's country. A subquery with no match sets NULL.
		sql = "update AreeGeografiche set idstatoCoordinamento = (Select idStato from elencosedi where idSede = AreeGeografiche.IdSedePrincipale ) "
           cn.Execute(sql)


		sql = "update AreeGeografiche set Sede = (Select Città from elencosedi where idSede = AreeGeografiche.IdSede) "
           cn.Execute(sql)

		sql = "UPDATE AreeGeografiche " & " SET idstatoSede = (SELECT IdStato from elencosedi where idsede= AreeGeografiche.idSede) " & " "
		cn.Execute(sql)

           cn.Execute("Update AreeGeografiche Set idstatoCoordinamento = (Select IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSedePrincipale)")
           cn.Execute("Update AreeGeografiche SET idstatoSede = (SELECT IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSede)")

           ' Id_sede takes the saved key. Command2_Click then sees a key and keeps the form
           ' filled, and the grid query filters on this office.
           Id_sede = C_IdSede
           RidimensionaCoord()
           Exit Sub


L2:         MsgBox(Err.Description)
           Resume Next

       End Sub
       ''' <summary>
       ''' Stores the office's link to an area and a main office. The row is matched on idsede,
       ''' idareageo and idsedePrincipale together, so picking a different area or main office adds
       ''' a new row beside the old one. A missing main office or empty area text deletes every
       ''' AreeGeografiche row for the office instead.
       ''' </summary>
       Private Sub SalvaCoordinamento(ByVal C_IdSede As Double)
		On Error GoTo L1

		' When CheckField is checked, a nonzero result from F_Coordinamento unchecks it and saving
		' goes on. A zero result deletes the office's area rows, reloads the grid and stops.
		If CheckField.CheckState = System.Windows.Forms.CheckState.Checked Then
			Dim C_Nocoordinamento As Double
			C_Nocoordinamento = F_Coordinamento(C_IdSede)
			If Not (C_Nocoordinamento = 0) Then
				CheckField.CheckState = System.Windows.Forms.CheckState.Unchecked
			Else
				sql = "DELETE from AreeGeografiche where IdSede = " & C_IdSede
				cn.Execute(sql)
				RidimensionaCoord()
				Exit Sub
			End If

		End If
		If IsNt(C_IdSede) Then Exit Sub

		If IsNt(C_SedeP) Then
			sql = "DELETE from AreeGeografiche where IdSede = " & C_IdSede
			cn.Execute(sql)
			Exit Sub
		End If
		If IsNt(DataArea.Text) Then
			sql = "DELETE from AreeGeografiche where IdSede = " & C_IdSede
			cn.Execute(sql)
			Exit Sub
		End If
		' C_Area is resolved only when it is empty. An existing description reuses the idareageo
		' of the first matching row. A new one gets max + 1; for example, with max idareageo 7, a
		' new area "Nord" gets 8.
		If IsNt(C_Area) And Not IsNt(DataArea.Text) Then
			sql = "Select * from AreeGeografiche " & vbCrLf & "where Descrizione = '" & Replace(Trim(DataArea.Text), "'", "''") & "'"

               rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
               If rrcd1.EOF Then
                   rrcd1.Close()
                   C_Area = 0
                   TblInput = "Select Max(idareageo) as idareageo from AreeGeografiche "
                   rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                   If Not rrcd1.EOF Then
                       C_Area = rrcd1.Fields("idareageo").Value
                       C_Area = C_Area + 1
                   End If
               Else
                   C_Area = rrcd1.Fields("idareageo").Value
               End If
               rrcd1.Close()
           End If
           ' Deletes the office's area rows and stops when no area id could be resolved.
           If IsNt(C_Area) Then
               sql = "DELETE from AreeGeografiche where IdSede = " & C_IdSede
               cn.Execute(sql)
               Exit Sub
           End If



           sql = "Select * from AreeGeografiche"
           sql = sql & vbCrLf & " where IdSede = " & C_IdSede
           sql = sql & vbCrLf & " AND idareageo = " & C_Area
           sql = sql & vbCrLf & " AND idsedePrincipale = " & C_SedeP
           rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
           If rrcd1.EOF Then
               rrcd1.AddNew()
           End If
           sql = sql & vbCrLf & " Descrizione"
           sql = sql & vbCrLf & ", EC.Città AS Coord"
           rrcd1.Fields("idareageo").Value = C_Area
           rrcd1.Fields("Descrizione").Value = Trim(DataArea.Text)
           ' Descrizione and Coordinamento both get the trimmed area text.
           rrcd1.Fields("Coordinamento").Value = Trim(DataArea.Text)
           rrcd1.Fields("idsedePrincipale").Value = C_SedeP
           rrcd1.Fields("idsede").Value = C_IdSede
           rrcd1.Update()
           rrcd1.Close()
           ' First fills idstatoSede only where it is NULL, then recomputes both country columns
           ' for every row from the current elencosedi data.
           sql = "UPDATE AreeGeografiche " & " SET idstatoSede = (SELECT IdStato from elencosedi where idsede= AreeGeografiche.idSede) where idstatoSede Is NULL"

           cn.Execute(sql)
           cn.Execute("Update AreeGeografiche Set idstatoCoordinamento = (Select IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSedePrincipale)")
           cn.Execute("Update AreeGeografiche SET idstatoSede = (SELECT IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSede)")
           Exit Sub
L1:         MsgBox(Err.Description)
           Resume Next

       End Sub
       Private Sub CAP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CAP.KeyPress
           Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
           ' Enter (13) is swallowed and moves focus to the office phone.
           If KeyAscii = 13 Then
               eventArgs.Handled = True
               TelefonoUfficio.Focus()
           End If
       End Sub

       ''' <summary>
       ''' Save button. A city is required. With CheckField checked, the area and main-office keys
       ''' are zeroed and both combos reloaded for key 0 before saving. If no office key exists
       ''' after Salvataggio, the form is cleared for a new entry.
       ''' </summary>
       Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
           Dim Msg As Boolean = IsNt(DataCombo1.Text) Or DataCombo1.Text = ""
           If Msg Then
               MsgBox(S_WrongData())

           Else

               errore = False
               If CheckField.CheckState = System.Windows.Forms.CheckState.Checked Then
                   C_Area = 0
                   C_SedeP = 0
                   C_Autonumber = 0
                   C_StatoCoord = 0
                   DataArea.Text = CaricaValore("areegeografiche", "Descrizione", "IdAreaGeo", C_Area)
                   DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
               End If
               Salvataggio()
               Dim Msg1 As Boolean = Not IsNt(Id_sede)
               If Msg1 Then
               Else
                   Azzera()
               End If
           End If
       End Sub

       ''' <summary>
       ''' New-office button: clears the key and the fields, then reloads the grid without an office
       ''' filter.
       ''' </summary>
       Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
           Id_sede = 0
           Azzera()
           RidimensionaCoord()
       End Sub
       ''' <summary>
       ''' Close button. It deletes Valute rows with a null id and elencosedi rows with a null city,
       ''' ignoring errors, then clears Id_sede and closes the form.
       ''' </summary>
       Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
           On Error Resume Next
           cn.Execute("Delete from valute where id is null ")
           EseguiSqlComm("Delete  from elencosedi where Città is null")
           Id_sede = 0
           RidimensionaCoord()
           Me.Close()
       End Sub
       Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted

           If DataCombo1.Text Is Nothing Then Exit Sub
           ' SelectedValue is the comuni IdAutoNumber. The text is then set to that row's
           ' des_comune.
           C_Id = DataCombo1.SelectedValue
           DataCombo1.Text = CaricaValore("comuni", "des_comune", "Idautonumber", C_Id)
           Indirizzo.Focus()
       End Sub
       Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
           ' F3 without Shift opens the town list and hides this form. Ripeti = True makes
           ' Activated reload the city list and the record when this form comes back.
           If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
               Cursor = System.Windows.Forms.Cursors.AppStarting
               Ripeti = True
               LoadForm("frmComuni", True)
               Me.Hide()
               Cursor = System.Windows.Forms.Cursors.Default
           End If
       End Sub

       Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
           ' Enter (13) or Tab (9) is swallowed and moves focus to the address.
           If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
               e.Handled = True
               DataCombo1.Text = DataCombo1.Text
               Indirizzo.Focus()
           End If
       End Sub

       Private Sub DataCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Leave
           Dim ADOCodice_Stato As Recordset
           Cursor = System.Windows.Forms.Cursors.AppStarting
           ' Fills the fields from the chosen comuni row. Province and CAP come from columns 1 and
           ' 2 by position, so they depend on the column order of comuni. The country key and name
           ' are then set and the grid is reloaded with the new C_Stato filter.
           If Not IsNt(C_Id) Then
               sql = CStr("select * from comuni where idautonumber=" & C_Id)
               ADOCodice_Stato = New Recordset
               ADOCodice_Stato.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
               If Not ADOCodice_Stato.EOF Then
                   If Not IsNt(ADOCodice_Stato.Fields(1).Value) Then StatoOProvincia.Text = ADOCodice_Stato.Fields(1).Value
                   If Not IsNt(ADOCodice_Stato.Fields(2).Value) Then CAP.Text = ADOCodice_Stato.Fields(2).Value
                   C_Stato = ADOCodice_Stato.Fields("IdStato").Value
                   Combo1.Text = CaricaValore("stati", "DescStato", "idstato", C_Stato)
                   RidimensionaCoord()

               End If
               ADOCodice_Stato.Close()
               ADOCodice_Stato = Nothing

           End If


           Cursor = System.Windows.Forms.Cursors.Default
       End Sub
       Private Sub Frm_elenco_sedi_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

		' Runs only once after returning from the town list. Ripeti is cleared first, so later
		' activations do nothing.
		If Ripeti Then
			Ripeti = False

               CaricaCB(DataCombo1, "SELECT IdAutoNumber,des_comune From comuni ORDER BY DES_COMUNE", "des_comune", "IdAutoNumber")

               Visualizza()

           End If
       End Sub
       Private Sub Frm_elenco_sedi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

           ' Recomputes both country columns of AreeGeografiche, resets the coordination keys and
           ' fills the three combos. DataSede2 lists city + " " + country name keyed by idsede.
           ' Errors while filling the combos are ignored, so one failing list does not stop
           ' loading.
           TraduciFormFrm_elenco_sedi()
           cn.Execute("Update AreeGeografiche Set idstatoCoordinamento = (Select IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSedePrincipale)")
           cn.Execute("Update AreeGeografiche SET idstatoSede = (SELECT IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSede)")
           Ripeti = False
           C_Area = 0
           C_SedeP = 0
           C_Autonumber = 0
           C_StatoCoord = 0
           DataArea.Text = ""
           DataSede2.Text = ""

           On Error Resume Next
           CaricaCB(DataCombo1, "SELECT IdAutoNumber,des_comune From comuni ORDER BY DES_COMUNE", "des_comune", "IdAutoNumber")

           On Error Resume Next
           CaricaCB(DataArea, "Select IdAreaGeo,Descrizione from AreeGeografiche  group by IdAreaGeo,Descrizione order by descrizione", "Descrizione", "IdAreaGeo")
           On Error Resume Next
           CaricaCB(DataSede2, "Select idsede, città + ' ' + stati.DescStato as città from elencosedi inner join stati on stati.idstato = elencosedi.idstato order by  città + ' ' + stati.DescStato", "Città", "idsede")

           Visualizza()

           RidimensionaCoord()
       End Sub
       ''' <summary>
       ''' Clears every input and the office's coordination keys. The area and main-office combos
       ''' are then reloaded from CaricaValore with key 0, and the grid is rebuilt.
       ''' </summary>
       Private Sub Azzera()

           DataCombo1.Text = ""
           Combo1.Text = ""

           DataCombo1.Text = ""
           Indirizzo.Text = ""
           StatoOProvincia.Text = ""
           CAP.Text = ""
           C_Stato = 0

           StatoOProvincia.Text = ""
           CAP.Text = ""
           TelefonoUfficio.Text = ""
           NumeroFax.Text = ""
           IndirizzoPostaElettronica.Text = ""
           Note.Text = ""
           CheckField.CheckState = System.Windows.Forms.CheckState.Unchecked
           C_Autonumber = 0
           C_Area = 0
           DataSede2.Text = ""

           C_Area = 0
           C_SedeP = 0
           C_Autonumber = 0
           C_StatoCoord = 0
           DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
           DataArea.Text = CaricaValore("AreeGeografiche", "descrizione", "IdAutonumber", C_Autonumber)
           RidimensionaCoord()
       End Sub
       ''' <summary>
       ''' Loads the office with key Id_sede into the fields and does nothing without a key. Fields
       ''' are read by position (1 city, 2 address, 3 province, 4 CAP, 6 phone, 7 fax, 8 e-mail, 9
       ''' notes), so the order of the elencosedi columns matters.
       ''' </summary>
       Private Sub Visualizza()

           If IsNt(Id_sede) Then Exit Sub

           Dim ADOVis_dettaglio As Recordset
           ' ADOVis_dettaglio refers to the same recordset object as rrcd1. Closing it here also
           ' closes rrcd1, so Salvataggio can open rrcd1 again.
           ADOVis_dettaglio = rrcd1
           ADOVis_dettaglio.Open("SELECT * FROM elencosedi where idsede=" & Id_sede, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

           If Not ADOVis_dettaglio.EOF Then

               If Not IsNt(ADOVis_dettaglio.Fields(1).Value) Then DataCombo1.Text = ADOVis_dettaglio.Fields(1).Value 'città
               If Not IsNt(ADOVis_dettaglio.Fields(2).Value) Then Indirizzo.Text = ADOVis_dettaglio.Fields(2).Value
               If Not IsNt(ADOVis_dettaglio.Fields(3).Value) Then StatoOProvincia.Text = ADOVis_dettaglio.Fields(3).Value
               If Not IsNt(ADOVis_dettaglio.Fields(4).Value) Then CAP.Text = ADOVis_dettaglio.Fields(4).Value
               Dim ADOCodice_Stato As Recordset = New Recordset
               If Not IsNt(ADOVis_dettaglio.Fields("IdStato").Value) Then
                   C_Stato = ADOVis_dettaglio.Fields("IdStato").Value
                   ADOCodice_Stato.Open("Select * from stati where idstato=" & C_Stato, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                   If Not ADOCodice_Stato.EOF Then
                       Combo1.Text = ADOCodice_Stato.Fields(1).Value 'Stato
                   End If
                   ADOCodice_Stato.Close()
               End If

               If Not IsNt(ADOVis_dettaglio.Fields(6).Value) Then TelefonoUfficio.Text = ADOVis_dettaglio.Fields(6).Value

               If Not IsNt(ADOVis_dettaglio.Fields(7).Value) Then NumeroFax.Text = ADOVis_dettaglio.Fields(7).Value
               If Not IsNt(ADOVis_dettaglio.Fields(8).Value) Then IndirizzoPostaElettronica.Text = ADOVis_dettaglio.Fields(8).Value

               If Not IsNt(ADOVis_dettaglio.Fields(9).Value) Then Note.Text = ADOVis_dettaglio.Fields(9).Value

           End If
           ADOVis_dettaglio.Close()
           ADOVis_dettaglio = Nothing
           ' A row in ElencoSediDipendenze checks CheckField. Without one the box keeps its
           ' current state; Azzera is the step that unchecks it.
           rrcd0.Open("Select * from ElencoSediDipendenze WHERE idsede=" & Id_sede, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
           If Not rrcd0.EOF Then
               CheckField.CheckState = System.Windows.Forms.CheckState.Checked
           End If
           rrcd0.Close()
           rrcd0.Open("Select * from AreeGeografiche WHERE idsede=" & Id_sede, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' The keys are zeroed before the lookup, so an office with no AreeGeografiche row ends
		' with all four at 0. With several rows, only the first one read is used.
		C_Autonumber = 0
		C_SedeP = 0
		C_StatoCoord = 0
		C_Area = 0
           If Not rrcd0.EOF Then
               C_Autonumber = rrcd0.Fields("IdAutonumber").Value
               C_SedeP = rrcd0.Fields("idsedeprincipale").Value
               C_StatoCoord = rrcd0.Fields("idstatoCoordinamento").Value
               C_Area = rrcd0.Fields("idareageo").Value
           End If
           rrcd0.Close()
           On Error Resume Next
           DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
           DataArea.Text = CaricaValore("AreeGeografiche", "descrizione", "IdAutonumber", C_Autonumber)

           RidimensionaCoord()
       End Sub
       Private Sub Frm_elenco_sedi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
           On Error Resume Next
           Back_Form()
       End Sub
       Private Sub Indirizzo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Indirizzo.Enter
           With Indirizzo
               ' The address cannot be entered before a city is set; focus goes back to the city
               ' combo. Otherwise the whole text is selected.
               If DataCombo1.Text = "" Or DataCombo1.Text = "" Then
                   DataCombo1.Focus()
                   Exit Sub
               End If
               .Select(0, Len(.Text))
           End With

       End Sub
       Private Sub Indirizzo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Indirizzo.KeyPress
           Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
           If KeyAscii = 13 Or KeyAscii = 9 Then
               eventArgs.Handled = True


               TelefonoUfficio.Focus()
           End If
       End Sub
       Private Sub IndirizzoPostaElettronica_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IndirizzoPostaElettronica.KeyPress
           Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
           If KeyAscii = 13 Or KeyAscii = 9 Then
               eventArgs.Handled = True
               ' After the e-mail, focus goes to Notes, or to the area combo when CheckField is
               ' checked.
               If Not (CheckField.CheckState = System.Windows.Forms.CheckState.Checked) Then
                   Note.Focus()
               Else
                   DataArea.Focus()
               End If
           End If
       End Sub
       Private Sub Note_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Note.Enter
           With Note
               ' Same guard as the address: the notes need a city first.
               If DataCombo1.Text = "" Or DataCombo1.Text = "" Then
                   DataCombo1.Focus()
                   Exit Sub
               End If
               .Select(0, Len(.Text))
           End With

       End Sub

       Private Sub Note_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Note.KeyUp
           ' F3 without Shift leaves the notes for the save button, or for the area combo when
           ' CheckField is checked.
           If e.KeyCode = System.Windows.Forms.Keys.F3 And e.Shift = 0 Then
               If Not (CheckField.CheckState = System.Windows.Forms.CheckState.Checked) Then
                   Command2.Focus()
               Else
                   DataArea.Focus()
               End If
           End If
       End Sub
       Private Sub NumeroFax_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFax.KeyPress
           Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
           If KeyAscii = 13 Or KeyAscii = 9 Then
               eventArgs.Handled = True
               IndirizzoPostaElettronica.Focus()
           End If
       End Sub
       Private Sub TelefonoUfficio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TelefonoUfficio.KeyPress
           Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
           If KeyAscii = 13 Or KeyAscii = 9 Then
               eventArgs.Handled = True
               NumeroFax.Focus()
           End If
       End Sub

       ''' <summary>
       ''' Rebuilds the query for DataGridCoord from the current keys, runs it through cs and
       ''' rebinds the grid. Errors are ignored throughout.
       ''' </summary>
       Private Sub RidimensionaCoord()
           On Error Resume Next

		sql = "SELECT     "
		sql = sql & vbCrLf & " Coo.Descrizione"
		sql = sql & vbCrLf & ", EC.Città AS Coord"
		sql = sql & vbCrLf & ", ES.Città AS Sede"
           sql = sql & vbCrLf & ", ST.DescStato AS StatoCoord"
		sql = sql & vbCrLf & ", ST1.DescStato AS Stato"
           sql = sql & vbCrLf & ", COO.IdAreaGeo"
           sql = sql & vbCrLf & ", COO.IdSedePrincipale"
           sql = sql & vbCrLf & ", COO.idsede"
           sql = sql & vbCrLf & ", COO.idstatoCoordinamento"
           sql = sql & vbCrLf & ", coo.idAutonumber"
           sql = sql & vbCrLf & ", coo.idstatoSede"
           sql = sql & vbCrLf & ", Coo.idstatoDipendenza"
           sql = sql & vbCrLf & ", coo.idDipendenza"
           sql = sql & vbCrLf & " FROM AreeGeografiche COO"
           sql = sql & vbCrLf & " LEFT OUTER JOIN elencosedi AS EC ON COO.IdSedePrincipale = EC.IdSede "
           sql = sql & vbCrLf & " LEFT OUTER JOIN elencosedi AS ES ON COO.IdSede = ES.IdSede "
           sql = sql & vbCrLf & " LEFT OUTER JOIN Stati AS ST ON COO.idstatoCoordinamento = St.IdStato "
           sql = sql & vbCrLf & " LEFT OUTER JOIN Stati AS ST1 ON St1.IdStato = ES.IdStato "
           ' Every filter is joined with OR, so each set key widens the result. For example,
           ' Id_sede 5 and C_Stato 3 give the three Id_sede conditions followed by "OR idstatosede
           ' = 3 or idstatoCoordinamento = 3".
           If Not IsNt(Id_sede) Then
               sql = sql & vbCrLf & " WHERE COO.IdSedePrincipale IN (SELECT IdSedePrincipale"
               sql = sql & vbCrLf & "                              FROM AreeGeografiche AC "
               sql = sql & vbCrLf & "                              Where AC.idsede=" & Id_sede & ")"
               sql = sql & vbCrLf & "                              or idstatosede = (SELECT IdStato from elencosedi where idSede =" & Id_sede & ")"
               sql = sql & vbCrLf & "                              or idstatoCoordinamento = (SELECT IdStato from elencosedi where idSede =" & Id_sede & ")"
           End If

           If Not IsNt(C_Stato) Then
               ' A case-insensitive search for "WHERE" decides whether this filter opens the
               ' clause or joins it with OR. The table and alias names contain no "where", so only
               ' an added clause is found.
               Select Case InStr(1, sql, "WHERE", CompareMethod.Text)
                   Case Is > 0
                       sql = sql & vbCrLf & " OR "
                   Case Else
                       sql = sql & vbCrLf & " Where "
               End Select
               sql = sql & vbCrLf & " idstatosede = " & C_Stato
               sql = sql & vbCrLf & " or idstatoCoordinamento = " & C_Stato
           End If

           If Not IsNt(C_SedeP) Then
               Select Case InStr(1, sql, "WHERE", CompareMethod.Text)
                   Case Is > 0
                       sql = sql & vbCrLf & " OR "
                   Case Else
                       sql = sql & vbCrLf & " Where "
               End Select
               sql = sql & vbCrLf & " IdSedePrincipale = " & C_SedeP
           End If

           If Not IsNt(C_StatoCoord) Then
               Select Case InStr(1, sql, "WHERE", CompareMethod.Text)
                   Case Is > 0
                       sql = sql & vbCrLf & " OR "
                   Case Else
                       sql = sql & vbCrLf & " Where "
               End Select
               sql = sql & vbCrLf & " idstatosede = " & C_StatoCoord
               sql = sql & vbCrLf & " or idstatoCoordinamento = " & C_StatoCoord
           End If

           sql = sql & vbCrLf & " order by "

		sql = sql & vbCrLf & " Descrizione"
		sql = sql & vbCrLf & ", EC.Città"
		sql = sql & vbCrLf & ", ES.Città"

           Call Apri_Cs()
           Dim adocoordinamenti2 As DataTable
           adocoordinamenti2 = New DataTable

           Command = cs.CreateCommand
           Command.CommandText = sql
           StringaExportDataGridCoord = Command.CommandText
           adocoordinamenti2.Clear()

           adocoordinamenti2.Load(Command.ExecuteReader())
           Command.Dispose()

           DataGridCoord.InitializeLifetimeService()

           ' The reader is loaded into a DataTable and bound through a BindingSource. The grid is
           ' then made read-only in full and per column.
           Dim datasource As New BindingSource(adocoordinamenti2, Nothing)
           DataGridCoord.ReadOnly = False
           DataGridCoord.DataSource = datasource
           If Not DataGridCoord.DataSource Is Nothing Then
               For Each column As DataGridViewColumn In DataGridCoord.Columns
                   column.HeaderCell =
                       New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                   column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
               Next
           End If

           DataGridCoord.AutoResizeColumns()
           DataGridCoord.AutoResizeRows()

           Cs_close(cs, Command)
           InitializeDataGridView(DataGridCoord)
           DataGridCoord.Refresh()
           DataGridCoord.ReadOnly = True
           For i = 0 To DataGridCoord.Columns.Count - 1
               DataGridCoord.Columns(i).ReadOnly = True
           Next
           With DataGridCoord
               .Columns(0).Visible = True
               .Columns(1).Width = 150
               .Columns(2).Width = 150

           End With

           ' Only the first five columns (area, main-office city, office city and the two country
           ' names) stay visible. The hidden key columns are still read by the double-click and by
           ' the D key.
           For i = 5 To DataGridCoord.Columns.Count - 1
               DataGridCoord.Columns(i).Visible = False
		Next

           On Error Resume Next
           ' Brings back the scroll position and selected row saved by the last double-click.
           ' Indexes past the reloaded rows fail silently.
           DataGridCoord.Rows(0).Selected = False
           If Not IsNt(PosDgv1) Then
               DataGridCoord.FirstDisplayedScrollingRowIndex = PosStart1
               DataGridCoord.Rows(DataGridCoord.FirstDisplayedScrollingRowIndex).Selected = False
               DataGridCoord.Rows(0).Selected = False
               DataGridCoord.Rows(PosDgv1).Selected = True
           End If

       End Sub

	Private Sub DataArea_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataArea.SelectionChangeCommitted
		If DataArea.SelectedValue Is Nothing Then Exit Sub
		' SelectedValue is the IdAreaGeo of the chosen area. Focus then moves on to the
		' main-office combo.
		C_Area = DataArea.SelectedValue
		DataArea.Text = DataArea.GetItemText(DataArea.SelectedItem)
		DataSede2.Focus()

		RidimensionaCoord()

	End Sub
	Private Sub DataArea_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataArea.Enter
		' When CheckField is checked, the area does not apply: all coordination keys are cleared
		' and focus jumps to the save button.
		If IsNt(C_Area) Then
			C_Area = 0
		End If
		If CheckField.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_Area = 0
			C_SedeP = 0
			C_Autonumber = 0
			C_StatoCoord = 0
               DataArea.Text = CaricaValore("areegeografiche", "Descrizione", "IdAreaGeo", C_Area)
               DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
			Command2.Focus()
		Else
			' With no area chosen, the first AreeGeografiche row whose office or coordination
			' country equals C_Stato supplies the area, main office and row key.
			If IsNt(C_Area) Then
				sql = "Select * from AreeGeografiche"
				sql = sql & vbCrLf & "WHERE idStatoSede=" & C_Stato
				sql = sql & vbCrLf & "OR idStatoCoordinamento=" & C_Stato
                   rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                   C_Autonumber = 0
                   C_SedeP = 0
                   C_StatoCoord = 0
                   C_Area = 0
                   If Not rrcd0.EOF Then
                       C_Autonumber = rrcd0.Fields("IdAutonumber").Value
                       C_SedeP = rrcd0.Fields("idsedeprincipale").Value
                       C_StatoCoord = rrcd0.Fields("idstatoCoordinamento").Value
                       C_Area = rrcd0.Fields("idareageo").Value
                   End If
                   rrcd0.Close()
                   On Error Resume Next
                   DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
                   DataArea.Text = CaricaValore("AreeGeografiche", "descrizione", "IdAutonumber", C_Autonumber)
               End If
               DataArea.Text = CaricaValore("areegeografiche", "Descrizione", "IdAreaGeo", C_Area)
               With DataArea
                   .Select(0, Len(DataArea.Text))
               End With
           End If
       End Sub
       Private Sub DataArea_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataArea.KeyPress
           If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
               e.Handled = True
               ' The typed text is passed through Controlla_stringa_S and then looked up with
               ' CaricaLikeValore. C_Area changes only when a match is found; otherwise the
               ' previous id is kept.
               If Not IsNt(DataArea.Text) Then
                   DataArea.Text = Controlla_stringa_S(DataArea.Text)
                   If Not IsNt(CaricaLikeValore("AreeGeografiche", "IdAreaGeo", "Descrizione", DataArea.Text)) Then C_Area = CaricaLikeValore("AreeGeografiche", "IdAreaGeo", "Descrizione", DataArea.Text)
               End If
               DataSede2.Focus()
           End If
       End Sub
       Private Sub DataArea_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataArea.KeyUp
           ' Delete without Shift clears the area and main-office choice and moves to the save
           ' button.
           If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
               C_Area = 0
               C_SedeP = 0
               C_Autonumber = 0
               C_StatoCoord = 0
               DataArea.Text = CaricaValore("areegeografiche", "Descrizione", "IdAreaGeo", C_Area)
               DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
               Command2.Focus()
           End If
       End Sub


       Private Sub CheckField_Click(sender As Object, e As EventArgs) Handles CheckField.Click

           ' For a saved office, a nonzero F_Coordinamento result unchecks the box again right
           ' after the click.
           If Not IsNt(Id_sede) Then
               Dim F_CK_Coodinamento As Double
               F_CK_Coodinamento = F_Coordinamento(Id_sede)
               If Not (F_CK_Coodinamento = 0) Then
                   CheckField.CheckState = System.Windows.Forms.CheckState.Unchecked
               End If
           End If


       End Sub

       Private Sub DataSede2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataSede2.SelectionChangeCommitted


           If DataSede2.SelectedValue Is Nothing Then Exit Sub
           ' SelectedValue is the main office's idsede. The list text (city and country) is then
           ' replaced by the bare city from elencosedi.
           C_SedeP = DataSede2.SelectedValue
		DataSede2.Text = DataSede2.GetItemText(DataSede2.SelectedItem)

           If Not IsNt(C_SedeP) Then
               DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
               Command2.Focus()
           End If


       End Sub

       Private Sub DataSede2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSede2.Enter

           ' Shows the city of the current main office and selects it; an empty key is first set
           ' to 0.
           If IsNt(C_SedeP) Then
               C_SedeP = 0
           End If


           DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
           With DataSede2
               .Select(0, Len(DataSede2.Text))
           End With

       End Sub

       Private Sub DataSede2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataSede2.KeyPress


           ' Enter reloads the city for C_SedeP and moves to the save button.
           If Asc(e.KeyChar) = 13 Then
               e.Handled = True
               If IsNt(C_SedeP) Then
                   C_SedeP = 0
               End If
               DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)


               Command2.Focus()
           End If



       End Sub
       ''' <summary>
       ''' Copies the clicked row's IdAutonumber, idsedeprincipale and idareageo into the keys and
       ''' the combos for editing. The scroll position and the row index are saved for the next
       ''' reload.
       ''' </summary>
       Private Sub DataGridCoord_DoubleClick(sender As Object, e As EventArgs) Handles DataGridCoord.DoubleClick
           If IsNt(DataGridCoord.Rows.Count) Then Exit Sub
           On Error Resume Next
           PosStart1 = DataGridCoord.FirstDisplayedScrollingRowIndex
           PosDgv1 = DataGridCoord.CurrentRow.Index

           If IsNt(DataGridCoord.RowCount) Then Exit Sub
           C_Autonumber = DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("IdAutonumber").Value
           On Error Resume Next
           C_SedeP = DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("idsedeprincipale").Value
           C_Area = DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("idareageo").Value
           DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
           DataArea.Text = CaricaValore("AreeGeografiche", "descrizione", "IdAutonumber", C_Autonumber)
           DataArea.Focus()
       End Sub
       Private Sub DataGridCoord_KeyUp(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridCoord.KeyUp
           On Error Resume Next
           If DataGridCoord Is Nothing Then Exit Sub

           If e.KeyCode = System.Windows.Forms.Keys.F12 Then
               ' F12 puts the height of the rows shown, and of rows created later, back to 19.
               DataGridCoord.RowTemplate.Height = 19
               For Each r As DataGridViewRow In DataGridCoord.Rows
                   r.Height = 19
               Next
           Else
               ' The D key deletes the current row's AreeGeografiche record by its idautonumber
               ' right away, then reloads the grid.
               If e.KeyCode = System.Windows.Forms.Keys.D Then
                   If IsNt(DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("idautonumber").Value) = False Then
                       Dim IdAutonumberRiga As Double
                       IdAutonumberRiga = DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("idautonumber").Value
                       sql = "Delete from AreeGeografiche where idautonumber =" & IdAutonumberRiga
                       cn.Execute(sql)
                       RidimensionaCoord()
                   End If
                   Exit Sub
               Else

               End If
           End If

       End Sub
       ''' <summary>
       ''' Builds in sql an INSERT … SELECT from ElencoSedi. Each office's IdSede is used as both
       ''' IdSedePrincipale and IdSede, its idstato for both country columns, its city as Sede, and
       ''' 0 as IdAreaGeo.
       ''' </summary>
       Private Sub CaricaSediAreeG()
           sql = "INSERT INTO AreeGeografiche ("
           sql = sql & vbCrLf & "  IdAreaGeo "
           sql = sql & vbCrLf & " , IdSedePrincipale "
           sql = sql & vbCrLf & " , IdSede "
           sql = sql & vbCrLf & " , idstatoCoordinamento "
           sql = sql & vbCrLf & " , idstatoSede"
           sql = sql & vbCrLf & " , Sede "
           sql = sql & vbCrLf & " )"
           sql = sql & vbCrLf & " SELECT "
           sql = sql & vbCrLf & "  0 "
           sql = sql & vbCrLf & " , IdSede "
           sql = sql & vbCrLf & " , IdSede "
           sql = sql & vbCrLf & " , idstato "
           sql = sql & vbCrLf & " , idstato"
           sql = sql & vbCrLf & " , Città "
           sql = sql & vbCrLf & " , 0"
           sql = sql & vbCrLf & " from ElencoSedi"

       End Sub

       ''' <summary>
       ''' Sets the label captions for Id_LinguaClient codes EN, ES, PO and FR; any other code gets
       ''' the Italian captions. Errors are ignored, so a missing label does not stop the rest.
       ''' </summary>
       Private Sub TraduciFormFrm_elenco_sedi()
           On Error Resume Next
           Select Case Id_LinguaClient
               Case "EN"
				Label1.Text = "Town"
				Label2.Text = "ZIP Code"
				Label21.Text = "Manage local office"
                   Label3.Text = "District"
                   Label4.Text = "Street"
                   Label5.Text = "Country"
                   Label6.Text = "Phone"
                   Label7.Text = "Fax number"
                   Label8.Text = "E-mail"
                   Label9.Text = "Notes"
               Case "ES"
				Label1.Text = "Ciudad"
				Label2.Text = "Código p."
				Label21.Text = "Gestione la Rama local"
                   Label3.Text = "Provincia"
                   Label4.Text = "Vía"
                   Label5.Text = "Pays"
                   Label6.Text = "Teléfono"
                   Label7.Text = "Número de fax"
                   Label8.Text = "E-mail"
                   Label9.Text = "Notas"
               Case "PO"
				Label1.Text = "Cidade"
				Label2.Text = "CEP"
				Label21.Text = "Gestão Filial local"
                   Label3.Text = "Prov."
                   Label4.Text = "Via"
                   Label5.Text = "Paìs"
                   Label6.Text = "Telefone"
                   Label7.Text = "Número de fax"
                   Label8.Text = "O email"
                   Label9.Text = "Notas"
               Case "FR"
				Label1.Text = "Ville"
				Label2.Text = "CODE P."
				Label21.Text = "Gestion bureau local"
                   Label3.Text = "Province"
                   Label4.Text = "Via"
                   Label5.Text = "Pays"
                   Label6.Text = "Téléphone"
                   Label7.Text = "Numéro de fax"
                   Label8.Text = "Email"
                   Label9.Text = "Remarques"
               Case Else
				Label1.Text = "Città"
				Label2.Text = "CAP"
				Label21.Text = "Gestione sede locale"
                   Label3.Text = "Prov."
                   Label4.Text = "Via"
                   Label5.Text = "Stato"
                   Label6.Text = "Telefono"
                   Label7.Text = "Numero fax"
                   Label8.Text = "E-mail"
                   Label9.Text = "Note"
           End Select
       End Sub

   End Class
