Partial Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents eurodepositi As System.Windows.Forms.TextBox
	Public WithEvents Ref_nr As System.Windows.Forms.TextBox
	Public WithEvents IrpefLorda As System.Windows.Forms.TextBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents NumeroTransazione As System.Windows.Forms.TextBox
	Public WithEvents Oneri4 As System.Windows.Forms.TextBox
	Public WithEvents Oneri3 As System.Windows.Forms.TextBox
	Public WithEvents Oneri2 As System.Windows.Forms.TextBox
	Public WithEvents Oneri1 As System.Windows.Forms.TextBox
	Public WithEvents Oneri0 As System.Windows.Forms.TextBox
	Public WithEvents OneriOng0 As System.Windows.Forms.TextBox
	Public WithEvents OneriOng1 As System.Windows.Forms.TextBox
	Public WithEvents OneriOng2 As System.Windows.Forms.TextBox
	Public WithEvents OneriOng3 As System.Windows.Forms.TextBox
	Public WithEvents OneriOng4 As System.Windows.Forms.TextBox
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
	Public WithEvents CampoDes As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label99 As System.Windows.Forms.Label
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents LabelOneri4 As System.Windows.Forms.Label
    Public WithEvents LabelOneri3 As System.Windows.Forms.Label
    Public WithEvents LabelOneri2 As System.Windows.Forms.Label
    Public WithEvents LabelOneri1 As System.Windows.Forms.Label
    Public WithEvents LabelOneri0 As System.Windows.Forms.Label
    Public WithEvents LabelSa As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
End Class
