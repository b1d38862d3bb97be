' Shared helpers that all work through the global ADODB connection `cn` and module-level variables
' such as `sql`, `tblInput`, `rrcd22` and `Id_SedeGlobale`, so each call overwrites what the
' previous one left in them. Most routines build new keys that carry the local site inside the
' number: they read the highest key already stored for the site, strip the site part, add one and
' put the site back. Other routines keep a per-name "in progress" row in ElaborazioniBilanci,
' which ElaborazioniBilanci sets and ElaborazioniBilanciChiudi clears. The rest check transaction
' dates against the cutoff dates in contatorepd, or are small string and layout helpers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module Funzioni
	
	''' <summary>
	''' Computes the next IdBusta as counter*1000 + site without inserting anything, so the caller
	''' must store it. Example with site 5 and a highest id of 12005: (12005-5)/1000 = 12, then
	''' 13*1000+5 = 13005. With no rows for the site, the result is 1005. Because X is a Long, the
	''' division result is rounded back to a whole number.
	''' </summary>
	Public Function GiveIdBusteT() As Double
		' Rows with no site (NULL or 0) are first stamped with the current site, so their ids
		' count toward the maximum read below.
		sql = "Update BusteTesta set idSedeLocale = " & Id_SedeGlobale & " where idSedeLocale IS NULL OR idsedelocale =0"
        cn.Execute(sql)

        Dim Rs As New ADODB.Recordset
        Dim X As Long
        X = 0
        With Rs
            ' The maximum is limited to the current site, so other sites' sequences never affect
            ' this one.
            sql = "select max(IdBusta) As Numero from BusteTesta where NOT IdBusta IS NULL AND idsedelocale = " & Id_SedeGlobale
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(Rs.Fields("numero").Value) Then
                    X = Rs.Fields("numero").Value
                    X = X - Id_SedeGlobale
                    X = X / 1000
                End If
            End If
            .Close()
        End With
        X = X + 1
        X = X * 1000
        X = X + Id_SedeGlobale

        GiveIdBusteT = X
	End Function
	
	
	''' <summary>
	''' Uses the same counter*1000 + site scheme as GiveIdBusteT on PercipientiTesta, but does not
	''' first stamp rows that have no site.
	''' </summary>
	Public Function GiveIdPercipientiT() As Double
		On Error GoTo ErrPercipienti
		
		
		
		Dim Rs As New ADODB.Recordset
		Dim X As Long
		X = 0
		With Rs
            sql = "select max(IdPercipienti) As Numero from PercipientiTesta where idsedelocale = " & Id_SedeGlobale
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(Rs.Fields("numero").Value) Then
                    X = Rs.Fields("numero").Value
                    X = X - Id_SedeGlobale
                    X = X / 1000
                End If
            End If
            .Close()
        End With
        X = X + 1
        X = X * 1000
        X = X + Id_SedeGlobale
		GiveIdPercipientiT = X
		Exit Function
		
