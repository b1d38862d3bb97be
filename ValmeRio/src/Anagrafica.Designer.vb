Partial Class Anagrafica
    Inherits System.Windows.Forms.Form

    Public WithEvents C_telefono_ufficio As System.Windows.Forms.TextBox
    Public WithEvents C_numero_fax As System.Windows.Forms.TextBox
    Public WithEvents C_telefono_cellulare As System.Windows.Forms.TextBox
    Public WithEvents C_indirizzopostaelettronica As System.Windows.Forms.TextBox
    Public WithEvents C_note_contatto As System.Windows.Forms.TextBox
    Public WithEvents DataCombo5 As System.Windows.Forms.ComboBox
    Public WithEvents Cognome As System.Windows.Forms.TextBox
    Public WithEvents Nome As System.Windows.Forms.TextBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Badge As System.Windows.Forms.TextBox
    Public WithEvents Banca As System.Windows.Forms.TextBox
    Public WithEvents Intestatario As System.Windows.Forms.TextBox
    Public WithEvents C_Corrente As System.Windows.Forms.TextBox
    Public WithEvents Cin As System.Windows.Forms.TextBox
    Public WithEvents Cab As System.Windows.Forms.TextBox
    Public WithEvents Abi As System.Windows.Forms.TextBox
    Public WithEvents IBAN As System.Windows.Forms.TextBox
    Public WithEvents BIC As System.Windows.Forms.TextBox
    Public WithEvents IdContatto As System.Windows.Forms.TextBox
    Public WithEvents p_iva As System.Windows.Forms.TextBox
    Public WithEvents Codice_fiscale As System.Windows.Forms.TextBox
    Public WithEvents Note_contatto As System.Windows.Forms.TextBox
    Public WithEvents Indirizzopostaelettronica As System.Windows.Forms.TextBox
    Public WithEvents Numerofax As System.Windows.Forms.TextBox
    Public WithEvents telefonoufficio As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents statooprovincia As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents Cap As System.Windows.Forms.TextBox
    Public WithEvents Indirizzo As System.Windows.Forms.TextBox
    Public WithEvents Nomesocietà As System.Windows.Forms.TextBox
    Public WithEvents DataSede As System.Windows.Forms.ComboBox
End Class
