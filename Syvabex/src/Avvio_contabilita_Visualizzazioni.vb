' Menu form for the bookkeeping views. Each button sets shared global state, such as the
' accounting mode name and selection ids, opens another form by name through LoadForm, and then
' hides itself. Every activation reapplies the language captions and resets the shared ids to
' zero, so a view opened from here starts with no earlier selection. Loading shows the company
' name and may hide the payslip button. Closing the form calls Back_Form.
Option Strict Off
Option Explicit On
Partial Friend Class Avvio_contabilita_Visualizzazioni
	Inherits System.Windows.Forms.Form
    Dim C_Fornitore As Double
	Dim adesso1 As Date
	Dim adesso2 As Date
	
	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
		NomeContabilità = "PartitaDoppia"
        ' The menu hides itself after LoadForm instead of closing. FormClosed, and with it
        ' Back_Form, therefore runs only when Command18 closes the form.
        LoadForm("movimenti_Ripartizione2", True)
		Me.Hide()
	End Sub
	
	Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
		' The AppStarting cursor stays up while the filter form loads and is reset to Default
		' afterwards.
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' The account, project and supplier ids are zeroed here as well as in Activated. The
		' filter form therefore opens with no preset selection, whatever another form left in
		' these shared values.
		Id_conto = 0
        Id_Progetto = 0
        Id_Fornitore = 0
		NomeContabilità = "PartitaDoppia"
        LoadForm("MovimentiFiltri_Pd", True)
		Me.Hide()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
		Me.Close()
	End Sub
	
	Private Sub Command20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        LoadForm("Find_error_Badge", True)
		Me.Hide()
	End Sub
	
	Private Sub Command26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command26.Click
		
		' With Resume Next, a failing CREATE TABLE is ignored and MovimentiFondi still opens. This
		' covers the case where TabellaContiUtiliFlag already exists from an earlier click.
		On Error Resume Next
		NomeContabilità = "PartitaDoppia"
		' The table gets an auto-numbered Id, starting at 1 and stepping by 1, and a required
		' IdConto column.
		sql = "Create Table [TabellaContiUtiliFlag] ("
		sql = sql & vbCrLf & " [Id] int not NULL Identity(1,1),"
		sql = sql & vbCrLf & " [IdConto] Int not NULL"
		sql = sql & vbCrLf & " )"
        eseguiSqlComm(sql)
        LoadForm("MovimentiFondi", True)
		Me.Hide()
	End Sub
	
	Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
		NomeContabilità = "PartitaDoppia"
        LoadForm("VisualizzaBustePaga", True)
		Me.Hide()
	End Sub
	
	Private Sub Command28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command28.Click
        LoadForm("VisualizzaAcquisti", True)
		Me.Hide()
	End Sub
	
	Private Sub Command29_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command29.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		NomeContabilità = "PartitaDoppia"
        LoadForm("VisualizzaSaldiOneriNR", True)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Hide()
	End Sub
	
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		NomeContabilità = "PartitaDoppia"
        LoadForm("movimenti_mastri_trasf", True)
		Me.Hide()
	End Sub
	
	Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		
		On Error Resume Next
		
		
		' Activated fires again whenever this form regains focus. The captions therefore follow
		' the current Id_LinguaClient, and the shared ids below are cleared on every return to the
		' menu.
		TraduciFormAvvio_contabilita_visualizzazioni()
		
		' Zeroing these shared selection ids, and emptying the badge number, means no filter from
		' a previously opened view carries over.
		Id_Scelta = 0
		Id_Progetto = 0
		Id_conto = 0
		Id_sede = 0
		Id_SedeAmm = 0
		Id_SedeComp = 0
		C_SedeCompetenza = 0
		Id_Valuta = 0
		Id_Fornitore = 0
		Id_Contatto = 0
		F_sede = 0
		N_Badge = ""
        NomeContabilità = "Partitadoppia"
	End Sub
	
	Private Sub Avvio_contabilita_Visualizzazioni_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' When V_vellalor is True, the payslip button is hidden, so VisualizzaBustePaga cannot be
		' opened from this menu.
		If V_vellalor = True Then
			Me.Command27.Visible = False
		End If
		
		Id_Progetto = 0
		C_SedeCompetenza = 0
		Id_sede = 0
		NomeContabilità = "PartitaDoppia"
		
        AggiornaDateTime()
        ' Text2 shows the shared company name.
        Text2.Text = Nome_Azienda
	End Sub
	
	Private Sub Avvio_contabilita_Visualizzazioni_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Back_Form()
	End Sub
	
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        LoadForm("movimentiBadge_filtra", True)
		Me.Hide()
	End Sub
	
	Private Sub TraduciFormAvvio_contabilita_visualizzazioni()
		' Resume Next makes any failing caption assignment skip to the next one instead of
		' stopping the whole translation.
		On Error Resume Next
		' EN, ES, PO and FR each get their own captions. Any other code, including an empty one,
		' falls through to the Italian captions in Case Else.
		Select Case Id_LinguaClient
			Case "EN"
				Button1.text = "Records BADGE"
                Command11.Text = "Control Diversions"
                Command14.Text = "Book-Keeping"
                Command26.Text = "Funds traceability"
                Command27.Text = "Payslip"
                Command28.Text = "Purchases Loco"
                Command29.Text = "Expenses not Reported"
                Command8.Text = "Transfers"
				Label21.text = "View Bookkeeping"
			Case "ES"
				Button1.text = "Registros BADGE"
                Command11.Text = "Control Costo Asignaciones"
                Command14.Text = "Teneduría de libros"
                Command26.Text = "Trazabilidad de fondos"
                Command27.Text = "Boleta de pago"
                Command28.Text = "Compras Locales"
                Command29.Text = "Gastos no reportados"
                Command8.Text = "Transferencias de divisas"
                Label21.text = "Ver movimiento Contabel"
			Case "PO"
				Button1.text = "Movimentos BADGEs"
                Command11.Text = "Controle Custo alocações"
                Command14.Text = "Escrituração"
                Command26.Text = "Rastreabilidade de fundos"
                Command27.Text = "Folha de pagamento"
                Command28.Text = "Compras Local"
                Command29.Text = "Despesas não reportados"
                Command8.Text = "Transferências de divisas"
                Label21.text = "Ver movimento"
			Case "FR"
				Button1.text = "Mouvements BADGE"
                Command11.Text = "Contrôle Coût Allocations"
                Command14.Text = "Tenue de livre compte"
                Command26.Text = "Traçabilité des fonds"
                Command27.Text = "Bulletin paie"
                Command28.Text = "Achats Locales"
                Command29.Text = "Dépense pas signalés"
                Command8.Text = "Transferts de devises"
                Label21.text = "Voir mouvement"
			Case Else
                Button1.text = "Movimenti BADGE"
                Command11.Text = "Controllo Ripartizioni"
                Command14.Text = "Contabilità"
                Command26.Text = "Tracciabilità Fondi"
                Command27.Text = "Buste Paga"
                Command28.Text = "Acquisti Loco"
                Command29.Text = "Oneri Non Rendicontati"
                Command8.Text = "Trasferimenti valuta"
                Label21.text = "Visualizzazioni Contabilità"
		End Select
	End Sub
End Class
