Partial Class Avvio_stampe
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "

  Public WithEvents Command16 As System.Windows.Forms.Button
  Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
  Public WithEvents Command11 As System.Windows.Forms.Button
  Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
  Public WithEvents Command66 As System.Windows.Forms.Button
  Public WithEvents Command68 As System.Windows.Forms.Button
  Public WithEvents Command41 As System.Windows.Forms.Button
  Public WithEvents Command40 As System.Windows.Forms.Button
  Public WithEvents Command62 As System.Windows.Forms.Button
  Public WithEvents Command63 As System.Windows.Forms.Button
  Public WithEvents Command64 As System.Windows.Forms.Button
  Public WithEvents Command65 As System.Windows.Forms.Button
  Public WithEvents Command67 As System.Windows.Forms.Button
  Public WithEvents Command69 As System.Windows.Forms.Button
  Public WithEvents Command70 As System.Windows.Forms.Button
  Public WithEvents _SSTab2_TabPage0 As System.Windows.Forms.TabPage
  Public WithEvents Command35 As System.Windows.Forms.Button
  Public WithEvents Command38 As System.Windows.Forms.Button
  Public WithEvents _SSTab2_TabPage1 As System.Windows.Forms.TabPage
  Public WithEvents Command79 As System.Windows.Forms.Button
  Public WithEvents Command78 As System.Windows.Forms.Button
  Public WithEvents Command77 As System.Windows.Forms.Button
  Public WithEvents Command76 As System.Windows.Forms.Button
  Public WithEvents Command75 As System.Windows.Forms.Button
  Public WithEvents Command73 As System.Windows.Forms.Button
  Public WithEvents Command74 As System.Windows.Forms.Button
  Public WithEvents Command71 As System.Windows.Forms.Button
  Public WithEvents _SSTab2_TabPage2 As System.Windows.Forms.TabPage
  Public WithEvents Command81 As System.Windows.Forms.Button
  Public WithEvents Command80 As System.Windows.Forms.Button
  Public WithEvents Command72 As System.Windows.Forms.Button
  Public WithEvents _SSTab2_TabPage3 As System.Windows.Forms.TabPage
  Public WithEvents SSTab2 As System.Windows.Forms.TabControl
  Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
  Public WithEvents Command34 As System.Windows.Forms.Button
  Public WithEvents Command33 As System.Windows.Forms.Button
  Public WithEvents Command24 As System.Windows.Forms.Button
  Public WithEvents Command25 As System.Windows.Forms.Button
  Public WithEvents Command26 As System.Windows.Forms.Button
  Public WithEvents Command30 As System.Windows.Forms.Button
  Public WithEvents Command31 As System.Windows.Forms.Button
  Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
  Public WithEvents Command13 As System.Windows.Forms.Button
  Public WithEvents Command14 As System.Windows.Forms.Button
  Public WithEvents Command15 As System.Windows.Forms.Button
  Public WithEvents _SSTab1_TabPage4 As System.Windows.Forms.TabPage
  Public WithEvents Command57 As System.Windows.Forms.Button
  Public WithEvents Command23 As System.Windows.Forms.Button
  Public WithEvents Command36 As System.Windows.Forms.Button
  Public WithEvents Command3 As System.Windows.Forms.Button
  Public WithEvents Command32 As System.Windows.Forms.Button
  Public WithEvents Command6 As System.Windows.Forms.Button
  Public WithEvents _SSTab1_TabPage6 As System.Windows.Forms.TabPage

  Public WithEvents Command50 As System.Windows.Forms.Button
  Public WithEvents Command58 As System.Windows.Forms.Button
  Public WithEvents Command56 As System.Windows.Forms.Button
#End Region
End Class
