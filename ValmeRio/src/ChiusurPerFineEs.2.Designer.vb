Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents DataBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label112 As System.Windows.Forms.Label
    Public WithEvents DataValute As System.Windows.Forms.ComboBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Public WithEvents TotaliCurrRR As System.Windows.Forms.TextBox
    Public WithEvents DescrRisc As System.Windows.Forms.TextBox
    Public WithEvents TotaliEuroRR As System.Windows.Forms.TextBox
    Public WithEvents NumRegRisc As System.Windows.Forms.TextBox
    Public WithEvents Label62 As System.Windows.Forms.Label
    Public WithEvents CBRiscP As System.Windows.Forms.ComboBox
    Public WithEvents Label58 As System.Windows.Forms.Label
    Public WithEvents Label59 As System.Windows.Forms.Label
    Public WithEvents Label60 As System.Windows.Forms.Label
    Public WithEvents Label61 As System.Windows.Forms.Label
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button7 As System.Windows.Forms.Button
    Public WithEvents Button8 As System.Windows.Forms.Button
    Public WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Public WithEvents Command73 As System.Windows.Forms.Button
    Public WithEvents Command74 As System.Windows.Forms.Button
    Public WithEvents Label111 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents DCButton2 As System.Windows.Forms.Button
    Public WithEvents VDiffCambio As System.Windows.Forms.TextBox
    Public WithEvents Text4 As System.Windows.Forms.TextBox
    Public WithEvents SCambioP As System.Windows.Forms.TextBox
    Public WithEvents SCambioA As System.Windows.Forms.TextBox
    Public WithEvents VFdoRischiCambioP As System.Windows.Forms.TextBox
    Public WithEvents VFdoRischiCambioA As System.Windows.Forms.TextBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents DCCommand2 As System.Windows.Forms.Button
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents DCCommand6 As System.Windows.Forms.Button
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents DCCommand1 As System.Windows.Forms.Button
    Public WithEvents DCDataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Option4 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    Public WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridCPO As System.Windows.Forms.DataGridView
    Public WithEvents ButCPO1 As System.Windows.Forms.Button
    Public WithEvents Label43 As System.Windows.Forms.Label
    Public WithEvents TextBox1CPO As System.Windows.Forms.TextBox
    Public WithEvents BalanceCPO As System.Windows.Forms.TextBox
    Public WithEvents SaldoCPO As System.Windows.Forms.TextBox
    Public WithEvents TDareCPO As System.Windows.Forms.TextBox

End Class
