''' <summary>
''' Lets the user pick a branch from the elencosedi table and a file name, then passes both to
''' Crea_ExcelSede to build the Excel export. Load translates the captions, fills the branch list
''' sorted by city and preselects branch 1, setting the shared Id_sede. Committing a branch updates
''' Id_sede, and Enter or Tab moves focus from list to name box to export button. Entering the name
''' box refills it with a name built from the branch. Export runs only when a branch and a name are
''' both present.
''' </summary>
Friend Class PreparaFilesExecSede
	Dim C_idgruppo1 As Double
	Dim C_idgruppo2 As Double
	Dim C_idgruppo3 As Double
	Dim C_Sede As Double
	Dim Passo_attuale As Double
	Dim Passi As Double
	Dim C_cash, C_bank, C_pcontribution As Double


	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
		If DCSede.SelectedValue Is Nothing Then Exit Sub
		Id_sede = CDbl(DCSede.SelectedValue)
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
		' When IsNt reports C_Sede as set, the text from GetItemText is replaced by the city read
		' back from elencosedi for the new Id_sede.
		If Not IsNt(CType(C_Sede, Object)) Then
			DCSede.Text = CaricaValore("elencosedi", "città", "idsede", Id_sede)

		End If
		TxtTesto.Focus()

	End Sub

	Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
		With DCSede
			' Selecting all the text on entry lets typing replace the shown branch at once.
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		' Enter (13) or Tab (9) move on to the name box, but only once a branch is set.
		If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
			If Not IsNt(CType(Id_sede, Object)) Then
				TxtTesto.Focus()
			End If
		End If
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	Private Sub PreparaFilesExecSede_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormPreparaFilesExecSede()

		' Errors from the list load or lookup are skipped, so the form still opens, possibly with
		' an empty list.
		On Error Resume Next
		C_idgruppo1 = 0
		C_idgruppo2 = 0
		C_idgruppo3 = 0

		sql = "SELECT  "
		sql = sql & vbCrLf & " Idsede, "
		sql = sql & vbCrLf & " città "
		sql = sql & vbCrLf & " From elencosedi "
		sql = sql & vbCrLf & " ORDER BY città"

		' This sets the branch shown at start, and Id_sede with it, so the export uses that
		' branch until another one is committed in the list.
		C_Sede = 1
		Id_sede = C_Sede

		CaricaCB(DCSede, sql, "Città", "idsede")

		On Error Resume Next
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

	End Sub

	Private Sub PreparaFilesExecSede_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		' Errors from returning to the previous form are ignored so closing always completes.
		Call TreatForms.Back_Form()

	End Sub

	Private Sub TxtTesto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtTesto.Enter
		' The name is rebuilt on each entry, discarding earlier typing: branch "Roma" gives
		' "ContabilitàRoma", with no space. Selecting it all lets the user overwrite it.
		TxtTesto.Text = "Contabilità" & Trim(DCSede.Text)
		With TxtTesto
			.Select(0, Len(.Text))
		End With

	End Sub

	Private Sub TxtTesto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtTesto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			CmdExp.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		' A character code of zero is marked handled so it never reaches the box.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub CmdExp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdExp.Click
		Dim D As Double

		' Both checks run before the export, so Crea_ExcelSede always gets a branch and a
		' non-empty name.
		If IsNt(CType(Id_sede, Object)) Then
			MsgBox(S_SelProj())
			Exit Sub
		End If
		If IsNt(TxtTesto.Text) Then
			MsgBox(S_NonCompleto())
			TxtTesto.Focus()
			Exit Sub
		End If

		D = Id_sede
		Crea_ExcelSede(TxtTesto.Text, D)
		Exit Sub
		Resume Next

	End Sub


	Private Sub TraduciFormPreparaFilesExecSede()
		On Error Resume Next

		' Any language code other than EN, ES, PO or FR falls through to the Italian captions.
		Select Case Id_LinguaClient
			Case "EN"
				CmdExp.Text = "Export to Excel"
				Frame3.Text = "Name of file to be created"
				Label21.Text = "Compute tables excell"
				Label5.Text = "Branch"
				TxtTesto.Text = "Enter Name"
			Case "ES"
				CmdExp.Text = "Exportar a Excel"
				Frame3.Text = "Nombre del archivo que se creará"
				Label21.Text = "Esporta Tablas Excell"
				Label5.Text = "Rama"
				TxtTesto.Text = "Ingrese su nombre"
			Case "PO"
				CmdExp.Text = "Exportar para Excel"
				Frame3.Text = "Nomeie o arquivo para criar"
				Label21.Text = "Prepare tabelas excell"
				Label5.Text = "Filial"
				TxtTesto.Text = "Insira o nome"
			Case "FR"
				CmdExp.Text = "Exporter vers Excel"
				Frame3.Text = "Nom du fichier à créer"
				Label21.Text = "Préparer tables Excell"
				Label5.Text = "Branche"
				TxtTesto.Text = "Entrez le nom"

			Case Else
				CmdExp.Text = "Esporta Excel"
				Frame3.Text = "Nome file da creare"
				Label21.Text = "Prepara tabelle excell"
				Label5.Text = "Sede"
				TxtTesto.Text = "Inserisci Nome"


		End Select

	End Sub

End Class
