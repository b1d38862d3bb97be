' A startup form where the user picks a company from a combo box loaded from link_programma.
' Choosing an entry, or pressing Enter or Tab on one, stores its ID in Id_Azienda. The confirm
' button then opens that site, registers the ODBC user DSNs Npw_Temp and, when Nome_Db has a
' value, Npw_server, and closes the form. On close, the chosen company is saved as this PC's last
' choice in link_programmaTerminale, and then About is shown.
Imports System.Runtime.InteropServices

Partial Friend Class Avvio_Azienda
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Request codes for the fRequest argument of SQLConfigDataSourceW. Only the add and configure
	''' codes for user DSNs are used in this form.
	''' </summary>
	Private Enum RequestFlags As UShort

		ODBC_ADD_DSN = 1

		ODBC_CONFIG_DSN = 2

		ODBC_REMOVE_DSN = 3

		ODBC_ADD_SYS_DSN = 4

		ODBC_CONFIG_SYS_DSN = 5

		ODBC_REMOVE_SYS_DSN = 6

		ODBC_REMOVE_DEFAULT_DSN = 7

	End Enum
	Private S_C_sql As String = "Data Source=(Local);Initial Catalog=CoGeDatiAzienda;Integrated Security=True"
	Private ds As DataSet = New DataSet
	''' <summary>
	''' The Unicode entry point of the ODBC installer API. The attribute string is a list of
	''' key=value pairs, each ending in a NUL character.
	''' </summary>
	<DllImport("ODBCCP32.dll", EntryPoint:="SQLConfigDataSourceW", CharSet:=CharSet.Unicode, SetLastError:=True)>
	Private Shared Function SQLConfigDataSourceW(ByVal hwndParent As IntPtr, ByVal fRequest As RequestFlags, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Boolean
	End Function
	Private Function CreateDSN(ByVal NomeDsn As String,
	ByVal Server_Name As String, ByVal NomedataB As String) As Boolean

		Dim Tmp As String

		Dim Na = NomeDsn
		Dim Se = Server_Name

		' For example, Na "Npw_Temp" gives "DSN=Npw_Temp" followed by NUL, and then the
		' description, trusted connection, server and database pairs.
		Tmp = "DSN=" & Na & Convert.ToChar(0)

		Tmp = Tmp & "Description=Database Npw" & Convert.ToChar(0)

		Tmp = Tmp & "Trusted_Connection=Yes" & Convert.ToChar(0)

		Tmp = Tmp & "Server=" & Se & Convert.ToChar(0)

		Tmp &= "Database=" & NomedataB & Convert.ToChar(0)

		' Passes IntPtr.Zero as the parent window and uses the "SQL Server" driver, adding a
		' per-user DSN rather than a system one.
		If SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_ADD_DSN, "SQL Server", Tmp) = 0 Then

		End If

	End Function
	Private Function UpdateDSN(ByVal NomeDsn As String,
ByVal Server_Name As String, ByVal NomedataB As String) As Boolean

		Dim Tmp As String


		Dim Na = NomeDsn
		Dim Se = Server_Name

		Tmp = "DSN=" & Na & Convert.ToChar(0)

		Tmp = Tmp & "Description= Database Npw" & Convert.ToChar(0)

		Tmp = Tmp & "Trusted_Connection=Yes" & Convert.ToChar(0)

		Tmp = Tmp & "Server=" & Se & Convert.ToChar(0)

		Tmp = Tmp & "Database=" & NomedataB & Convert.ToChar(0)

		' ODBC_CONFIG_DSN rewrites the attributes of the DSN with this name, so the server and
		' database are refreshed when the DSN already exists.
		If SQLConfigDataSourceW(IntPtr.Zero, RequestFlags.ODBC_CONFIG_DSN, "SQL Server", Tmp) = 0 Then

			MessageBox.Show("Failed to update ODBC data source!!")

		End If


	End Function

	Private Sub Avvio_Azienda_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next

		sql = "select id,NomeAzienda from link_programma Order by NomeAzienda"

		' Fills DataAzienda with NomeAzienda as the display text and ID as the value, so
		' SelectedValue later yields the company ID.
		CaricaCBT(DataAzienda, sql, "NomeAzienda", "ID", "CogeDatiAzienda")

		' When no company is chosen yet but F_DataBase() returns one, that value becomes the
		' default.
		If Not IsNt(F_DataBase()) And IsNt(Id_Azienda) Then
			Id_Azienda = F_DataBase()
		End If

		DataAzienda.Text = Nome_Azienda
		TraduciFormAvvio_Azienda()
	End Sub

	Private Sub CmdClose_Click_1(sender As Object, e As EventArgs) Handles CmdClose.Click


		' The button does nothing until a company has been chosen.
		If IsNt(Id_Azienda) Then Exit Sub

		AccessProcessKill()


		Dim DtInizio As Date
		Dim DtFine As Date

		Apri_Sede(Id_Azienda)

		NomeContabilità = "Partitadoppia"
		DtInizio = "01/01/2023"
		DtFine = "31/03/2023"

