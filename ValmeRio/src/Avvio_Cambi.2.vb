' Serves as a launcher menu. Each handler either opens another form by name through
' TreatForms.LoadForm and hides this one, or runs a named report on the database at Percorso_db
' through GestioneAccess.AccessReport. Handlers that open forms first check the shared
' AB_Inserisci flag and show S_NonAutorizzato when it is False. Shared values such as Id_Scelta,
' UsaSedeI and Id_sede are set before LoadForm runs, so the opened form finds them already in
' place.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Partial Friend Class Avvio_Cambi
	Inherits System.Windows.Forms.Form

	Public WithEvents Button4 As System.Windows.Forms.Button
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents Button3 As System.Windows.Forms.Button
	Public WithEvents Button13 As System.Windows.Forms.Button
	Public WithEvents Button5 As System.Windows.Forms.Button
	Public WithEvents DataGridCambi As System.Windows.Forms.DataGridView
	Public WithEvents DataGridMiss As System.Windows.Forms.DataGridView
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Button6 As System.Windows.Forms.Button
	
	Private Sub Avvio_Cambi_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' This runs on every activation, including a return from a form opened here, so DataFat is
		' True again whenever this menu comes back to the front.
		DataFat = True
	End Sub
		
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' The permission check comes before the cursor change, so a refused click leaves the
		' cursor as it was.
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		TreatForms.LoadForm("CambiTabella", True)
		
		' The form is hidden rather than closed, so it stays loaded and can be shown again.
		Hide()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		' If either date function raises, its assignment is skipped and that id keeps its previous
		' value, yet Close still runs.
		On Error Resume Next
		
		Id_DataBilancio = F_DataBilancio()
		Id_DataEsercizio = F_DataEsercizio()
		Close()
	End Sub
	
	
	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Both values are assigned before LoadForm, so they are already set when the target form
		' starts.
		Id_Scelta = 1
		UsaSedeI = True
		TreatForms.LoadForm("CambiApplicaInforEuroSedi", True)
		Hide()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	
	Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' All four report buttons pass the same third argument, 2, and differ only in the report
		' name.
		GestioneAccess.AccessReport(Percorso_db, "TrasfFondi", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	
	Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		TreatForms.LoadForm("cambiUicImportaCsvCur", True)
		Hide()
	End Sub
	
	Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		GestioneAccess.AccessReport(Percorso_db, "TrasfInvii", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	
	Private Sub Command16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command16.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		GestioneAccess.AccessReport(Percorso_db, "TransInviiSede", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command17.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		GestioneAccess.AccessReport(Percorso_db, "TransfInviiSoloSede", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	
	Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
		
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Resetting Id_sede to 0 keeps a value left by an earlier selection from reaching
		' frmBrowserUic.
		Id_sede = 0
		
		TreatForms.LoadForm("frmBrowserUic", True)
		Hide()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
End Class
