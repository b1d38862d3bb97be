Partial Class Gestione_budget
	Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "

	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents Label19 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents TTTLabel As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Etichetta14 As System.Windows.Forms.Label
	Public WithEvents Nove As System.Windows.Forms.Label
	Public WithEvents Otto As System.Windows.Forms.Label
	Public WithEvents Quattro As System.Windows.Forms.Label
	Public WithEvents Cinque As System.Windows.Forms.Label
	Public WithEvents Sei As System.Windows.Forms.Label
	Public WithEvents Sette As System.Windows.Forms.Label
	Public WithEvents Undici As System.Windows.Forms.Label
	Public WithEvents Dodici As System.Windows.Forms.Label
	Public WithEvents Dieci As System.Windows.Forms.Label
	Public WithEvents Tre As System.Windows.Forms.Label
	Public WithEvents Due As System.Windows.Forms.Label
	Public WithEvents Uno As System.Windows.Forms.Label
	Public WithEvents CLabel As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents t_spese As System.Windows.Forms.Label
	Public WithEvents t_spese_e As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Testo27 As System.Windows.Forms.Label
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
#End Region 
End Class
