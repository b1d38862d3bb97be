Partial Class GestioneBustePagaLoco_14
    Inherits System.Windows.Forms.Form

    Public WithEvents Label21 As Label
    Public WithEvents Label20 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label13 As Label
    Public WithEvents Label38 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label22 As Label
    Public WithEvents Label24 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label8 As Label
    Public WithEvents LabelOneri0 As Label
    Public WithEvents LabelOneri1 As Label
    Public WithEvents LabelOneri2 As Label
    Public WithEvents LabelOneri3 As Label
    Public WithEvents LabelOneri4 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label14 As Label
    Public WithEvents Label15 As Label
    Public WithEvents Label25 As Label
    Public WithEvents Label23 As Label
    Public WithEvents Label37 As Label
    Public WithEvents Label36 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Label1 As Label
End Class
