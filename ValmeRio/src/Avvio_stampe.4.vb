' A print menu form whose buttons either open an Access report straight from the shared database
' path or store a print code in VariabiliComuni.Id_Scelta and open the Scegli_date form, hiding
' this one. Buttons for collaborator-cost reports first check AbilitazioneUtente.AB_Personale and
' then call CaricaBusteStampa or CaricaRiassuntoBusteStampa before the report opens. State is
' shared through VariabiliComuni: Load clears the project and site ids, and each activation clears
' the grouping flags. Closing the form calls Close_rrcd and then Back_Form.
Partial Friend Class Avvio_stampe
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' The wait cursor is set before the call and reset after it, so it shows only while
	''' AccessReport runs. Every AccessReport call in this form passes the same third argument, 2.
	''' </summary>
	Private Sub Command42_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command42.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "GruppiCoge", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub Command43_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command43.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "BilancioCeeStruttura", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' Id_Scelta is set before LoadForm so the code is already in place when Scegli_date opens.
	''' Hide keeps this instance alive rather than closing it, so FormClosed and its Back_Form call
	''' do not run here.
	''' </summary>
	Private Sub Command50_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command50.Click
		VariabiliComuni.Id_Scelta = 14
		TreatForms.LoadForm("Scegli_date", True)
		Me.Hide()
	End Sub
	''' <summary>
	''' Each date-picker button sets a different code, and codes do not follow button numbers:
	''' Command51 sets 9 while Command58 sets 8.
	''' </summary>
	Private Sub Command51_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command51.Click
		VariabiliComuni.Id_Scelta = 9
		TreatForms.LoadForm("Scegli_date", True)
		Me.Hide()
	End Sub
	Private Sub Command53_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command53.Click
		VariabiliComuni.Id_Scelta = 11
		TreatForms.LoadForm("Scegli_date", True)
		Me.Hide()
	End Sub
	Private Sub Command54_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command54.Click
		VariabiliComuni.Id_Scelta = 13
		TreatForms.LoadForm("Scegli_date", True)
		Me.Hide()
	End Sub
	Private Sub Command55_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command55.Click
		VariabiliComuni.Id_Scelta = 10
		TreatForms.LoadForm("Scegli_date", True)
		Me.Hide()
	End Sub
	Private Sub Command56_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command56.Click
		VariabiliComuni.Id_Scelta = 12
		TreatForms.LoadForm("Scegli_date", True)
		Me.Hide()
	End Sub
	Private Sub Command57_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command57.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "BookingProgettiStato", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	Private Sub Command58_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command58.Click
		VariabiliComuni.Id_Scelta = 8
		TreatForms.LoadForm("Scegli_date", True)
		Me.Hide()
	End Sub
	''' <summary>
	''' Unlike Command42 or Command57, this button opens its report without changing the cursor.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "BookingProgetti", 2)
	End Sub
	''' <summary>
	''' The report opens only when AB_Personale is true; otherwise the S_NonAutorizzato message is
	''' shown and nothing else runs.
	''' </summary>
	Private Sub Command62_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command62.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			' CaricaBusteStampa runs before the cursor change and the report call, so whatever it
			' prepares is finished before Access opens CostoCollaboratoriSedeCompetenza.
			CaricaBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriSedeCompetenza", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	Private Sub Command63_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command63.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			CaricaBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriExpProg", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	Private Sub Command64_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command64.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			CaricaBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriExpProgSede", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	Private Sub Command65_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command65.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			CaricaBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriLocSProg", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	Private Sub Command66_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command66.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			CaricaBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriLocSProgSede", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	''' <summary>
	''' Command67 to Command69 prepare data with CaricaRiassuntoBusteStampa instead of
	''' CaricaBusteStampa; Command70 goes back to CaricaBusteStampa.
	''' </summary>
	Private Sub Command67_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command67.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			CaricaRiassuntoBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriSedeComp", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	Private Sub Command68_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command68.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			CaricaRiassuntoBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriProg", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	Private Sub Command69_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command69.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			CaricaRiassuntoBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriAnno", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	Private Sub Command70_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command70.Click
		If Not AbilitazioneUtente.AB_Personale Then
			MsgBox(S_NonAutorizzato)
		Else
			CaricaBusteStampa()
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoCollaboratoriSede", 2)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	''' <summary>
	''' Command71 to Command81 open their reports with no permission check and no cursor change.
	''' </summary>
	Private Sub Command71_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command71.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoBadgeMeseProgetti", 2)
	End Sub
	Private Sub Command72_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command72.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "RicaviBadge", 2)
	End Sub
	Private Sub Command73_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command73.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoBadgeSedeCompetenza", 2)
	End Sub
	Private Sub Command74_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command74.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoBadgeMeseSedeCompetenza", 2)
	End Sub
	Private Sub Command75_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command75.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoBadge", 2)
	End Sub
	Private Sub Command76_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command76.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoBadgeParz", 2)
	End Sub
	Private Sub Command77_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command77.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoBadgeRiepSede", 2)
	End Sub
	Private Sub Command78_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command78.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoBadgeRiepProgetto", 2)
	End Sub
	Private Sub Command79_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command79.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "CostoBadgeRiep", 2)
	End Sub
	Private Sub Command80_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command80.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "RicaviBadgeRiep", 2)
	End Sub
	Private Sub Command81_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command81.Click
		GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "RicaviBadgeParz", 2)
	End Sub
	''' <summary>
	''' The wait cursor is set outside the Try, and the Finally block puts back the default cursor
	''' whether the calls succeed or raise.
	''' </summary>
	Private Sub Command82_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command82.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' A failing instalment procedure is shown to the user, and the cursor is always reset.
        ' E_UpdateDataFattura passes over its own errors.
        Try
            ' E_UpdateDataFattura runs before the instalment procedure, so the procedure works on
            ' whatever it has updated.
            ModuliUniversali.E_UpdateDataFattura()
            ' The procedure name is built from the accounting name: with NomeContabilità set to
            ' Main, the command run is Sp_Rate_Main.
            ModuliUniversali.cn.Execute("Sp_Rate_" & VariabiliComuni.NomeContabilità)
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
	''' <summary>
	''' Activated fires on the first show and again each time the form regains focus, so all four
	''' grouping flags start false before every new print choice and no grouping from an earlier
	''' print carries over.
	''' </summary>
	Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		VariabiliComuni.RaggruppaProgetto = False
		VariabiliComuni.RaggruppaSede = False
		VariabiliComuni.RaggruppaValuta = False
		VariabiliComuni.RaggruppaSedeAmm = False
        ' This also clears the wait cursor left by Avvio_stampe_Load, since Activated follows Load
        ' when the form first appears.
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	''' <summary>
	''' Load runs once per form instance, so the project, site and administrative-site ids are
	''' cleared only when the form is created, not on each return to it.
	''' </summary>
	Private Sub Avvio_stampe_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormAvvio_stampe()
		VariabiliComuni.Id_Progetto = 0
		VariabiliComuni.Id_sede = 0
		VariabiliComuni.Id_SedeAmm = 0
		' On Error Resume Next only affects statements after it in this procedure, which here is
		' just the cursor assignment.
		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
	End Sub
	Private Sub Avvio_stampe_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Close_rrcd runs before Back_Form, so its work is done before control passes to the form
        ' that Back_Form brings back.
        ModuliUniversali.Close_rrcd()
        TreatForms.Back_Form()
	End Sub
End Class
