Partial Class ReportProgetti
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    Public WithEvents DCInterim As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Etichetta14 As System.Windows.Forms.Label
    Public WithEvents Etichetta8 As System.Windows.Forms.Label
    Public WithEvents Etichetta29 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
    Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Command29 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents Command24 As System.Windows.Forms.Button
    Public WithEvents Command20 As System.Windows.Forms.Button
    Public WithEvents Frame9 As System.Windows.Forms.GroupBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
#End Region
End Class
