' Validates account choices against their balance-sheet groups and imports journal rows from an
' Excel sheet into a per-computer staging ledger. The import rebuilds the table
' tempImportazione<NomePc>, has Importa_Xls read the chosen file, and resolves each row's badge,
' project, BLine and city text into ids with CaricaLikeValore lookups. It then adds one
' TempLgg<NomePc> row per imported row and writes signed amounts as deposit or withdrawal columns.
' Shared fields such as cn, rrcd1, rrcd2, P, PP and verofalso carry state between these steps and
' the helpers they call.
Partial Class M_Partitadoppia_Ripartisci
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Sets verofalso to True when the account C_Conto and group C_IdGruppo are incompatible or
	''' when either id is missing, and to False when the group's IdMacro equals the account's
	''' Idmastro; the caller reads verofalso afterwards.
	''' </summary>
	Private Sub ControllaQuadriBilancio()
		
		verofalso = False
		' Field reads and closes that fail, such as on an empty recordset, fall through to the
		' next statement instead of raising.
		On Error Resume Next
		Dim rs As ADODB.Recordset = New ADODB.Recordset
		Dim rs1 As ADODB.Recordset = New ADODB.Recordset
		If IsNt(C_Conto) = False And IsNt(C_IdGruppo) = False Then
			With rs
				.Open("select * from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If .EOF = False Then .MoveFirst()
			End With
			With rs1
				.Open("select * from gruppicoge where idgruppo = " & C_IdGruppo, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If .EOF = False Then .MoveFirst()
			End With
		Else
			rs.Close()
			rs1.Close()
			' A missing account or group id is treated the same as a mismatch.
			verofalso = True
			
			Exit Sub
		End If
		' The group's IdMacro must equal the account's Idmastro for the pair to be accepted.
		If rs1.Fields("IdMacro").Value <> rs.Fields("Idmastro").Value Then
			MsgBox(S_WarnNonCompatibile)
			verofalso = True
		Else
			verofalso = False
		End If
		rs.Close()
		rs1.Close()
	End Sub
	Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
		On Error Resume Next
		' Dropping first gives a fresh, empty table for each import; if no such table exists, the
		' error is ignored under On Error Resume Next.
		sql = "DROP TABLE [tempImportazione" & NomePc & "] "
		EseguiSqlComm(sql)
		
		sql = "CREATE TABLE [tempImportazione" & NomePc & "] ("
		sql = sql & vbCrLf & " [IdAutonumber] int not NULL identity(1,1),"
		sql = sql & vbCrLf & " [Progetto] nvarchar (255)  NULL,"
		sql = sql & vbCrLf & " [Sede] nvarchar (255) NULL,"
		sql = sql & vbCrLf & " [BLine] nvarchar (255) NULL,"
		sql = sql & vbCrLf & " [Badge] nvarchar (255) NULL,"
		sql = sql & vbCrLf & " [Data] smalldatetime  NULL,"
		sql = sql & vbCrLf & " [DataReport] smalldatetime  NULL,"
		sql = sql & vbCrLf & " [Descrizione] [nvarchar](255) NULL,"
		sql = sql & vbCrLf & " [Importo] decimal(18,2) not null default 0,"
		sql = sql & vbCrLf & " [IdProgetto] int NULL,"
		sql = sql & vbCrLf & " [idBadge] int NULL,"
		sql = sql & vbCrLf & " [idConto] int NULL,"
		sql = sql & vbCrLf & " [IdSedeCompetenza] int NULL"
		sql = sql & vbCrLf & " )"
		
		EseguiSqlComm(sql)
		
		Dim Tipo As String
		Dim NomeFile As String
		NomeFile = ""
		Tipo = "Excel"
		' If ApriFileExcel returns False, the method stops before anything reaches TempLgg.
		If ApriFileExcel(OpenFileDialog1, NomeFile) = True Then
			Importa_Xls(NomeFile)
		Else
			Exit Sub
		End If
		
		' From here on, errors go to L0, which shows the message and resumes at the following
		' statement.
		On Error GoTo L0
		ProgressBar1.Visible = True
		Close_rrcd()
		Dim rs5 As ADODB.Recordset = New ADODB.Recordset
		rrcd1.Open("tempImportazione" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd1.EOF = False Then
			' P holds the row count and PP the bar position; PP grows by P per row only while P +
			' PP stays under Maximum, e.g. P=40, Maximum=100 gives 40, 80, 80.
			P = 0
			PP = 0
			rrcd1.MoveLast()
			P = rrcd1.RecordCount
			rrcd1.MoveFirst()
		End If
		Dim Sl, Sl1 As String
		While rrcd1.EOF = False
			Sl = ""
			If IsNt(rrcd1.Fields("Badge").Value) = False Then
				Sl = Trim(rrcd1.Fields("Badge").Value)
				' The badge text is matched against contatti.nomesocietà, and idbadge is set only
				' when a contact id comes back.
				Sl1 = CaricaLikeValore("contatti", "idcontatto", "nomesocietà", Sl)
				If IsNt(Sl1) = False Then rrcd1.Fields("idbadge").Value = Sl1
			End If
			If IsNt(CaricaLikeValore("progetti", "id", "titolobreve", rrcd1.Fields("Progetto").Value)) = False Then
				rrcd1.Fields("idprogetto").Value = CaricaLikeValore("progetti", "id", "titolobreve", rrcd1.Fields("Progetto").Value)
				' The account is the one belonging to the resolved project whose contoreport
				' equals the trimmed BLine text; quotes are doubled so the text stays a valid SQL
				' literal.
				sql = "select * from conti where idprogetto = " & rrcd1.Fields("idprogetto").Value & " and contoreport = '" & Replace(Trim(rrcd1.Fields("Bline").Value), "'", "''") & "'"
				
				rs5.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rs5.EOF = False Then
					rrcd1.Fields("idconto").Value = rs5.Fields("idconto").Value
				End If
				rs5.Close()
			End If
			' The city text resolves the competence seat; unmatched rows keep a null id and
			' receive a fallback later.
			If IsNt(CaricaLikeValore("elencosedi", "idsede", "città", rrcd1.Fields("sede").Value)) = False Then
				rrcd1.Fields("idsedecompetenza").Value = CaricaLikeValore("elencosedi", "idsede", "città", rrcd1.Fields("sede").Value)
			End If
			
			If P + PP < ProgressBar1.Maximum Then PP = PP + P
			ProgressBar1.Value = PP
			rrcd1.MoveNext()
		End While
		
		rrcd1.Close()
		
		
		Errore = False
		TblInput = "Select * from TempLgg" & NomePc & " "
		rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		rrcd2.Open("tempImportazione" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd2.EOF = False Then
			P = 0
			PP = 0
			rrcd2.MoveLast()
			P = rrcd2.RecordCount
			rrcd2.MoveFirst()
		End If
		Do While rrcd2.EOF = False
			
			
			' Each staging row produces exactly one new ledger row.
			rrcd1.AddNew()
			rrcd1.Fields("idsedeamm").Value = C_sedeAmmOrigine
			rrcd1.Fields("numerotransazione").Value = 0
			
			
			
			Dim d As Date = rrcd2.Fields("data").Value
			Dim Bk As Double
			Bk = rrcd2.Fields("idprogetto").Value
			' The transaction date is passed as both ends of the range; a failure shows a message
			' and flags Errore, but the row is still written.
			If ControllaDate(d, d, Bk, Id_SedeGlobale) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Errore = True
			End If
			rrcd1.Fields("dataTransazione").Value = rrcd2.Fields("data").Value
			rrcd1.Fields("idconto").Value = rrcd2.Fields("idconto").Value
			' The group comes from the account through Conto_Collegato rather than from the
			' spreadsheet.
			rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
			
			rrcd1.Fields("idContatto").Value = 0
			
			rrcd1.Fields("idprogettoadmin").Value = rrcd2.Fields("idbadge").Value
			rrcd1.Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogetto").Value
			
			
			' Above this project id the seat comes from Sede_progetto; otherwise the imported city
			' id is used, falling back to C_SedeCompetenzaOrigine when null.
			If rrcd1.Fields("idprogettorendiconto").Value > 10000001 Then
				rrcd1.Fields("idsedecompetenza").Value = Sede_progetto(rrcd1.Fields("idprogettorendiconto").Value)
			Else
				
				
				rrcd1.Fields("idsedecompetenza").Value = rrcd2.Fields("idsedecompetenza").Value
				If IsNt(rrcd1.Fields("idsedecompetenza").Value) = True Then rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenzaOrigine
			End If
			rrcd1.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
			rrcd1.Fields("idsede").Value = Sede_PassaggioRipartita
			rrcd1.Fields("IdValuta").Value = C_Valuta
			If C_Valuta = 1001 Then
				rrcd1.Fields("importodepositi").Value = rrcd2.Fields("Importo").Value
				rrcd1.Fields("importoprelievi").Value = 0
				rrcd1.Fields("eurodepositi").Value = rrcd2.Fields("Importo").Value
				rrcd1.Fields("europrelievi").Value = 0
			Else
				rrcd1.Fields("eurodepositi").Value = rrcd2.Fields("Importo").Value
				rrcd1.Fields("europrelievi").Value = 0
				rrcd1.Fields("importodepositi").Value = rrcd2.Fields("Importo").Value
				rrcd1.Fields("importoprelievi").Value = 0
				
			End If
			
			
			' Signed amounts become non-negative pairs: an Importo of -50 first lands in depositi,
			' then the deposit checks below move it to prelievi as 50 and zero the deposit.
			If rrcd1.Fields("europrelievi").Value < 0 Then
				rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("europrelievi").Value * (-1)
				rrcd1.Fields("europrelievi").Value = 0
			End If
			If rrcd1.Fields("eurodepositi").Value < 0 Then
				rrcd1.Fields("europrelievi").Value = rrcd1.Fields("eurodepositi").Value * (-1)
				rrcd1.Fields("eurodepositi").Value = 0
			End If
			
			If rrcd1.Fields("importoprelievi").Value < 0 Then
				rrcd1.Fields("importodepositi").Value = rrcd1.Fields("importoprelievi").Value * (-1)
				rrcd1.Fields("importoprelievi").Value = 0
			End If
			If rrcd1.Fields("importodepositi").Value < 0 Then
				rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("importodepositi").Value * (-1)
				rrcd1.Fields("importodepositi").Value = 0
			End If
			
			rrcd1.Fields("Description").Value = rrcd2.Fields("descrizione").Value
			rrcd1.Fields("DataReport").Value = rrcd2.Fields("DataReport").Value
			
			' Errors in the remaining fields are skipped silently (TempLgg has no DValuta or
			' AValuta column); the L0 handler is restored before the update.
			On Error Resume Next
			
			
			rrcd1.Fields("Badge").Value = F_Badge(rrcd2.Fields("idbadge").Value)
			rrcd1.Fields("Description").Value = rrcd2.Fields("descrizione").Value
			rrcd1.Fields("QuotaDeduzione").Value = 0
			On Error Resume Next
			
			rrcd1.Fields("DValuta").Value = 0
			rrcd1.Fields("AValuta").Value = 0
			If rrcd1.Fields("IdValuta").Value = 1001 Then
				rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
				rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
				
			End If
			
			rrcd1.Fields("DValuta").Value = rrcd1.Fields("importodepositi").Value * 0
			rrcd1.Fields("AValuta").Value = rrcd1.Fields("importoprelievi").Value * 0
			' Restoring L0 before Update means a failed save is reported to the user.
			On Error GoTo L0
			rrcd1.Update()
			If P + PP < ProgressBar1.Maximum Then PP = PP + P
			ProgressBar1.Value = PP
			rrcd2.MoveNext()
		Loop 
		rrcd2.Close()
		
		Close_rrcd()
		If Errore = True Then
			' One bad date discards every row in TempLgg<NomePc>, not just the rows from this
			' file.
			cn.Execute("Delete from TempLgg" & NomePc)
		End If
		
		ProgressBar1.Visible = False
		On Error Resume Next
		' The form is resized and the balance recalculated even when the batch was discarded.
		Ridimensiona()
		Calcola_balance()
		Exit Sub
L0: 
		' Resume Next continues after the failing statement, so the loop keeps going past a bad
		' row.
		MsgBox(Err.Description)
		Resume Next
	End Sub
End Class
