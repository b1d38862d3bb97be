''' <summary>
''' Re-points the linked tables of the local Access database at Percorso_db to an ODBC DSN named
''' Npw_server, using the database name and the UID/PWD values that ApriDbSede supplies. Each
''' routine opens the file through ADO, walks its ADOX catalog and, for each LINK or PASS-THROUGH
''' table, rewrites the connect string kept at Properties(5), except for tables whose name is on a
''' fixed list and links that already point at npw_temp. RefreshLinks runs an ACE pass, then
''' RefreshLinksPersonalizzate, then a Jet pass through RefreshLinksJet, which runs
''' RefreshLinksPersonalizzate a second time. ApriDbSede.Stringa is shared scratch state and is left
''' holding the last connect string handled. FormRefreshLinks is shown while a pass runs, and its
''' Label2 shows the table being processed.
''' </summary>
Module CollegaTabelleLinked


	''' <summary>
	''' Single ACE pass with no Label2 progress display and no follow-up calls, so the personalised
	''' database and the Jet pass are left untouched.
	''' </summary>
	Public Sub RefreshLinksNew()
		' Each guard returns before any form is shown or connection opened, so a missing database
		' name or path is a silent no-op.
		If IsNothing.IsNt(ApriDbSede.Nome_Db) Then
			Exit Sub
		End If
		If IsNothing.IsNt(Percorso_db) Then
			Exit Sub
		End If

		If IsNothing.IsNt(Percorso_db) Then
			Exit Sub
		End If

		' Dir returns an empty string when no file exists at the path, so a missing file also
		' exits without a message.
		If Dir(Percorso_db) = "" Then
			Exit Sub
		End If
		FormRefreshLinks.Show()
		FormRefreshLinks.Refresh()
		' Credentials are read once per pass, and every relinked table gets the same suffix, for
		' example ";UID=u;PWD=p".
		Dim AppoggioUId As String = ApriDbSede.Leggi_UID()
		Dim AppoggioPWD As String = ApriDbSede.Leggi_PWD()
		Dim AppoggioLink As String = ";UID=" & AppoggioUId & ";PWD=" & AppoggioPWD
		Dim AppoggioDb As String
		Dim cat As ADOX.Catalog
		Dim tbl As ADOX.Table
		Dim cnn As ADODB.Connection

		'Instantiate a new catalog
		cat = New ADOX.Catalog
		AppoggioDb = Percorso_db

		cnn = New ADODB.Connection
		' No error handler is active yet, so a failure to open the file goes straight back to the
		' caller and the form stays open.
		cnn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Percorso_db
		cnn.Open()

		' Any error while attaching the connection to the catalog is ignored, and the Tables count
		' check below decides whether to go on.
		On Error Resume Next
		cat.ActiveConnection = cnn
		ApriDbSede.Stringa = "Npw_server"

		' From here to the end of the routine, errors go to ERri, which reports them and carries
		' on with the next statement.
		On Error GoTo ERri
		' When the table count reads as missing, the loop is skipped and only cleanup runs.
		If IsNothing.IsNt(cat.Tables.Count) Then
			GoTo Chiudi
		End If
		cat.Tables.Refresh
		For Each tbl In cat.Tables
			With tbl
				' Only linked and pass-through tables carry an external connect string; local
				' tables and queries are passed over.
				If .Type = "LINK" Or tbl.Type = "PASS-THROUGH" Then
					' The first matching branch wins, and the empty and GoTo branches have the
					' same effect: control reaches Avanti, so these tables keep their current
					' connection.
					If LCase(.Name) = "dbo_fattura" Then

					ElseIf LCase(.Name) = "dbo_TotaliIva" Then

					ElseIf LCase(.Name) = "dbo_stampabolla" Then
					ElseIf LCase(.Name) = "dbo_chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_TotaliIva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeofferta" Then
						GoTo Avanti

					Else
						' Properties(5) is read and written as the link's connect string, and the
						' old value is used only for the npw_temp test.
						ApriDbSede.Stringa = .Properties(5).Value
						' Like with the asterisks matches npw_temp anywhere in the lowercased
						' string, so links to that source are kept as they are.
						If LCase(ApriDbSede.Stringa) Like "*npw_temp*" Then
							GoTo Avanti
						End If

						' With Nome_Db "Magazzino" the result ends in
						' "DATABASE=Magazzino;UID=u;PWD=p", after the fixed DSN, description,
						' trusted connection and APP parts.
						ApriDbSede.Stringa = "ODBC;DSN=Npw_server;Description= Database Npw;Trusted_Connection=Yes;APP=Microsoft Office;DATABASE=" & ApriDbSede.Nome_Db & AppoggioLink

						' Writing the property relinks the table; the read-back leaves Stringa
						' holding the value the provider stored, not the text that was sent.
						.Properties(5).Value = ApriDbSede.Stringa
						ApriDbSede.Stringa = .Properties(5).Value
					End If

Avanti:
					' Skipped and relinked tables both meet here, so each linked table has its
					' property list reloaded before the loop moves on.
					.Properties.Refresh()
				End If


			End With
		Next
Chiudi:

		cat = Nothing

		' The connection is closed before the form, so the form stays visible until the file is
		' released.
		cnn.Close()

		FormRefreshLinks.Close()
		Exit Sub

ERri:
		' Errors are shown to the user and the statement after the failing one runs. One bad table
		' does not stop the loop.
		MsgBox(Err.Description)
		Resume Next
	End Sub
	''' <summary>
	''' Full refresh: an ACE pass with Label2 progress display, then the personalised database, then
	''' a Jet pass over the same file.
	''' </summary>
	Public Sub RefreshLinks()

		If IsNothing.IsNt(ApriDbSede.Nome_Db) Then
			Exit Sub
		End If
		If IsNothing.IsNt(Percorso_db) Then
			Exit Sub
		End If

		If Dir(Percorso_db) = "" Then
			Exit Sub
		End If
		' This handler covers only showing the form and creating the catalog, because Resume Next
		' below replaces it for the rest of the routine.
		On Error GoTo ERri
		FormRefreshLinks.Show()
		FormRefreshLinks.Refresh()
		Dim cat As ADOX.Catalog
		Dim tbl As ADOX.Table
		Dim cnn As ADODB.Connection
		Dim AppoggioDb As String
		Dim AppoggioUId As String
		Dim AppoggioPWD As String

		'Instantiate a new catalog
		cat = New ADOX.Catalog
		AppoggioDb = Percorso_db

		' From here, errors in opening, reading or writing links are skipped without a message, so
		' one failing table does not stop the others.
		On Error Resume Next
		cnn = New ADODB.Connection
		' Persist Security Info=True keeps the connection's security details readable after the
		' open.
		cnn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Percorso_db & ";Persist Security Info=True"
		cnn.Open()


		cat.ActiveConnection = cnn
		ApriDbSede.Stringa = "Npw_server"
		' An unreadable or missing table count jumps straight to closing the connection and
		' running the later passes.
		If IsNothing.IsNt(cat.Tables.Count) Then
			GoTo Chiudi
		End If
		cat.Tables.Refresh

		AppoggioUId = ApriDbSede.Leggi_UID()
		AppoggioPWD = ApriDbSede.Leggi_PWD()
		Dim AppoggioLink As String

		AppoggioLink = ";UID=" & AppoggioUId & ";PWD=" & AppoggioPWD
		For Each tbl In cat.Tables
			With tbl


				' Compared with RefreshLinksNew, the exclusion list below also covers the same
				' table names without the dbo_ prefix, so, for example, both dbo_bolla and bolla
				' are left alone.
				If .Type = "LINK" Or tbl.Type = "PASS-THROUGH" Then
					If LCase(.Name) = "dbo_fattura" Then

					ElseIf LCase(.Name) = "dbo_TotaliIva" Then

					ElseIf LCase(.Name) = "dbo_stampabolla" Then
					ElseIf LCase(.Name) = "dbo_chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_TotaliIva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeofferta" Then
						GoTo Avanti

					ElseIf LCase(.Name) = "fattura" Then

					ElseIf LCase(.Name) = "TotaliIva" Then

					ElseIf LCase(.Name) = "stampabolla" Then
					ElseIf LCase(.Name) = "chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "TotaliIva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedeofferta" Then
						GoTo Avanti

					Else

						' The same npw_temp test and connect string as RefreshLinksNew apply to
						' tables not on the list.
						ApriDbSede.Stringa = .Properties(5).Value
						If LCase(ApriDbSede.Stringa) Like "*npw_temp*" Then
							GoTo Avanti
						End If

						ApriDbSede.Stringa = "ODBC;DSN=Npw_server;Description= Database Npw;Trusted_Connection=Yes;APP=Microsoft Office;DATABASE=" & ApriDbSede.Nome_Db & AppoggioLink


						.Properties(5).Value = ApriDbSede.Stringa

						ApriDbSede.Stringa = .Properties(5).Value

					End If

Avanti:
					.Properties.Refresh()
					On Error Resume Next
					' Label2 shows the table name in upper case with the prefix removed, for
					' example "dbo_Clienti" becomes "CLIENTI"; Replace matches "dbo_"
					' case-sensitively here.
					FormRefreshLinks.Label2.Text = UCase(Replace(.Name, "dbo_", ""))
					FormRefreshLinks.Label2.Refresh()
				End If


			End With
		Next
Chiudi:


		cnn.Close()

		' RefreshLinksPersonalizzate closes FormRefreshLinks itself, so the Close here acts on a
		' form that has already been closed.
		RefreshLinksPersonalizzate()
		FormRefreshLinks.Close()
		' RefreshLinksJet shows the form again and repeats the walk through the Jet 4.0 provider,
		' then runs RefreshLinksPersonalizzate a second time.
		RefreshLinksJet()
		Exit Sub

ERri:
		MsgBox(Err.Description)
		Resume Next

	End Sub
	''' <summary>
	''' Same walk and exclusion list as RefreshLinks, opened with the Jet 4.0 provider and writing a
	''' shorter connect string.
	''' </summary>
	Public Sub RefreshLinksJet()


		If IsNothing.IsNt(ApriDbSede.Nome_Db) Then
			Exit Sub
		End If

		If IsNothing.IsNt(Percorso_db) Then
			Exit Sub
		End If

		If Dir(Percorso_db) = "" Then
			Exit Sub
		End If
		On Error GoTo ERri
		FormRefreshLinks.Show()
		FormRefreshLinks.Refresh()
		Dim cat As ADOX.Catalog
		Dim tbl As ADOX.Table
		Dim cnn As ADODB.Connection
		Dim AppoggioDb As String

		'Instantiate a new catalog
		cat = New ADOX.Catalog
		AppoggioDb = Percorso_db

		On Error Resume Next
		cnn = New ADODB.Connection
		' Only the provider differs from the ACE pass; the file and the Persist Security Info
		' setting are the same.
		cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Percorso_db & ";Persist Security Info=True"
		cnn.Open()


		cat.ActiveConnection = cnn
		ApriDbSede.Stringa = "Npw_server"
		If IsNothing.IsNt(cat.Tables.Count) Then
			GoTo Chiudi
		End If
		cat.Tables.Refresh

		Dim AppoggioUId, AppoggioPWD As String
		AppoggioUId = ApriDbSede.Leggi_UID()
		AppoggioPWD = ApriDbSede.Leggi_PWD()

		For Each tbl In cat.Tables
			With tbl


				If .Type = "LINK" Or tbl.Type = "PASS-THROUGH" Then
					If LCase(.Name) = "dbo_fattura" Then

					ElseIf LCase(.Name) = "dbo_TotaliIva" Then

					ElseIf LCase(.Name) = "dbo_stampabolla" Then
					ElseIf LCase(.Name) = "dbo_chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_TotaliIva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "dbo_piedeofferta" Then
						GoTo Avanti

					ElseIf LCase(.Name) = "fattura" Then

					ElseIf LCase(.Name) = "TotaliIva" Then

					ElseIf LCase(.Name) = "stampabolla" Then
					ElseIf LCase(.Name) = "chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "TotaliIva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "chiusura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "utile" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "fattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "ordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedeordine" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "bolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedebolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "totaliiva" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "scadenzefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedefattura" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "stampabolla" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "offerta" Then
						GoTo Avanti
					ElseIf LCase(.Name) = "piedeofferta" Then
						GoTo Avanti

					Else
						ApriDbSede.Stringa = .Properties(5).Value
						If LCase(ApriDbSede.Stringa) Like "*npw_temp*" Then
							GoTo Avanti
						End If

						' The string holds only DATABASE, UID, PWD and DSN, in that order, for
						' example "ODBC;DATABASE=Magazzino;UID=u;PWD=p;DSN=Npw_server", with no
						' description or trusted-connection parts.
						.Properties(5).Value = "ODBC;DATABASE=" & ApriDbSede.Nome_Db & ";UID=" & AppoggioUId & ";PWD=" & AppoggioPWD & ";DSN=Npw_server"
						ApriDbSede.Stringa = .Properties(5).Value

					End If

Avanti:
					.Properties.Refresh()
					On Error Resume Next
					FormRefreshLinks.Label2.Text = UCase(Replace(.Name, "dbo_", ""))
					FormRefreshLinks.Label2.Refresh()
				End If


			End With
		Next
Chiudi:
		cnn.Close()

		' The personalised database is relinked again here, after the Jet pass on the main file.
		RefreshLinksPersonalizzate()
		FormRefreshLinks.Close()

		Exit Sub

ERri:
		MsgBox(Err.Description)
		Resume Next
	End Sub
	''' <summary>
	''' Relinks every linked table in Npw_personalizzate.mdb inside NomeFolderTemp, with no name
	''' exclusions; only links to npw_temp are kept.
	''' </summary>
	Public Sub RefreshLinksPersonalizzate()
		Dim cat As ADOX.Catalog
		Dim tbl As ADOX.Table
		Dim cnn As ADODB.Connection
		'Instantiate a new catalog
		cat = New ADOX.Catalog
		Dim Mdb As String

		Mdb = NomeFolderTemp & "\Npw_personalizzate.mdb"

		' The extra database is optional, so when the file is absent the routine returns before
		' touching the form.
		If Dir(Mdb) = "" Then
			Exit Sub
		End If
		cnn = New ADODB.Connection

		cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & NomeFolderTemp & "\Npw_personalizzate.mdb"
		' No handler is active yet, so an open failure reaches the caller.
		cnn.Open()

		On Error Resume Next
		cat.ActiveConnection = cnn
		ApriDbSede.Stringa = "Npw_server"
		' ERri here shows no message and only resumes, so errors in this routine are never
		' reported.
		On Error GoTo ERri
		If IsNothing.IsNt(cat.Tables.Count) Then
			GoTo Chiudi
		End If
		cat.Tables.Refresh

		For Each tbl In cat.Tables
			With tbl
				If .Type = "LINK" Or tbl.Type = "PASS-THROUGH" Then

					ApriDbSede.Stringa = .Properties(5).Value
					' The empty branch leaves npw_temp links unchanged; every other linked table
					' is relinked.
					If LCase(ApriDbSede.Stringa) Like "*npw_temp*" Then

					Else

						' UID and PWD are read again for each table, not once per pass as in the
						' other routines.
						ApriDbSede.Stringa = "ODBC;DSN=Npw_server;Description= Database Npw;Trusted_Connection=Yes;APP=Microsoft Office;DATABASE=" & ApriDbSede.Nome_Db & ";UID=" & ApriDbSede.Leggi_UID() & ";PWD=" & ApriDbSede.Leggi_PWD()

						.Properties(5).Value = ApriDbSede.Stringa
						ApriDbSede.Stringa = .Properties(5).Value
					End If

					.Properties.Refresh()
					' Once set, Resume Next stays in force for the rest of the loop, so later
					' errors skip the failing statement without reaching ERri.
					On Error Resume Next
					FormRefreshLinks.Label2.Text = UCase(Replace(.Name, "dbo_", ""))
					FormRefreshLinks.Label2.Refresh()
				End If


			End With
		Next
Chiudi:

		' Both objects are released after the loop so that the mdb is no longer held open, and the
		' shared progress form is then closed.
		cat = Nothing
		cnn.Close()
		cnn = Nothing

		FormRefreshLinks.Close()
		Exit Sub

ERri:
		Resume Next
	End Sub

End Module
