' Lookup helpers that each run one ADO query over the shared connection cn and return a single
' value, or a fixed default when the argument is null or no row matches. Numeric arguments are
' turned into SQL literals by ValoreNumerico before being concatenated into the query text, and
' date bounds go through StringaData. F_Invii and F_InviiTotale total the donations sent in a date
' window: rows lying wholly inside it count in full, and rows that start before it and end inside
' it add a month-based pro-rated share. The other functions map between donors, contacts,
' donations, projects, accounts and states, or read configuration rows. F_DataReport reads the
' module-level N_transizione and Sede_passaggio, so those must be set before it is called.
Imports System.Globalization

Partial Module funzioni_leggi_conto_fornitori
	
	'restituisce il valore come numero letterale per la query
	Private Function ValoreNumerico(ByVal valore As Object) As String
		' Strings accept only surrounding blanks, a leading sign and a '.' decimal point; " -12.50
		' " gives "-12.50", while "1,5" or "1e3" throws FormatException and aborts the query
		' before it is built.
		If TypeOf valore Is String Then
			Return Decimal.Parse(CStr(valore).Trim(), NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
		End If
		' Non-string values go through Convert.ToDecimal, so a DBNull here throws; callers screen
		' their arguments with IsNothing.IsNt first.
		Return Convert.ToDecimal(valore, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
	End Function
	
	'importo donazione inviata in un periodo
	Public Function F_Invii(ByRef idRigaDonazione As Object, _
							ByRef Iddate As Object, _
							ByRef IdFine As Object) As Decimal
		
		' Mn is the length of a row's period in months and Md is the number of months from Iddate
		' to the period's end; together they give the fraction donazione / Mn * Md.
		Dim Mn As Integer
		Dim Md As Integer
		
		F_Invii = 0
		
		
		If IsNothing.IsNt(idRigaDonazione) = True Then
			Exit Function
		End If
		If IsNothing.IsNt(Iddate) = True Then
			Exit Function
		End If
		If IsNothing.IsNt(IdFine) = True Then
			Exit Function
		End If
		
		
		Dim rsF As ADODB.Recordset
		rsF = New ADODB.Recordset
		'O 'tutte le donazioni comprese
		sqll = "select sum(donazione) as donazione from donazioniinviate"
		' The first query takes only periods whose start and end both fall within the window, so
		' these amounts are counted whole.
		sqll = sqll & " where "
		sqll = sqll & " idDonazione = " & ValoreNumerico(idRigaDonazione)
		sqll = sqll & "  and"
		sqll = sqll & " datainizio between " & StringaData(Iddate)
		sqll = sqll & " and" & StringaData(IdFine)
		sqll = sqll & " and"
		sqll = sqll & " datafine between" & StringaData(Iddate)
		sqll = sqll & " and" & StringaData(IdFine)
		
		With rsF
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				If IsNothing.IsNt(.Fields("Donazione").Value) = False Then
					F_Invii = CDec(.Fields("Donazione").Value)
				End If
				
			End If
			' The same Recordset object is reopened below, and ADO refuses Open on a recordset
			' that is still open, so this Close must come first.
			.Close()
		End With
		
		
		sqll = "select sum(donazione) as donazione, datainizio, datafine  from donazioniinviate"
		sqll = sqll & " where "
		sqll = sqll & " idDonazione = " & ValoreNumerico(idRigaDonazione)
		sqll = sqll & "  and"
		' The second query picks the periods that straddle the window start, meaning they began
		' before Iddate and end inside the window.
		sqll = sqll & " datainizio < " & StringaData(Iddate)
		sqll = sqll & " and"
		sqll = sqll & " datafine between" & StringaData(Iddate)
		sqll = sqll & " and" & StringaData(IdFine)
		' Rows that share the same start and end are summed together, so each distinct period is
		' pro-rated once.
		sqll = sqll & " group by datainizio, datafine "
		
		With rsF
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			Do While .EOF = False
				Mn = 6 ''periodo standart
				If IsNothing.IsNt(.Fields("DataInizio").Value) = False And IsNothing.IsNt(.Fields("DataFine").Value) = False Then
					' DateDiff with DateInterval.Month counts calendar-month boundaries crossed,
					' not whole months, so 31 January to 1 February gives 1.
					Mn = DateDiff(DateInterval.Month, CDate(.Fields("DataInizio").Value), CDate(.Fields("DataFine").Value))
					Md = DateDiff(DateInterval.Month, CDate(Iddate), CDate(.Fields("DataFine").Value))
				End If
				If IsNothing.IsNt(.Fields("Donazione").Value) = False Then
					' Mn is 0 when a period starts and ends in the same month; such rows are
					' skipped so that the division cannot fail.
					If IsNothing.IsNt(Mn) = False And Mn <> 0 Then
						' For example, a period from 1 January to 1 July (Mn = 6), with Iddate on
						' 1 April (Md = 3) and an amount of 600, adds 600 / 6 * 3 = 300.
						F_Invii = CDec(F_Invii + ((.Fields("Donazione").Value / Mn) * Md))
					End If
				End If
				.MoveNext()
			Loop
			.Close()
		End With
		
	End Function
	
	''' <summary>
	''' Works like F_Invii, but the amounts counted in full also include dono, and the recordsets
	''' are opened read-only.
	''' </summary>
	Public Function F_InviiTotale(ByRef idRigaDonazione As Object, _
								  ByRef Iddate As Object, _
								  ByRef IdFine As Object) As Decimal
		
		Dim Mn As Integer
		Dim Md As Integer
		Dim DtI As Date
		Dim DtF As Date
		Dim Importo As Double
		
		F_InviiTotale = 0
		
		If IsNothing.IsNt(idRigaDonazione) = True Then
			Exit Function
		End If
		If IsNothing.IsNt(Iddate) = True Then
			Exit Function
		End If
		If IsNothing.IsNt(IdFine) = True Then
			Exit Function
		End If
		
		Dim rsF As ADODB.Recordset
		rsF = New ADODB.Recordset
		'O 'tutte le donazioni comprese
		sqll = "select sum(donazione+dono) as donazione from donazioniinviate"
		' Under standard SQL, donazione+dono is NULL for a row where either column is NULL, and
		' SUM skips such rows entirely.
		sqll = sqll & " where "
		sqll = sqll & " idDonazione = " & ValoreNumerico(idRigaDonazione)
		sqll = sqll & "  and"
		sqll = sqll & " datainizio between " & StringaData(Iddate)
		sqll = sqll & " and" & StringaData(IdFine)
		sqll = sqll & " and"
		sqll = sqll & " datafine between" & StringaData(Iddate)
		sqll = sqll & " and" & StringaData(IdFine)
		
		With rsF
			' From here any runtime error, including errors inside the loop, is raised to the
			' caller, so a failing query never returns a partial total.
			On Error GoTo 0
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
			If .EOF = False Then
				If IsNothing.IsNt(.Fields("Donazione").Value) = False Then
					F_InviiTotale = CDec(.Fields("Donazione").Value)
				End If
				
			End If
			.Close()
		End With
		
		
		' The pro-rated part sums donazione alone, while the full sum above adds dono too. Rows
		' are those that start before Iddate and end inside the window.
		sqll = "select sum(donazione) as donazione, datainizio, datafine  from donazioniinviate"
		sqll = sqll & " where "
		sqll = sqll & " idDonazione = " & ValoreNumerico(idRigaDonazione)
		sqll = sqll & "  and"
		sqll = sqll & " datainizio < " & StringaData(Iddate)
		sqll = sqll & " and"
		sqll = sqll & " datafine between" & StringaData(Iddate)
		sqll = sqll & " and" & StringaData(IdFine)
		
		sqll = sqll & " group by datainizio, datafine "
		
		With rsF
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
			Do While .EOF = False
				Mn = 6 ''periodo standart
				If IsNothing.IsNt(.Fields("DataInizio").Value) = False And IsNothing.IsNt(.Fields("DataFine").Value) = False Then
					DtI = CDate(.Fields("DataInizio").Value)
					DtF = CDate(.Fields("DataFine").Value)
					Mn = DateDiff(DateInterval.Month, DtI, DtF)
					Md = DateDiff(DateInterval.Month, CDate(Iddate), DtF)
				End If
				If IsNothing.IsNt(.Fields("Donazione").Value) = False Then
					
					' The amount is taken as a Double, so the pro-rated share is computed in
					' floating point and then brought back to Decimal by CDec.
					Importo = CDbl(.Fields("Donazione").Value)
					If IsNothing.IsNt(Mn) = False And Mn <> 0 Then
						F_InviiTotale = CDec(F_InviiTotale + ((Importo / Mn) * Md))
					End If
				End If
				.MoveNext()
			Loop
			.Close()
		End With
		Exit Function
		
err_: 
		Resume Next
		
	End Function
	
	Public Function F_Multipli(ByRef id As Object) As Double
		Dim rs As ADODB.Recordset
		' A value of 1 is returned both for a null id and for an id that is not in periodi.
		F_Multipli = 1 ''mensile
		
		If IsNothing.IsNt(id) = True Then
			Exit Function
		End If
		
		rs = New ADODB.Recordset
		
		sqll = "select * from periodi where id = " & ValoreNumerico(id)
		With rs
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_Multipli = .Fields("Multipli").Value
			End If
			.Close()
		End With
	End Function
	
	Public Function F_Mesi(ByRef id As Object) As Double
		Dim rs As ADODB.Recordset
		F_Mesi = 1 ''mensile
		
		If IsNothing.IsNt(id) = True Then
			Exit Function
		End If
		
		rs = New ADODB.Recordset
		
		sqll = "select * from periodi where id = " & ValoreNumerico(id)
		With rs
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				' The result is the number of whole 30-day months in one period of a year split
				' Multipli ways: 12 gives Int(1.01) = 1, 4 gives Int(3.04) = 3, 2 gives 6 and 1
				' gives 12.
				F_Mesi = Int(365 / .Fields("Multipli").Value / 30)
			End If
			.Close()
		End With
	End Function
	
	Public Function F_SoloLoco() As Boolean
		
		' Any runtime error, including a failed Open, is skipped rather than raised, so callers
		' never see an exception from this function.
		On Error Resume Next
		
		Dim rsP As ADODB.Recordset
		
		rsP = New ADODB.Recordset
		
		' The result is True when the configuration row with id 7 exists and its Lunghezza field
		' is not null.
		rsP.Open("select * from TabellaUilityConti where id = 7", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rsP.EOF = False Then
			
			rsP.MoveFirst()
			
			If IsNothing.IsNt(rsP.Fields("Lunghezza").Value) = False Then
				
				F_SoloLoco = True
			End If
			
		End If
		
		rsP.Close()
		
	End Function
	
	Public Function F_DescStato(ByRef C_Stato As Object) As String
		
		Dim DescSTato As ADODB.Recordset
		DescSTato = New ADODB.Recordset
		F_DescStato = ""
		
		If IsNothing.IsNt(C_Stato) = True Then
			Exit Function
		End If
		sSql = "select *"
		sSql = sSql & " from stati"
		sSql = sSql & " where idstato =" & ValoreNumerico(C_Stato)
		DescSTato.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If DescSTato.EOF = False Then
			If IsNothing.IsNt(DescSTato.Fields("DescStato").Value) = False Then
				F_DescStato = DescSTato.Fields("DescStato").Value
			End If
		End If
		DescSTato.Close()
	End Function
	
	''Legge IL CAMPO DATA DELLA TABELLA TRANSAZIONI PER PASSAGGIO
	Public Function F_DataReport() As Date
		Dim rl As ADODB.Recordset
		
		' The transaction number and the branch come from module-level state rather than from
		' arguments; if either is null, the function returns the default Date (DateTime.MinValue).
		If (IsNothing.IsNt(N_transizione) = True Or IsNothing.IsNt(Sede_passaggio) = True) Then
			Exit Function
		End If
		
		rl = New ADODB.Recordset
		
		rl.Open("select * from partitadoppia where numerotransazione = " & ValoreNumerico(N_transizione) & " and idsede = " & ValoreNumerico(Sede_passaggio), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rl.EOF = False Then
			F_DataReport = rl.Fields("datareport").Value
		End If
		
		rl.Close()
	End Function
	
	Public Function F_NumeroLineaFinanziaria(ByRef C_finanziatore As Integer, Optional ByRef Codice As String = "") As String
		
		Dim sSql As String
		Dim rsT As ADODB.Recordset
		
		F_NumeroLineaFinanziaria = ""
		
		If IsNothing.IsNt(C_finanziatore) = True Then
			Exit Function
		End If
		
		rsT = New ADODB.Recordset
		
		
		' C_finanziatore is already an Integer, so it is concatenated directly without
		' ValoreNumerico.
		sSql = "select * from finanziatore where idfinanziatore = " & C_finanziatore
		
		rsT.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rsT.EOF = False Then
			F_NumeroLineaFinanziaria = rsT.Fields("NumeroLineaFinanziaria").Value
		End If
		rsT.Close()
	End Function
	
	''individua il tipo da categoria presente nella tabella Donatori
	Public Function F_GruppoDonatore(ByRef C_Contatto As Object) As String
		
		Dim rs As ADODB.Recordset
		Dim sSql As String
		rs = New ADODB.Recordset
		
		F_GruppoDonatore = ""
		If IsNothing.IsNt(C_Contatto) = True Then
			Exit Function
		End If
		
		sSql = "SELECT "
		sSql = sSql & " DonatoriCategoria.tipo "
		sSql = sSql & " FROM "
		sSql = sSql & " DonatoreCategoria  "
		' A donor may be linked to several categories, and the query has no ORDER BY, so which
		' category's tipo is returned is up to the database.
		sSql = sSql & " inner join DonatoriCategoria on DonatoriCategoria.idcategoria= DonatoreCategoria.idcategoria "
		sSql = sSql & " where iddonatore = " & ValoreNumerico(C_Contatto)
		
		With rs
			.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_GruppoDonatore = .Fields("tipo").Value
			End If
			.Close()
		End With
		
	End Function
	
	''' <summary>
	''' At least one of nome and cognome must be non-null. The two values are matched in both
	''' orders, so the WHERE clause is (nome LIKE A AND cognome LIKE B) OR (nome LIKE B AND cognome
	''' LIKE A); with only one value it becomes (nome LIKE A) OR (cognome LIKE A).
	''' </summary>
	Public Function F_IdDonatore(ByRef nome As Object, ByRef cognome As Object) As Integer
		Dim rs As ADODB.Recordset
		' This local sqll hides the shared one, so building this query leaves the module-level
		' text untouched.
		Dim sqll As String
		F_IdDonatore = 0
		If IsNothing.IsNt(nome) = True And IsNothing.IsNt(cognome) = True Then
			Exit Function
		End If
		
		rs = New ADODB.Recordset
		sqll = "SELECT * from donatori "
		sqll = sqll & " where ("
		
		If IsNothing.IsNt(nome) = False Then
			' Single quotes are doubled so that they stay inside the literal; no wildcards are
			' added, so the match is exact unless the caller supplies % or _.
			sqll = sqll & " nome like  '" & Replace(Trim(nome), "'", "''") & "'"
		End If
		If IsNothing.IsNt(cognome) = False Then
			If IsNothing.IsNt(nome) = False Then
				sqll = sqll & " and   "
			End If
			sqll = sqll & " cognome like  '" & Replace(Trim(cognome), "'", "''") & "'"
		End If
		
		' The second group swaps the two inputs, which finds a donor whose first and last names
		' were entered the other way round.
		sqll = sqll & ") Or ("
		
		If IsNothing.IsNt(cognome) = False Then
			sqll = sqll & " nome like  '" & Replace(Trim(cognome), "'", "''") & "'"
		End If
		If IsNothing.IsNt(nome) = False Then
			If IsNothing.IsNt(cognome) = False Then
				sqll = sqll & " and   "
			End If
			sqll = sqll & " cognome like  '" & Replace(Trim(nome), "'", "''") & "'"
		End If
		
		sqll = sqll & ")"
		
		With rs
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_IdDonatore = .Fields("IdAutonumber").Value
			End If
			.Close()
		End With
		
	End Function
	
	''' <summary>
	''' The text is searched as a substring of nomesocietà, and the IdAutonumber of the first
	''' matching donor is returned.
	''' </summary>
	Public Function F_IdDonatoreDaNome(ByRef Testo As Object) As Integer
		Dim rs As ADODB.Recordset
		Dim sqll As String
		F_IdDonatoreDaNome = 0
		If IsNothing.IsNt(Testo) = True Then
			Exit Function
		End If
		
		rs = New ADODB.Recordset
		sqll = "SELECT donatori.idautonumber from contatti inner join donatori on donatori.idcontatto = contatti.idcontatto"
		sqll = sqll & " where "
		sqll = sqll & " nomesocietà like  '%" & Controlla_Likestringa(Testo) & "%'"
		
		With rs
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_IdDonatoreDaNome = .Fields("IdAutonumber").Value
			End If
			.Close()
		End With
		
	End Function
	
	''' <summary>
	''' Uses the same substring search as F_IdDonatoreDaNome, but returns the contact id and does
	''' not require the contact to be a donor.
	''' </summary>
	Public Function F_IdContattoDaNome(ByRef Testo As Object) As Integer
		Dim rs As ADODB.Recordset
		Dim sqll As String
		F_IdContattoDaNome = 0
		If IsNothing.IsNt(Testo) = True Then
			Exit Function
		End If
		
		rs = New ADODB.Recordset
		sqll = "SELECT * from contatti "
		sqll = sqll & " where "
		sqll = sqll & " nomesocietà like  '%" & Controlla_Likestringa(Testo) & "%'"
		
		With rs
			.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_IdContattoDaNome = .Fields("idContatto").Value
			End If
			.Close()
		End With
		
	End Function
	
	Public Function F_DonatoreContatto(ByRef C_Contatto As Object) As Integer
		
		Dim rs As ADODB.Recordset
		F_DonatoreContatto = 0
		If IsNothing.IsNt(C_Contatto) = True Then
			Exit Function
		End If
		
		
		rs = New ADODB.Recordset
		
		With rs
			' Maps a contact id to its donor's IdAutonumber; F_Donatore performs the reverse
			' mapping.
			.Open("SELECT * from donatori where idcontatto  = " & ValoreNumerico(C_Contatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_DonatoreContatto = .Fields("IdAutonumber").Value
			End If
			.Close()
		End With
		
	End Function
	
	Public Function F_Donatore(ByRef C_Contatto As Object) As Integer
		
		Dim rs As ADODB.Recordset
		F_Donatore = 0
		If IsNothing.IsNt(C_Contatto) = True Then
			Exit Function
		End If
		
		
		rs = New ADODB.Recordset
		
		With rs
			' Here the argument is matched against donatori.idautonumber, and the donor's
			' idContatto is returned.
			.Open("SELECT * from donatori where idautonumber  = " & ValoreNumerico(C_Contatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_Donatore = .Fields("idContatto").Value
			End If
			.Close()
		End With
		
	End Function
	
	Public Function F_IdContoContatti(ByRef C_Contatto As Object) As Integer
		
		Dim rs As ADODB.Recordset
		F_IdContoContatti = 0
		If IsNothing.IsNt(C_Contatto) = True Then
			Exit Function
		End If
		
		
		rs = New ADODB.Recordset
		
		With rs
			' Once an error occurs, each failing statement is skipped, so a failed query leaves
			' the result at 0 instead of raising an error.
			On Error GoTo err_
			.Open("SELECT tipoanagrafica.idconto from contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where contatti.idcontatto  = " & ValoreNumerico(C_Contatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_IdContoContatti = .Fields("idconto").Value
			End If
			.Close()
		End With
		Exit Function
		
err_: 
		Resume Next
		
	End Function
	
	Public Function F_Beneficiario(ByRef C_Contatto As Object) As Integer
		
		Dim rs As ADODB.Recordset
		F_Beneficiario = 0
		If IsNothing.IsNt(C_Contatto) = True Then
			Exit Function
		End If
		
		
		rs = New ADODB.Recordset
		
		With rs
			' The argument is the IdAutonumber of a donazioniaperte row, and the value returned is
			' its IdBeneficiario.
			.Open("SELECT * from donazioniaperte where idautonumber  = " & ValoreNumerico(C_Contatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_Beneficiario = .Fields("IdBeneficiario").Value
			End If
			.Close()
		End With
		
	End Function
	
	Public Function F_ProgettoDonazione(ByRef C_Donazione As Object) As Integer
		
		Dim rs As ADODB.Recordset
		' This default is returned both for a null argument and for a received donation with no
		' matching open donation.
		F_ProgettoDonazione = 10000001 ''opera di bene
		If IsNothing.IsNt(C_Donazione) = True Then
			Exit Function
		End If
		
		
		rs = New ADODB.Recordset
		
		With rs
			.Open("SELECT * from donazioniaperte inner join donazioniricevute on donazioniaperte.idautonumber = donazioniricevute.iddonazione" & " where donazioniricevute.idautonumber  = " & ValoreNumerico(C_Donazione), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_ProgettoDonazione = .Fields("idprogetto").Value
			End If
			.Close()
		End With
		
	End Function
	
	Public Function F_ContoProventoDonazione(ByRef C_Donazione As Object) As Integer
		
		Dim rs As ADODB.Recordset
		F_ContoProventoDonazione = 0
		If IsNothing.IsNt(C_Donazione) = True Then
			Exit Function
		End If
		
		
		rs = New ADODB.Recordset
		
		With rs
			' Because of the inner join, a received donation whose iddonazione has no row in
			' donazioniaperte yields 0, even though the idconto being read belongs to
			' donazioniricevute.
			.Open("SELECT donazioniricevute.* from donazioniaperte inner join donazioniricevute" & " on donazioniaperte.idautonumber = donazioniricevute.iddonazione" & " where donazioniricevute.idautonumber  = " & ValoreNumerico(C_Donazione), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				F_ContoProventoDonazione = .Fields("idconto").Value
			End If
			.Close()
		End With
		
	End Function
	
	Public Function F_IdTipo(ByRef C_Conto As Object) As String
		
		Dim rs As ADODB.Recordset
		rs = New ADODB.Recordset
		F_IdTipo = ""
		
		If IsNothing.IsNt(C_Conto) = True Then
			Exit Function
		End If
		
		With rs
			.Open("SELECT * from tipoanagrafica where idconto  = " & ValoreNumerico(C_Conto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				' Builds a WHERE fragment for the caller's contatti query: ids 3 and 5 give "
				' where contatti.idtipoanagrafica = 3 or contatti.idtipoanagrafica = 5". No match
				' gives "", which leaves the caller's query unfiltered.
				F_IdTipo = " where contatti.idtipoanagrafica = " & .Fields("Idtipoanagrafica").Value
				.MoveNext()
			End If
			' The OR terms are not parenthesised, so under SQL precedence any condition the caller
			' appends with AND binds only to the last term.
			Do While .EOF = False
				F_IdTipo = F_IdTipo & " or contatti.idtipoanagrafica = " & .Fields("Idtipoanagrafica").Value
				.MoveNext()
			Loop
			.Close()
		End With
		
	End Function
	
End Module