#If Not TORTAREL Then
		AggiornaApertura()
#End If
		Dim Na As String, Anc As Boolean, Aud As Boolean
		On Error Resume Next

		Na = "Npw_Temp"

		' Create is followed by Update on the same name, so the DSN ends up pointing at the
		' current server and database whether or not it existed before.
		Anc = CreateDSN(Na, Nome_ServerLocal, "CogeDatiTemp")

		Aud = UpdateDSN(Na, Nome_ServerLocal, "CogeDatiTemp")


		If IsNt(Nome_Db) = False Then
			On Error Resume Next

			Na = "Npw_server"
			Dim AncS As Boolean
			AncS = CreateDSN(Na, Nome_Server, Nome_Db)

			Dim AudS As Boolean
			AudS = UpdateDSN(Na, Nome_Server, Nome_Db)

		End If

		Cursor = System.Windows.Forms.Cursors.Default

		IdSedeGlobal()

		RefreshLinks()
		' Closing raises FormClosed, which saves the last company and then shows About.
		Me.Close()
	End Sub

	Private Sub Avvio_Azienda_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		F_SalvaUltimo()
		About.Show()

	End Sub


	Private Sub DataAzienda_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataAzienda.SelectionChangeCommitted
		If DataAzienda.SelectedValue Is Nothing Then Exit Sub

		Id_Azienda = DataAzienda.SelectedValue

		DataAzienda.Text = DataAzienda.GetItemText(DataAzienda.SelectedItem)

		CmdClose.Focus()


	End Sub

	''' <summary>
	''' Selects the whole text so that typing replaces it.
	''' </summary>
	Private Sub DataAzienda_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		With DataAzienda
			.Select(0, Len(.Text))
		End With

	End Sub
	Private Sub DataAzienda_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles DataAzienda.KeyPress
		' Character 13 (Return) or 9 (Tab) commits the highlighted item, but focus moves on only
		' when the stored ID has a value.
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = 9 Then
			Id_Azienda = DataAzienda.SelectedValue
			If IsNt(Id_Azienda) = False Then
				CmdClose.Focus()

			End If

		End If
	End Sub

	''' <summary>
	''' Keeps one row per terminal name in link_programmaTerminale, whose Ultimo column holds the
	''' last company ID.
	''' </summary>
	Private Sub F_SalvaUltimo()
		Dim Rs As ADODB.Recordset

		If IsNt(Id_Azienda) Then Exit Sub

		If IsNt(NomePc) = True Then

			MsgBox("Carica Nome PC")

		Else

			On Error GoTo Errore

			Id_DataBase = Id_Azienda

			cn_Aziende.Open(ConnServer & "DataBase=cogedatiazienda")

			' Rows with an empty or null terminal name are deleted first, so they are never
			' matched or kept.
			cn_Aziende.Execute("delete from link_programmaTerminale where Nometerminale = N'' or Nometerminale is null")

			Rs = New ADODB.Recordset

			sql = "Select * from link_programmaTerminale"

			sql = sql & vbCrLf & " where  "

			Stringa = NomePc

			Stringa = Controlla_Likestringa(Stringa)

			sql = sql & vbCrLf & " Nometerminale like '" & Stringa & "'"
			With Rs
				.Open(sql, cn_Aziende, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

				' When this PC has no row yet, a new one is added with Ultimo 0, which is then
				' overwritten by Id_Azienda.
				If .EOF Then
					.AddNew()
					.Fields("nometerminale").Value = NomePc
					.Fields("Ultimo").Value = 0
				End If

				If IsNt(Id_Azienda) = False Then
					.Fields("Ultimo").Value = Id_Azienda
				End If

				.Update()

				' The saved value is read back into C_sede_Sql.
				C_sede_Sql = .Fields("Ultimo").Value

				.Close()

			End With
			cn_Aziende.Close()
		End If
		Exit Sub
' Any error shows its description, and End then stops the whole application.
Errore:

		MsgBox(Err.Description)

		End
		Resume Next
	End Sub
	Private Sub TraduciFormAvvio_Azienda()

		On Error Resume Next

		' Every language branch, including the default, sets the same label text.
		Select Case Id_LinguaClient
			Case "EN"

				Label1.Text = "DataBase"
			Case "ES"

				Label1.Text = "DataBase"
			Case "PO"

				Label1.Text = "DataBase"
			Case "FR"

				Label1.Text = "DataBase"
			Case Else

				Label1.Text = "DataBase"
		End Select
	End Sub
End Class
