<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Avvio_1
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents Button3 As System.Windows.Forms.Button
	Public WithEvents Button4 As System.Windows.Forms.Button
	Public WithEvents Button5 As System.Windows.Forms.Button
	Public WithEvents Button6 As System.Windows.Forms.Button
	Public WithEvents Button7 As System.Windows.Forms.Button
	Public WithEvents Button8 As System.Windows.Forms.Button
	Public WithEvents Button9 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	'Each button's Tag is the name TreatForms.ShowForm routes; its text is the title of that form.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Button2 = New System.Windows.Forms.Button()
		Me.Button3 = New System.Windows.Forms.Button()
		Me.Button4 = New System.Windows.Forms.Button()
		Me.Button5 = New System.Windows.Forms.Button()
		Me.Button6 = New System.Windows.Forms.Button()
		Me.Button7 = New System.Windows.Forms.Button()
		Me.Button8 = New System.Windows.Forms.Button()
		Me.Button9 = New System.Windows.Forms.Button()
		Me.Command8 = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		Me.Button1.SetBounds(12, 12, 240, 40)
		Me.Button1.Tag = "caricasedecentrale"
		Me.Button1.Text = "Sede Centrale"
		Me.Button2.SetBounds(264, 12, 240, 40)
		Me.Button2.Tag = "CondizioniPagamento"
		Me.Button2.Text = "Condizioni di pagamento"
		Me.Button3.SetBounds(12, 60, 240, 40)
		Me.Button3.Tag = "CondizioniPagamentoDecorrenza"
		Me.Button3.Text = "Decorrenze Condizioni di pagamento"
		Me.Button4.SetBounds(264, 60, 240, 40)
		Me.Button4.Tag = "frmComuni"
		Me.Button4.Text = "Elenco Comuni"
		Me.Button5.SetBounds(12, 108, 240, 40)
		Me.Button5.Tag = "frmDatiAzienda"
		Me.Button5.Text = "DatiAzienda"
		Me.Button6.SetBounds(264, 108, 240, 40)
		Me.Button6.Tag = "I_Iva_sezionali"
		Me.Button6.Text = "Gestione Sezionali Iva"
		Me.Button7.SetBounds(12, 156, 240, 40)
		Me.Button7.Tag = "Login"
		Me.Button7.Text = "Gestione Abilitazione Utenti"
		Me.Button8.SetBounds(264, 156, 240, 40)
		Me.Button8.Tag = "Avvio_Sitgen"
		Me.Button8.Text = "Avvio_Sitgen"
		Me.Button9.SetBounds(12, 204, 240, 40)
		Me.Button9.Tag = "stati"
		Me.Button9.Text = "Stati"
		Me.Command8.SetBounds(264, 260, 240, 40)
		Me.Command8.Text = "Chiudi il programma"
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button1, Me.Button2, Me.Button3, Me.Button4, Me.Button5, Me.Button6, Me.Button7, Me.Button8, Me.Button9, Me.Command8})
		Me.ClientSize = New System.Drawing.Size(516, 312)
		Me.MaximizeBox = False
		Me.Name = "Avvio_1"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Npw System"
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
