Partial Class EsportaInExcel
    Inherits System.Windows.Forms.Form

    Public WithEvents DCSedeAmm As ComboBox

    Public WithEvents DCSedeComp As ComboBox

    Public WithEvents DCSede As ComboBox

    Public WithEvents N_Fine As TextBox

    Public WithEvents N_Inizio As TextBox

    Public WithEvents Label28 As Label

    Public WithEvents Label22 As Label

    Public WithEvents Label25 As Label

    Public WithEvents Label24 As Label

    Public WithEvents Label26 As Label

    Public WithEvents Label15 As Label

    Public WithEvents Label33 As Label

    Public WithEvents Label30 As Label

    Public WithEvents Label20 As Label

    Public WithEvents Label18 As Label

    Public WithEvents Label17 As Label

    Public WithEvents Label1 As Label

    Public WithEvents Label29 As Label

    Public WithEvents DcTipo1 As ComboBox

    Public WithEvents DataContatti As ComboBox

    Public WithEvents DataConti As ComboBox

    Public WithEvents DataBItem As ComboBox

    Public WithEvents DataCombo1 As ComboBox

    Public WithEvents Check5 As CheckBox

    Public WithEvents Option12 As RadioButton

    Public WithEvents Option11 As RadioButton

    Public WithEvents Option10 As RadioButton

    Public WithEvents Check7 As CheckBox

    Public WithEvents Option13 As RadioButton

    Public WithEvents Option14 As RadioButton

    Public WithEvents Check6 As CheckBox

    Public WithEvents Label27 As Label

    Public WithEvents Label23 As Label

    Public WithEvents Label16 As Label

    Public WithEvents Label4 As Label

    Public WithEvents Label19 As Label

    Public WithEvents Label14 As Label

    Public WithEvents Label3 As Label

    Public WithEvents DCValute As ComboBox

    Public WithEvents Check4 As CheckBox

    Public WithEvents Check3 As CheckBox

    Public WithEvents DataInizio As TextBox

    Public WithEvents DataFine As TextBox

    Public WithEvents Check2 As CheckBox

    Public WithEvents Check1 As CheckBox

    Public WithEvents Label41 As Label

    Public WithEvents Label40 As Label

    Public WithEvents Label39 As Label

    Public WithEvents Label38 As Label

    Public WithEvents Label36 As Label

    Public WithEvents Label35 As Label

    Public WithEvents Label34 As Label

    Public WithEvents Label31 As Label

    Public WithEvents Label32 As Label

    Public WithEvents Check17 As CheckBox

End Class