ErrPercipienti:
		MsgBox(Err.Description)
		' The error number and text are captured before the logging call, because further calls
		' can reset the Err object. Raising them again passes the original failure on to the
		' caller.
		Dim mErrNum As Integer = Err.Number
		Dim mErrDesc As String = Err.Description
        SalvaInTxtComando(sql)

        Err.Raise(mErrNum, , mErrDesc)
    End Function

    ''' <summary>
    ''' Gives every Conti row whose IdConto is NULL or 0 a key of site*10,000,000 + counter, one row
    ''' per loop pass. Example with site 3 and a current maximum of 30000042: the counter is 42, so
    ''' the row gets 30000043. The subquery is run again on every pass, so it already includes the
    ''' key written in the previous pass.
    ''' </summary>
    Public Sub GiveIdConto()
		
		sql = "Update Conti set idSedeLocale = " & Id_SedeGlobale & " where idSedeLocale IS NULL OR idsedelocale =0"
		cn.Execute(sql)
		
		Dim Rs As New ADODB.Recordset
		With Rs
			Do While True
				' The outer query selects unnumbered rows from any site, while the maximum comes
				' only from the current site.
				sql = "Select IdConto, (Select max(IdConto) As Numero from Conti where idsedelocale = " & Id_SedeGlobale & ") as Numero from  " & " Conti where  IdConto Is null Or  IdConto = 0"
				.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If .EOF Then Exit Do
				Dim mIdConto As Long
				If Not IsDBNull(Rs.Fields("numero").Value) Then
					mIdConto = Rs.Fields("numero").Value - (Id_SedeGlobale * 10000000#)
				Else 
					mIdConto = 0
				End If
				' Fields(0) is IdConto, the first column selected, so the update writes back into
				' the row that lacked a key.
				.Fields(0).Value = Id_SedeGlobale * 10000000# + mIdConto + 1
				.Update()
				.Close()
			Loop 
			.Close()
		End With
		
	End Sub
	
	
	''' <summary>
	''' Replaces NULL IdTitolo with 0, then numbers the zero rows one at a time until none are left,
	''' which ends the sub through Exit Sub. Errors are shown in a message box and not passed on to
	''' the caller.
	''' </summary>
	Public Sub GiveIdTitolo()
		
		On Error GoTo L1
		
		sql = "UPDATE  ContiTitoli SET IdTitolo=0 where IdTitolo IS NULL"
		cn.Execute(sql)
		
		Dim Rs As New ADODB.Recordset
		Dim Rstitoli As New ADODB.Recordset
		Dim mvero As New ADODB.Recordset
		With Rs
			Do While True
				sql = "Select   IdTitolo , id  from ContiTitoli"
                sql = sql & vbCrLf & " where  IdTitolo = 0 OR IdTitolo is NULL"
				.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If .EOF Then
					.Close()
					Exit Sub
				End If
				Dim miId As Long
				' The row's own id is kept so that the same row can be reopened by key after Rs is
				' closed.
				miId = Rs.Fields("Id").Value
                sql = "Select   IdTitolo As Numero, id  from ContiTitoli"
                ' The site is read from the last three characters of IdTitolo. For example, 7005
                ' gives "005", which equals site 5. Sorting descending puts the highest matching
                ' IdTitolo in the first row.
                sql = sql & vbCrLf & " where   ( CAST(RIGHT(IdTitolo, 3) AS Decimal(18, 2))  =" & Id_SedeGlobale & "  )"
				sql = sql & vbCrLf & " ORDER BY IdTitolo Desc "
				
				Rstitoli.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				
				Dim mIdtitolo As Long
				If Not Rstitoli.EOF Then
					If Not IsDBNull(Rstitoli.Fields("numero").Value) Then
						mIdtitolo = Rstitoli.Fields("numero").Value - Id_SedeGlobale
						mIdtitolo = mIdtitolo / 1000
					Else 
						mIdtitolo = 0
					End If
					' Same scheme as GiveIdBusteT. Example: 7005 for site 5 gives (7005-5)/1000 =
					' 7, then 8*1000+5 = 8005.
					mIdtitolo = mIdtitolo + 1
					mIdtitolo = mIdtitolo * 1000
					mIdtitolo = mIdtitolo + Id_SedeGlobale
					.Close()
					
					sql = "Select   IdTitolo, id  from ContiTitoli"
					' The condition IdTitolo = 0 is repeated, so the row is written only if it is
					' still unnumbered.
					sql = sql & vbCrLf & " where  IdTitolo = 0 and ID =" & miId
					
					mvero.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
					If Not mvero.EOF Then
						mvero.Fields("idTitolo").Value = mIdtitolo
					End If
					mvero.Update()
					
					Rstitoli.Close()
					miId = 0
					
					mvero.Close()
					mIdtitolo = 0
				Else 
					mIdtitolo = 0
					mIdtitolo = mIdtitolo + 1
					mIdtitolo = mIdtitolo * 1000
					mIdtitolo = mIdtitolo + Id_SedeGlobale
					.Close()
					
					sql = "Select   IdTitolo , id  from ContiTitoli"
					sql = sql & vbCrLf & " where  IdTitolo = 0 and ID =" & miId
					
					mvero.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
					If Not mvero.EOF Then
						mvero.Fields("idTitolo").Value = mIdtitolo
					End If
					mvero.Update()
					
					Rstitoli.Close()
					miId = 0
					mIdtitolo = 0
					
					mvero.Close()
				End If
				
			Loop 
			
		End With
		Exit Sub
		
L1: 
		MsgBox(Err.Description)
        Exit Sub

    End Sub


	''' <summary>
	''' Same loop pattern as GiveIdConto on GruppiCoge, but the maximum also includes rows with no
	''' site. The site is not subtracted before dividing; rounding to a Long removes it. Example
	''' with site 5 and a maximum of 14005: 14.005 rounds to 14, so the row gets 15*1000+5 = 15005.
	''' </summary>
	Public Sub GiveIdGruppo()
		Dim Rs As New ADODB.Recordset
		With Rs
			Do While True
                sql = "select IdGruppo, (Select max(IdGruppo) As Numero from GruppiCoge where idsedelocale = " & Id_SedeGlobale & " Or idsedelocale Is null) as Numero from  " & " GruppiCoge where  IdGruppo Is null Or  IdGruppo = 0"
				.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If .EOF Then Exit Do
				Dim mIdGruppo As Long
				If Not IsDBNull(Rs.Fields("numero").Value) Then
					mIdGruppo = Rs.Fields("numero").Value / 1000
				Else 
					mIdGruppo = 0
				End If
				.Fields(0).Value = (mIdGruppo + 1) * 1000 + Id_SedeGlobale
				.Update()
				.Close()
			Loop 
			.Close()
		End With
	End Sub


    ''' <summary>
    ''' Same loop on finanziatore, with keys of site*100000 + counter. Example with site 2 and a
    ''' maximum of 200017: the counter is 17, so the row gets 200018.
    ''' </summary>
    Public Sub GiveIdFinanziatore()
        Dim Rs As New ADODB.Recordset
        With Rs
            Do While True
                sql = "select IdFinanziatore, (Select max(IdFinanziatore) As Numero from finanziatore where idsedelocale = " & Id_SedeGlobale & " Or idsedelocale Is null) as Numero from  " & " finanziatore where  IdFinanziatore Is null Or  IdFinanziatore = 0"
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF Then Exit Do
                Dim mIdFinanziatore As Long
                If Not IsDBNull(Rs.Fields("numero").Value) Then
                    mIdFinanziatore = Rs.Fields("numero").Value - (Id_SedeGlobale * 100000)
                Else
                    mIdFinanziatore = 0
                End If
                .Fields(0).Value = (mIdFinanziatore + 1) + Id_SedeGlobale * 100000
                .Update()
                .Close()
            Loop
            .Close()
        End With
    End Sub


    ''' <summary>
    ''' Reads the 'Sede Amministrativa' setting from datiGenerali. It creates the row, or fills a
    ''' Contatore that IsNt flags, with 0. The result is Contatore*-1 converted to Boolean, so 0
    ''' gives False and any nonzero value, for example -1, gives True.
    ''' </summary>
    Public Function UsaSedeAmm() As Boolean
		

        UsaSedeAmm = False

        Dim Rs As New ADODB.Recordset
		
		Rs.Open("select * from datiGenerali where descrizione ='Sede Amministrativa'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF Then
            Rs.AddNew()
            Rs.Fields("Descrizione").Value = "Sede Amministrativa"
            Rs.Fields("Contatore").Value = 0
            UsaSedeAmm = Rs.Fields("Contatore").Value * -1
            Rs.Update()
        Else
            If IsNt(Rs.Fields("Contatore").Value) Then
                Rs.Fields("Contatore").Value = 0
                Rs.Update()
            End If
            UsaSedeAmm = Rs.Fields("Contatore").Value * -1
        End If

        Rs.Close()

    End Function
	
	''' <summary>
	''' Returns True only when IsNt is false for the global Id_Progetto and also for that project's
	''' InfoEuro field. A missing project row gives False.
	''' </summary>
	Public Function ProgettoInforEuro() As Boolean
		
		ProgettoInforEuro = False
		
        If IsNt(Id_Progetto) Then

            ProgettoInforEuro = False

        Else 
            sql = " select infoeuro from progetti where id = " & Id_Progetto

            Dim Rs As New ADODB.Recordset
				
			Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			
			If  Not Rs.EOF AndAlso Not IsNt(Rs.Fields("InfoEuro").Value) Then
				ProgettoInforEuro = True
			End If
			
            Rs.Close()

        End If

    End Function
	
	
	''' <summary>
	''' Returns the idsede of the given project. When IsNt flags the argument, it returns the global
	''' site instead, and when no project row matches, it returns 0.
	''' </summary>
	Public Function Sede_progetto(Byref C_Progetto as object) As Double
		
		'apre una tabella progetti per ricavar il codice della sede
		
		Sede_progetto = 0
		
		If IsNt(C_Progetto) Then
			Sede_progetto = Id_SedeGlobale
			
		Else 
			tblInput = "select idsede from progetti where id = " & C_Progetto
			
			rrcd22.Open(TblInput ,cn , ADODB.CursorTypeEnum.adOpenKeyset , ADODB.LockTypeEnum.adLockPessimistic )
			
			If  Not rrcd22.EOF Then
				Sede_progetto = rrcd22.Fields("idsede").Value
			End If
			
			rrcd22.Close()
			
			
		End If
		
	End Function
	
	
	''' <summary>
	''' Works as a lock keyed by name. It returns True when the caller must not go on, either
	''' because the run is marked as in progress or because the user declines to replace the
	''' previous run. Otherwise it records the user and date, sets incorso and returns False. The
	''' flag stays set until ElaborazioniBilanciChiudi is called with the same name.
	''' </summary>
	Public Function ElaborazioniBilanci(Byref Stringa as string ) As Boolean
		
		'controlla se l'elaborazione sia già in corso o se non è selezioanto il tasto annulla in ogni caso crea un record
        Dim NomeUtente As String

        ElaborazioniBilanci = False

        tblInput = " select * from ElaborazioniBilanci"
        ' Quotes are doubled so that a name containing an apostrophe still forms a valid SQL
        ' literal.
        tblInput = tblInput & " where nome = '" & Replace(Stringa, "'", "''") & "'"

        rrcd22.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd22.EOF Then

            rrcd22.AddNew()
            rrcd22.Fields("nome").Value = Stringa

        Else
            rrcd22.MoveFirst()

        End If


        If Not IsNt(rrcd22.Fields("incorso").Value) AndAlso rrcd22.Fields("incorso").Value = True Then
            MsgBox("Computing still running")
            ElaborazioniBilanci = True
            rrcd22.Close()
            Exit Function
        End If

        ' A stored user name means an earlier run used this name, so the user is asked before it
        ' is overwritten.
        If Not IsNt(rrcd22.Fields("NomeUtente").Value) Then
            If MsgBox(S_AskRimpiazzo, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                ElaborazioniBilanci = True
                rrcd22.Close()
                Exit Function

            End If
        End If
		
		
		' WNetGetUserA fills a 255-character buffer. The text is cut at the first null character,
		' and a set UserName takes priority over it.
		NomeUtente = Space(255)
        Dim L_Utente As String = ""
        Dim TT As Integer = 255
        WNetGetUserA(L_Utente, NomeUtente, TT)
        If InStr(NomeUtente, vbNullChar) > 0 Then NomeUtente = Left(NomeUtente, InStr(NomeUtente, vbNullChar) - 1)
        If Not IsNt(UserName) Then
            NomeUtente = UserName
        End If

        ' The date is stored as the short-date text produced by FormatDateTime, not as a Date
        ' value.
        rrcd22.Fields("iddata").Value = FormatDateTime(Today, DateFormat.ShortDate)
        rrcd22.Fields("NomeUtente").Value = Trim(NomeUtente)
        rrcd22.Fields("incorso").Value = True
		
		
		rrcd22.Update()

        rrcd22.Close()


	End Function
	
	
	''' <summary>
	''' Clears the incorso flag set by ElaborazioniBilanci. It expects the row to exist, because
	''' MoveFirst on an empty recordset raises an error.
	''' </summary>
	Public Sub ElaborazioniBilanciChiudi(Byref Stringa as string)
		
		tblInput = " select * from ElaborazioniBilanci"
		tblInput = tblInput & " where nome = '" & Replace(Stringa, "'", "''") & "'"
		rrcd22.Open(tblInput ,cn , ADODB.CursorTypeEnum.adOpenKeyset , ADODB.LockTypeEnum.adLockPessimistic )
		
		rrcd22.MoveFirst()
		
		rrcd22.Fields("incorso").Value = False
		
		rrcd22.Update()
		
		rrcd22.Close()
		
	End Sub
	
	
	''' <summary>
	''' Compares the two global recordsets field by field, by position, and stops at the first
	''' difference. rrcd1 must have at least as many fields as rrcd0.
	''' </summary>
	Public Function ComparaCampi() as boolean
		
		ComparaCampi = False
		For i=0 To rrcd0.Fields.Count-1
			If rrcd0.Fields(i).Value<>rrcd1.Fields(i).Value Then
				ComparaCampi = True
				Exit For
			End If
		Next 
    End Function

    ''' <summary>
    ''' Returns the third column (index 2) of the first contatorepd row. When the table is empty, it
    ''' returns DatMinContab() instead.
    ''' </summary>
    Public Function Leggi_data_contatore_pd() As DateTime

        Dim VData As Date = Nothing
        Dim VData2 As Date = Nothing

        Dim r As New ADODB.Recordset
        r.Open("select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not r.EOF Then

            VData2 = r.Fields(2).Value

        Else

            VData2 = DatMinContab()

        End If
        r.Close()

        VData = VData2

        Leggi_data_contatore_pd = VData
    End Function

    ''' <summary>
    ''' Accepts only a date strictly later than the stored cutoff, and otherwise shows S_WrongDate.
    ''' When contatorepd is empty, the cutoff is today, so only future dates pass.
    ''' </summary>
    Public Function Controlla_data_contatorepd(ByRef dataTransazione As Date) As Boolean
        Dim VData2 As Date = Nothing
        Controlla_data_contatorepd = False

        Dim r As New ADODB.Recordset
        r.Open("select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not r.EOF Then
            VData2 = r.Fields(2).Value
        Else
            VData2 = Today
        End If
        r.Close()

        If dataTransazione > VData2 Then
            Controlla_data_contatorepd = True
        Else
            MsgBox(S_WrongDate, vbCritical) : Controlla_data_contatorepd = False : Exit Function
        End If

    End Function

    ''' <summary>
    ''' Both dates must be strictly later than the cutoff; a date equal to the cutoff is rejected.
    ''' An empty contatorepd falls back to DatMinContab(), not to today.
    ''' </summary>
    Public Function Controlla_data(ByRef dataTransazione As Date, ByRef DataReport As Date) As Boolean

        Controlla_data = False

        Dim VData2 As Date = Nothing

        Dim r As New ADODB.Recordset
        r.Open("select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not r.EOF Then

            VData2 = r.Fields(2).Value

        Else
            VData2 = DatMinContab()
        End If
        r.Close()

        If Not IsDate(dataTransazione) Then : MsgBox(S_WrongDate, vbCritical) : Controlla_data = False : Exit Function
        Else
            If dataTransazione > VData2 Then
            Else : MsgBox(S_WrongDate, vbCritical) : Controlla_data = False : Exit Function
            End If

            If DataReport > VData2 Then
            Else : MsgBox(S_WrongDate, vbCritical) : Controlla_data = False : Exit Function
            End If

            Controlla_data = True
        End If
    End Function
	
	''' <summary>
	''' Checks every PartitaDoppia row of transaction N_transizione at site C_Sede. Each row must
	''' pass DataDefinitivaLeggiNC, its project must exist, and both its transaction date and its
	''' DataReport must be later than the project's iddate. A non-numeric N_transizione skips the
	''' check and returns True. No rows, or any failed check, returns False.
	''' </summary>
	Public Function DataDefinitivaProgettoLeggi(Byref C_Sede as Short) As Boolean
		
		Dim DataReport As Date

        DataDefinitivaProgettoLeggi = True


        If Not IsNumeric(N_transizione) Then Exit Function

        tblInput = "Select * from PartitaDoppia where PartitaDoppia.NumeroTransazione = "
        tblInput = tblInput & N_transizione
        tblInput = tblInput & " and PartitaDoppia.idsede = "
        tblInput = tblInput & C_Sede
        Dim Rs As New ADODB.Recordset
        Rs.Open(tblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        If Rs.EOF Then
            DataDefinitivaProgettoLeggi = False
            Rs.Close()
            Exit Function
        End If


        Dim Rp As New ADODB.Recordset
        Do While Not Rs.EOF

            DataReport = Rs.Fields("dataTransazione").Value

            If Not IsDate(DataReport) Then

            Else
                If Not DataDefinitivaLeggiNC(DataReport) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Rs.Close()
                    DataDefinitivaProgettoLeggi = False
                    Exit Function
                End If

                TblInput3 = "Select * from Progetti where id = "
                TblInput3 = TblInput3 & Rs.Fields("idprogetto").Value
                Rp.Open(tblInput3, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Rp.EOF Then
                    MsgBox(S_MancaProgetto, MsgBoxStyle.Exclamation)
                    ' The global verofalso is also cleared on this failure path, alongside the
                    ' return value.
                    verofalso = False
                    Rp.Close()
                    Rs.Close()
                    DataDefinitivaProgettoLeggi = False
                    Exit Function
                End If

                DataReport = Rp.Fields("iddate").Value

                If IsNt(DataReport) Then
                Else
                    If CDate(Rs.Fields("dataTransazione").Value) <= CDate(Rp.Fields("iddate").Value) Then
                        MsgBox(Rp.Fields("id").Value & Rp.Fields("Description").Value & vbCrLf & S_WrongDate, MsgBoxStyle.Critical)
                        verofalso = False
                        Rp.Close()
                        Rs.Close()
                        DataDefinitivaProgettoLeggi = False
                        Exit Function
                    End If
                End If
            End If

            ' This Do loop runs at most once; Exit Do is used only to leave the nested checks
            ' early.
            Do
                If Not IsDate(Rp.Fields("iddate").Value) Then
                Else
                    If Not IsDate(Rs.Fields("DataReport").Value) Then
                    Else
                        If CDate(Rs.Fields("DataReport").Value) > CDate(Rp.Fields("iddate").Value) Then
                        Else
                            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                            Rp.Close()
                            Rs.Close()
                            DataDefinitivaProgettoLeggi = False
                            Exit Function
                        End If
                    End If
                    Exit Do
                End If
                Exit Do
            Loop
            Rp.Close()

            Rs.MoveNext()
        Loop
        Rs.Close()
        DataDefinitivaProgettoLeggi = True
        Exit Function


    End Function

    ''' <summary>
    ''' Returns True only when the date is later than both the iddate and the ultimadatalgg stored
    ''' in contatorepd. A cutoff that IsNt flags is not checked.
    ''' </summary>
    Public Function DataDefinitivaLeggiNC(ByRef IdDate As Date) As Boolean

        DataDefinitivaLeggiNC = False

        If Not IsDate(iddate) Then
            DataDefinitivaLeggiNC = False
        Else
            ' From here on, errors from opening or reading contatorepd are ignored and execution
            ' continues with the next statement.
            On Error Resume Next

            Dim Rb As New ADODB.Recordset
            sql = "Select * from contatorepd"
            Rb.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If IsNt(Rb.Fields("iddate").Value) Then
            Else
                If Not Rb.EOF Then
                    If iddate > Rb.Fields("iddate").Value Then
                    Else
                        Rb.Close() : Exit Function
                    End If
                Else
                End If
            End If

            If IsNt(Rb.Fields("ultimadatalgg").Value) Then
            Else
                If iddate > Rb.Fields("ultimadatalgg").Value Then
                Else
                    Rb.Close() : Exit Function
                End If
            End If
            DataDefinitivaLeggiNC = True
            Rb.Close()
        End If

    End Function
	
	
	''' <summary>
	''' Doubles single quotes for use inside SQL literals. Because the argument is ByRef, the
	''' caller's variable is changed too. Example: "l'anno" becomes "l''anno".
	''' </summary>
	Public Function Controlla_dati(Byref Stringa_dato as string) As string
		
		stringa_dato = Replace(Stringa_dato, "'", "''")
		
		Controlla_dati = stringa_dato
		
	End Function

    ''' <summary>
    ''' Returns the left offset that centres the form. Example: a 1200 monitor and an 800 form give
    ''' 200. The ByRef monitor width is overwritten. Equal widths leave the result at its default of
    ''' 0.
    ''' </summary>
    Public Function Centra_maschera(ByRef Larghezza_monitor As Double, ByRef Larghezza_maschera As Double) As Double

        If Larghezza_monitor < Larghezza_maschera Then Centra_maschera = 0 : Exit Function

        If Larghezza_monitor > Larghezza_maschera Then
            Larghezza_monitor = Larghezza_monitor - Larghezza_maschera
            Larghezza_monitor = Larghezza_monitor / 2
            Centra_maschera = Larghezza_monitor
        End If

    End Function

    ''' <summary>
    ''' Formatta_data works on a copy, so Valore is replaced only when the value is marked valid.
    ''' </summary>
    Public Sub FormatData(ByRef Valore As String, ByRef valida As Boolean)

        Dim nv As String
        nv = Valore
        Formatta_data(nv, valida)
        If valida Then Valore = nv
    End Sub
	
	''' <summary>
	''' Inserts one row into descrizione with quotes doubled, using the global Stringa and
	''' EseguiSqlComm. Because of On Error Resume Next, errors are ignored.
	''' </summary>
	Public Sub Inserisci_Descrizione(byref Descrizione as string )

        On Error Resume Next
        Stringa = "INSERT into descrizione (" & "description" & ") "
		Stringa = Stringa & "values('" & Replace(Descrizione, "'", "''") & "')"

        EseguiSqlComm(Stringa)

    End Sub
End Module
