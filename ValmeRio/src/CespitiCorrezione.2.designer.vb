Partial Class CespitiCorrezione
    Inherits System.Windows.Forms.Form

    Public WithEvents DataInProcedura As System.Windows.Forms.TextBox
    Public WithEvents N_Sede As System.Windows.Forms.TextBox
    Public WithEvents DCStato As System.Windows.Forms.ComboBox
    Public WithEvents DCContatti As System.Windows.Forms.ComboBox
    Public WithEvents DcProgettoL0 As System.Windows.Forms.ComboBox
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DCConservazione As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents DcBItemFondo0 As System.Windows.Forms.ComboBox
    Public WithEvents DcBItemQuota0 As System.Windows.Forms.ComboBox
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    Public WithEvents DcProcAcq As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents lblLabels8 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents lblLabels9 As System.Windows.Forms.Label
    Public WithEvents lblLabels10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents lblLabels11 As System.Windows.Forms.Label
    Public WithEvents lblLabels12 As System.Windows.Forms.Label
    Public WithEvents lblLabels13 As System.Windows.Forms.Label
    Public WithEvents lblLabels14 As System.Windows.Forms.Label
    Public WithEvents lblLabels15 As System.Windows.Forms.Label
    Public WithEvents lblLabels16 As System.Windows.Forms.Label
    Public WithEvents lblLabels17 As System.Windows.Forms.Label
    Public WithEvents lblLabels18 As System.Windows.Forms.Label
    Public WithEvents lblLabels19 As System.Windows.Forms.Label
    Public WithEvents lblLabels20 As System.Windows.Forms.Label
    Public WithEvents lblLabels21 As System.Windows.Forms.Label
    Public WithEvents lblLabels22 As System.Windows.Forms.Label
    Public WithEvents lblLabels23 As System.Windows.Forms.Label
    Public WithEvents lblLabels24 As System.Windows.Forms.Label
    Public WithEvents lblLabels25 As System.Windows.Forms.Label
    Public WithEvents lblLabels26 As System.Windows.Forms.Label
    Public WithEvents lblLabels27 As System.Windows.Forms.Label
    Public WithEvents lblLabels28 As System.Windows.Forms.Label
    Public WithEvents lblLabels29 As System.Windows.Forms.Label
    Public WithEvents lblLabels30 As System.Windows.Forms.Label
    Public WithEvents lblLabels31 As System.Windows.Forms.Label
    Public WithEvents lblLabels32 As System.Windows.Forms.Label
End Class
