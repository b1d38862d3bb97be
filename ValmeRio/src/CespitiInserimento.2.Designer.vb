Partial Class CespitiInserimento
    Inherits System.Windows.Forms.Form

    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents CommonDialog1Font As System.Windows.Forms.FontDialog
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents DataTransazione As System.Windows.Forms.TextBox
    Public WithEvents Titolo As System.Windows.Forms.TextBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents QuotaAmm As System.Windows.Forms.TextBox
    Public WithEvents Prezzo As System.Windows.Forms.TextBox
    Public WithEvents N_pn As System.Windows.Forms.TextBox
    Public WithEvents CommonDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents Euro As System.Windows.Forms.TextBox
    Public WithEvents Importo As System.Windows.Forms.TextBox
    Public WithEvents QuotaAmmAcc As System.Windows.Forms.TextBox
    Public WithEvents Quantita As System.Windows.Forms.TextBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Marca As System.Windows.Forms.TextBox
    Public WithEvents DataInstallazione As System.Windows.Forms.TextBox
    Public WithEvents DataAcquisto As System.Windows.Forms.TextBox
    Public WithEvents DataInProcedura As System.Windows.Forms.TextBox
    Public WithEvents N_Sede As System.Windows.Forms.TextBox
    Public WithEvents DCStato As System.Windows.Forms.ComboBox
    Public WithEvents DCContatti As System.Windows.Forms.ComboBox
    Public WithEvents CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DCConservazione As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents DcBItemFondo As System.Windows.Forms.ComboBox
    Public WithEvents DcBItemQuota As System.Windows.Forms.ComboBox
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
End Class
