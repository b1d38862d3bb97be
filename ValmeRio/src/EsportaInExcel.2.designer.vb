Partial Class EsportaInExcel
    Inherits System.Windows.Forms.Form

    Public WithEvents Check16 As System.Windows.Forms.CheckBox
    Public WithEvents Check15 As System.Windows.Forms.CheckBox
    Public WithEvents Check14 As System.Windows.Forms.CheckBox
    Public WithEvents Check12 As System.Windows.Forms.CheckBox
    Public WithEvents Check11 As System.Windows.Forms.CheckBox
    Public WithEvents Check10 As System.Windows.Forms.CheckBox
    Public WithEvents Check8 As System.Windows.Forms.CheckBox
    Public WithEvents Check9 As System.Windows.Forms.CheckBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
End Class
