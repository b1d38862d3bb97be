' Drives a setup form where the user names a remote SQL Server, a local server, a company (Nome)
' and a new company database, with focus moving from field to field. Pressing Enter or Tab in
' TXTServer calls ControllaS, which tests a trusted ODBC connection, writes it to text files under
' C:\coge and creates the support databases. It then seeds the IndirizziServers and
' UltimoServerAperto tables in the temp database and fills DcServer from them. Entering Nome
' retests the remote connection. Entering newDatabase proposes a name, and Enter there looks it up
' in link_programma. The handlers overwrite shared variables such as Sconnect, sql, C_server and
' Str_server, so each one sets Sconnect again before it opens a connection.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Partial Friend Class NpwLogon
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Runs when the OK button gets focus and checks the server, database and company boxes in that
	''' order. Focus goes back to the first box for which IsNt holds. On Error Resume Next lets any
	''' runtime error in these checks pass silently.
	''' </summary>
	Private Sub CmdOK_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Enter
		On Error Resume Next

		DcServer.Text = Str_server

		If IsNt(TXTServer.Text) Then
			TXTServer.Focus()
			Exit Sub
		End If

		If IsNt(newDatabase.Text) Then
			newDatabase.Focus()
			Exit Sub
		End If


		If IsNt(Nome.Text) Then
			Nome.Focus()
			Exit Sub
		End If

		' With no wildcard, Like "CogeDati" only matches that exact name, while "*archivio*"
		' matches any name containing archivio. For example, "CogeDatiRossi" passes, but
		' "CogeDati" and "Xarchivio2" are cleared and refused.
		If newDatabase.Text Like "CogeDati" Or newDatabase.Text Like "*archivio*" Then
			MsgBox("Wrong database name !!!!!")
			newDatabase.Text = ""
			newDatabase.Focus()
			Exit Sub
		End If

		Me.Cursor = System.Windows.Forms.Cursors.AppStarting

		Me.Cursor = System.Windows.Forms.Cursors.Default


	End Sub
	''' <summary>
	''' Each time the box gets focus it overwrites its text with "CogeDati" plus the company name,
	''' with spaces removed. Nome "Alfa Beta" gives "CogeDatiAlfaBeta". The whole text is then
	''' selected, so typing replaces the proposal.
	''' </summary>
	Private Sub newDatabase_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles newDatabase.Enter

		If IsNt(Nome.Text) Then
			Nome.Focus()
			Exit Sub
		End If

		newDatabase.Text = "CogeDati" & Nome.Text

		newDatabase.Text = Replace(newDatabase.Text, " ", "")
		With newDatabase
			.Select(0, Len(.Text))
		End With

	End Sub
	Private Sub newDatabase_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles newDatabase.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter (13) and Tab (9) start the lookup. Other keys fall through unchanged.
		If KeyAscii = 13 Or KeyAscii = 9 Then


			Dim rs As New Recordset

			If Not IsNt(newDatabase.Text) Then
				newDatabase.Text = Controlla_Likestringa(newDatabase.Text)
				' Percent signs and spaces are stripped, and the lookup below matches the typed
				' name as a whole.
				newDatabase.Text = Replace(newDatabase.Text, "%", "")
				newDatabase.Text = Replace(newDatabase.Text, " ", "")
			End If


			Sconnect = ConnTempServerRemoto


			' From here on errors are skipped, so a failed open or query still reaches the lines
			' that enable and focus cmdOK.
			On Error Resume Next

			cn_Aziende.Open(Sconnect & "database=cogedatiazienda")


				sql = "Select * from link_programma "
				sql = sql & " where  "
				' Single quotes are doubled so that a name such as O'Neil reaches SQL as the
				' literal 'O''Neil'.
				sql = sql & " DBname = '" & Replace(newDatabase.Text, "'", "''") & "'"

				rs.Open(sql, cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				' With no matching row, the typed company and database names are kept as they are.
				If rs.EOF Then

				Else
					rs.MoveFirst()

					' On a match, the stored company name and DBname replace what was typed, so an
					' already registered database is reused under its recorded company.
					If Not IsNt(rs.Fields("DBname").Value) Then
						Nome.Text = rs.Fields("NomeAzienda").Value
						newDatabase.Text = rs.Fields("DBname").Value

					End If
				End If
				rs.Close()
				cn_Aziende.Close()
				cmdOK.Enabled = True
				cmdOK.Focus()

		End If
		' KeyAscii is not changed in this handler, so every key, Enter and Tab included, passes
		' through unchanged and Handled is never set.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If


	End Sub
	''' <summary>
	''' Repeats the normalisation done on Enter, so the name is also cleaned when focus leaves by
	''' mouse.
	''' </summary>
	Private Sub newDatabase_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles newDatabase.Leave

		If Not IsNt(newDatabase.Text) Then
			newDatabase.Text = Controlla_Likestringa(newDatabase.Text)
			newDatabase.Text = Replace(newDatabase.Text, "%", "")
			newDatabase.Text = Replace(newDatabase.Text, " ", "")
		End If

	End Sub
	Private Sub Nome_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nome.Enter
		' The flag starts True and is cleared only after the remote connection opens and closes,
		' so any failure or early exit leaves it True.
		ErroreConnsessione = True
		' With no remote server name, the server boxes are unlocked and focus is sent back there
		' before a company can be entered.
		If IsNt(TXTServer.Text) Then
			TXTServer.Enabled = True
			TXTServer.ReadOnly = False
			TXTServerLocale.Enabled = True
			TXTServerLocale.ReadOnly = False
			TXTServer.BackColor = System.Drawing.SystemColors.Window
			TXTServer.BackColor = System.Drawing.SystemColors.Window
			TXTServer.Focus()

			Exit Sub

		Else

			Sconnect = ConnTempServerRemoto



			' A failed open jumps to Home, which returns focus to TXTServer.
			On Error GoTo Home
			cn.Open(Sconnect)
			cn.Close()
			ErroreConnsessione = False
			' C_server 1 maps to the shared-network label; any other value maps to the
			' local-server label. Both DcServer handlers below use the same mapping.
			If C_server = 1 Then
				Str_server = "Server Condiviso in Rete"
				DcServer.Text = "Server Condiviso in Rete"
			Else
				Str_server = "Server Locale"
				DcServer.Text = "Server Locale"

			End If

			DcServer.Text = Str_server
			DcServer.Refresh()


			With Nome
				.Select(0, Len(.Text))
			End With
			Exit Sub
Home:
			TXTServer.Focus()
		End If
	End Sub
	Private Sub Nome_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Moving focus to newDatabase fires newDatabase_Enter, which replaces its text with the
		' proposed name.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			newDatabase.Focus()
		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DcServer_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcServer.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' A missing C_server defaults to 1, the shared-network entry, before the key is examined.
		If IsNt(C_server) Then C_server = 1
		If KeyAscii = 13 Or KeyAscii = 9 Then

			If C_server = 1 Then
				Str_server = "Server Condiviso in Rete"
				DcServer.Text = "Server Condiviso in Rete"
			Else
				Str_server = "Server Locale"
				DcServer.Text = "Server Locale"

			End If

			DcServer.Text = Str_server
			DcServer.Refresh()


			' Nome is enabled before it takes focus. Focusing it fires Nome_Enter and its
			' connection test.
			Nome.Enabled = True
			Nome.Focus()
		End If
	End Sub
	''' <summary>
	''' When C_server is set and Leggi_ServerLocal returns something, the IndirizziServers row for
	''' that id fills TXTServer with its NomeServer. The Indirizzo written into DcServer is then
	''' overwritten by the fixed label, so only TXTServer keeps the looked-up value. With no
	''' C_server, it defaults to 1.
	''' </summary>
	Private Sub DcServer_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcServer.Leave


		If Not IsNt(C_server) Then
			Dim rs As New Recordset
			On Error Resume Next
			Stringa = Leggi_ServerLocal()


			If Not IsNt(Stringa) Then
				Sconnect = ConnServerLocale

				DcServer.Text = Str_server
				DcServer.Refresh()

				If Not IsNt(C_server) Then
					' C_server is concatenated into the query as a bare number, for example "where
					' id = 1".
					sql = "Select Id, Indirizzo, NomeServer from IndirizziServers " & " where id = " & C_server
					Apri_SCTemp()

					With rrcd1
						.Open(sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						DcServer.Text = .Fields("Indirizzo").Value
						TXTServer.Text = .Fields("NomeServer").Value
						.Close()
					End With
					cn_temp.Close()
				End If

				If C_server = 1 Then
					Str_server = "Server Condiviso in Rete"
					DcServer.Text = "Server Condiviso in Rete"
				Else
					Str_server = "Server Locale"
					DcServer.Text = "Server Locale"

				End If

				DcServer.Text = Str_server
				DcServer.Refresh()
				Nome.Enabled = True

				Nome.Focus()

			End If

		Else
			C_server = 1
			DcServer.Text = "Server Condiviso in Rete"
			Str_server = DcServer.Text

			DcServer.Refresh()
		End If
		' Both branches end by showing Str_server, so DcServer always displays the label and not
		' the raw address.
		DcServer.Text = Str_server
		DcServer.Refresh()

	End Sub
	''' <summary>
	''' Makes sure C_server has a value, then looks up that server's row only when ConnServerLocale
	''' is set. It then shows the label for C_server and selects it for overtyping.
	''' </summary>
	Private Sub DcServer_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcServer.Enter

		If IsNt(C_server) Then
			DcServer.Text = "Server Condiviso in Rete"
			C_server = 1
		End If
		If Not IsNt(C_server) Then
			If Not IsNt(ConnServerLocale) Then
				On Error Resume Next
				sql = "Select Id, Indirizzo, NomeServer from IndirizziServers " & " where id = " & C_server
				Apri_SCTemp()

				With rrcd1
					.Open(sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					DcServer.Text = .Fields("Indirizzo").Value
					TXTServer.Text = .Fields("NomeServer").Value
					.Close()
				End With
				cn_temp.Close()

			End If
		End If
		If C_server = 1 Then
			Str_server = "Server Condiviso in Rete"

			DcServer.Text = "Server Condiviso in Rete"
		Else
			Str_server = "Server Locale"
			DcServer.Text = "Server Locale"
		End If
		With DcServer
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Lists the user databases from master.dbo.sysdatabases into two grids with the same query,
	''' DataGrid1 through cs and DataGrid2 through cs_Temp. Afterwards it restores the saved scroll
	''' position and selected row.
	''' </summary>
	Private Sub Ridimensiona()
		Dim sqlString As String
		sqlString = "SELECT name,filename,crdate FROM master.dbo.sysdatabases "


		sqlString = sqlString & " where"
		' Patterns without % are exact names. '%aziend%' excludes any name containing aziend,
		' '%temp' and '%loco' exclude names ending in those words, and 'north%' excludes names
		' starting with north.
		sqlString = sqlString & " not name like 'master'"
		sqlString = sqlString & " and not name like '%aziend%'"
		sqlString = sqlString & " and not name like '%temp'"
		sqlString = sqlString & " and not name like '%loco'"
		sqlString = sqlString & " and not name like 'model'"
		sqlString = sqlString & " and not name like 'msdb'"
		sqlString = sqlString & " and not name like 'pubs'"
		sqlString = sqlString & " and not name like 'tempdb'"
		sqlString = sqlString & " and not name like 'north%'"

		sqlString = sqlString & " order by dbid asc"

		Apri_Cs()

		Dim dtS As New DataTable, bs As BindingSource

		CommandS = cs.CreateCommand()
		CommandS.CommandText = sqlString
		StringaExportDataGridS = CommandS.CommandText

		dtS.Clear()
		dtS.Load(CommandS.ExecuteReader)
		CommandS.Dispose()
		DataGrid1.InitializeLifetimeService()
		bs = New BindingSource(dtS, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = bs
		DataGrid1.RowTemplate.Height = 19

		cs_Temp.Close()

		DataGrid1.ReadOnly = True


		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).ReadOnly = True
		Next i
		' Widths follow the select order: name, filename, crdate.
		DataGrid1.Columns(0).Width = 150
		DataGrid1.Columns(1).Width = 320
		DataGrid1.Columns(2).Width = 100

		' Row positions may be out of range for a shorter list. Errors are skipped so that
		' restoring PosStartS and PosDgvS cannot stop the form.
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		If Not IsNt(PosDgvS) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStartS
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgvS).Selected = True
		End If


		Apri_Cs()

		Dim dtC As New DataTable, bsC As BindingSource

		CommandC = cs_Temp.CreateCommand()
		CommandC.CommandText = sqlString
		StringaExportDataGridS = CommandC.CommandText

		dtC.Clear()
		dtC.Load(CommandC.ExecuteReader)
		CommandC.Dispose()
		DataGrid2.InitializeLifetimeService()
		bsC = New BindingSource(dtC, Nothing)
		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = bsC
		DataGrid2.RowTemplate.Height = 19

		cs_Temp.Close()

		DataGrid2.ReadOnly = True

		For i = 0 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).ReadOnly = True
		Next i
		DataGrid2.Columns(0).Width = 150
		DataGrid2.Columns(1).Width = 320
		DataGrid2.Columns(2).Width = 100

		On Error Resume Next
		DataGrid2.Rows(0).Selected = False
		If Not IsNt(PosDgvS) Then
			DataGrid2.FirstDisplayedScrollingRowIndex = PosStartS
			DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid2.Rows(0).Selected = False
			DataGrid2.Rows(PosDgvS).Selected = True
		End If
	End Sub
	''' <summary>
	''' Does nothing unless the database, server and company boxes all have values. It creates or
	''' updates the Prireno_Temp DSN for CogeDatiTemp on the local server, and adds Prireno_server
	''' only when Nome_Db is set.
	''' </summary>
	Private Sub CaricaDsn()

		Dim NomeDSN As String
		Dim esito As Boolean
		Dim etemp As Boolean


		If IsNt(newDatabase.Text) Or IsNt(TXTServer.Text) Or IsNt(Nome.Text) Then
			Exit Sub
		End If


		On Error Resume Next
		On Error Resume Next
		NomeDSN = "Prireno_Temp"

		esito = CreateDSN(NomeDSN, Nome_ServerLocal, "CogeDatiTemp")
		etemp = UpdateDSN(NomeDSN, Nome_ServerLocal, "CogeDatiTemp")

		If Not IsNt(Nome_Db) Then

			On Error Resume Next
			NomeDSN = "Prireno_server"
			esito = CreateDSN(NomeDSN, Nome_Server, Nome_Db)
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Call Close_rrcd()
	End Sub

	Private Sub TXTServer_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXTServer.Enter

		' Once ConnServer holds a connection, the remote server box is skipped and focus moves to
		' DcServer.
		If Not IsNt(ConnServer) Then
			DcServer.Focus()
			Exit Sub
		End If
		With TXTServer
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub TXTServerLocale_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXTServerLocale.Enter

		With TXTServerLocale
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Builds an ODBC string with Windows authentication. For driver "SQL Server" and server
	''' "SRV01" it gives "Driver=SQL Server;Server=SRV01;UID=;PWD=;Trusted_Connection=yes;". The
	''' function returns True once that connection opens and closes.
	''' </summary>
	Private Function ControllaS() As Boolean
		ControllaS = False
		If IsNt(TXTServer.Text) Then
			MsgBox("Inserire il nome del Server")
			TXTServer.Focus()
			Exit Function

		End If
		Sconnect = ""
		Sconnect = Sconnect & "Driver=" & Cbo_Drivers.Text & ";"
		Sconnect = Sconnect & "Server=" & TXTServer.Text & ";"
		Sconnect = Sconnect & "UID=" & ";"
		Sconnect = Sconnect & "PWD=" & ";"
		Dim Trusted_Connection As String = "Trusted_Connection=yes;"
		Sconnect = Sconnect & Trusted_Connection

		On Error GoTo Home

		cn.Open(Sconnect)
		cn.Close()

		' True is set before the file writes and database creation, so a failure in those steps
		' shows the message but still returns True.
		ControllaS = True

		Percorso = "C:\coge\IndirizzoServer.txt"
		SStringa = Sconnect
		ScritturaTesto(Percorso, SStringa)

		Percorso = "C:\coge\Leggi_Server.txt"
		SStringa = Sconnect
		ScritturaTesto(Percorso, SStringa)

		Percorso = "C:\coge\NomeServer.txt"
		ScritturaTesto(Percorso, (TXTServer.Text))

		' Stringa is refreshed from the file just written before the databases are created on that
		' server.
		Stringa = Leggi_Server()

		Call CreaDBAzienda()

		Call CreaDBTempServer()

		Exit Function


Home:
		MsgBox("Server" & vbCrLf & vbCrLf & vbCrLf & Err.Description)

	End Function
	''' <summary>
	''' Same test as ControllaS for the local server. It saves only the connection and server-name
	''' files and creates no databases.
	''' </summary>
	Private Function ControllaST() As Boolean
		ControllaST = False
		If IsNt(TXTServerLocale.Text) Then
			MsgBox("Inserire il nome del Server")
			TXTServerLocale.Focus()
			Exit Function

		End If
		Sconnect = ""
		Sconnect = Sconnect & "Driver=" & Cbo_Drivers.Text & ";"
		Sconnect = Sconnect & "Server=" & TXTServerLocale.Text & ";"
		Sconnect = Sconnect & "UID=" & ";"
		Sconnect = Sconnect & "PWD=" & ";"
		Dim Trusted_Connection As String = "Trusted_Connection=yes;"
		Sconnect = Sconnect & Trusted_Connection

		On Error GoTo Home

		cn.Open(Sconnect)
		cn.Close()

		ControllaST = True

		Percorso = "C:\coge\IndirizzoServerLocal.txt"
		SStringa = Sconnect
		ScritturaTesto(Percorso, SStringa)
		Percorso = "C:\coge\NomeServerLocal.txt"
		ScritturaTesto(Percorso, TXTServerLocale.Text)

		Stringa = Leggi_ServerLocal()

		Exit Function


Home:
		MsgBox("Server Locale" & vbCrLf & vbCrLf & vbCrLf & Err.Description)
	End Function


	Private Sub TXTServer_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TXTServer.KeyPress

		' Keys.Enter and Keys.Tab equal the character codes 13 and 9, so this matches the same
		' keys as the other handlers.
		If Asc(e.KeyChar) = Keys.Enter Or Asc(e.KeyChar) = Keys.Tab Then
			If IsNt(C_server) Then
				DcServer.Text = "Server Condiviso in Rete"
				C_server = 1
			End If
			If ControllaS() = True Then
				Stringa = Leggi_Server()
				Sconnect = ConnTempServerRemoto
				On Error GoTo Home

				cn.Open(Sconnect)
				cn.Close()

				Call CreaDBAzienda()
				Call CreaDBTemp()
				If Not IsNt(ConnServerLocale) Then
					Apri_SCTemp()
					On Error GoTo Home1

					' The table is created only if sys.objects has no user table by that name, so
					' running setup again does not fail.
					sql = "IF  not EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[IndirizziServers]') AND type in (N'U'))"
					sql = sql & " create table IndirizziServers  ("

					sql = sql & " Id int not null ,"
					sql = sql & " Indirizzo nvarchar(50) not null,"
					sql = sql & " NomeServer nvarchar(500) not null,"
					sql = sql & " LeggiServer nvarchar(500) not null,"
					sql = sql & " NomeServerLocal nvarchar(500) not null,"
					sql = sql & " LeggiServerLocal nvarchar(500) not null"
					sql = sql & ")"
					cn_temp.Execute(sql)

					With rrcd1
						' Row 1 is inserted when missing and overwritten otherwise, so it always
						' describes the server just tested.
						.Open("Select * FROM indirizziservers where ID = 1", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF Then .AddNew()
						.Fields("id").Value = 1
						.Fields("Indirizzo").Value = "Server Condiviso in Rete"
						.Fields("nomeserver").Value = TXTServer.Text
						.Fields("LeggiServer").Value = ConnServer

						If Not IsNt(TXTServerLocale.Text) Then
							.Fields("nomeserverlocal").Value = TXTServerLocale.Text
						Else
							.Fields("nomeserverlocal").Value = ""
						End If
						If Not IsNt(ConnServerLocale) Then
							.Fields("LeggiServerLocal").Value = ConnServerLocale
						Else
							.Fields("LeggiServerLocal").Value = ""

						End If
						.Update()
						.Close()


						' UltimoServerAperto row 1 is written only when missing. An existing
						' last-access record is left unchanged.
						.Open("select * from UltimoServerAperto where ID = 1", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF Then
							.AddNew()
							.Fields("id").Value = 1
							.Fields("Indirizzo").Value = "Ultimo accesso al Server"
							.Fields("nomeserver").Value = TXTServer.Text
							.Fields("NomeDb").Value = NomeDataBase
							.Update()
						End If


						.Close()
					End With

					cn_temp.Close()

					' Reloads the DcServer list after row 1 is written, so the new entry can be
					' chosen.
					CaricaCBT(DcServer, "Select Id, Indirizzo from IndirizziServers order by ID", "Indirizzo", "ID", "cogedatiTemp")


					If Not IsNt(C_server) Then
						sql = "Select Id, Indirizzo, NomeServer from IndirizziServers " & " where id = " & C_server
						Apri_SCTemp()

						With rrcd1
							.Open(sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
							DcServer.Text = .Fields("Indirizzo").Value
							TXTServer.Text = .Fields("NomeServer").Value
							.Close()
						End With
						cn_temp.Close()
					End If
				End If

				TXTServerLocale.Focus()
			Else
				' A failed test clears the name so the user must type it again.
				TXTServer.Text = ""
				Exit Sub
			End If
			Exit Sub
' Both labels show the error, and Resume Next continues at the statement after the failure, so the
' remaining setup steps still run.
Home:
Home1:
			MsgBox(Err.Description)
			Resume Next
		End If
	End Sub

End Class
