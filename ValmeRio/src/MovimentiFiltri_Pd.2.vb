' Declares, as fields, the controls of a Windows Forms dialog: check boxes, labels, two combo
' boxes, three text boxes, a button and a status-strip label. It holds references only and has no
' logic. Each field is declared WithEvents, so handler methods in this class can bind to it with
' Handles clauses.
Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public WithEvents fields can be read or replaced by any code holding the form. Assigning a
    ''' new control to one moves its Handles-bound handlers from the old control to the new one.
    ''' </summary>
    Public WithEvents CheckTp As System.Windows.Forms.CheckBox
    Public WithEvents Label66 As System.Windows.Forms.Label
    Public WithEvents CheckBoxAP As System.Windows.Forms.CheckBox
    Public WithEvents Button13 As System.Windows.Forms.Button
    Public WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    Public WithEvents Label67 As System.Windows.Forms.Label
    Public WithEvents CheckPdC As System.Windows.Forms.CheckBox
    Public WithEvents Label68 As System.Windows.Forms.Label
    ''' <summary>
    ''' The numbered error check boxes and CheckErrT are separate fields, not an array, so code that
    ''' sets or reads all of them must name each one, including CheckErr11 further down.
    ''' </summary>
    Public WithEvents CheckErr7 As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr10 As System.Windows.Forms.CheckBox
    Public WithEvents Label70 As System.Windows.Forms.Label
    Public WithEvents CheckErrT As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr3 As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr8 As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr6 As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr5 As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr4 As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr9 As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr2 As System.Windows.Forms.CheckBox
    Public WithEvents CheckErr1 As System.Windows.Forms.CheckBox
    Public WithEvents Label71 As System.Windows.Forms.Label
    Public WithEvents Label72 As System.Windows.Forms.Label
    Public WithEvents Label73 As System.Windows.Forms.Label
    Public WithEvents Label74 As System.Windows.Forms.Label
    Public WithEvents Label75 As System.Windows.Forms.Label
    Public WithEvents Label76 As System.Windows.Forms.Label
    Public WithEvents Label77 As System.Windows.Forms.Label
    Public WithEvents Label78 As System.Windows.Forms.Label
    Public WithEvents Label79 As System.Windows.Forms.Label
    Public WithEvents Label80 As System.Windows.Forms.Label
    ''' <summary>
    ''' Error-filter combo box, paired with DcProgettoErr below.
    ''' </summary>
    Public WithEvents DcSedeErr As System.Windows.Forms.ComboBox
    Public WithEvents Label81 As System.Windows.Forms.Label
    Public WithEvents DcProgettoErr As System.Windows.Forms.ComboBox
    Public WithEvents Label69 As System.Windows.Forms.Label
    Public WithEvents CheckErr11 As System.Windows.Forms.CheckBox
    Public WithEvents Label82 As System.Windows.Forms.Label
    Public WithEvents Label83 As System.Windows.Forms.Label
    Public WithEvents CheckVD As System.Windows.Forms.CheckBox
    Public WithEvents Label86 As System.Windows.Forms.Label
    Public WithEvents CheckOH As System.Windows.Forms.CheckBox
    Public WithEvents Label85 As System.Windows.Forms.Label
    Public WithEvents CheckInDir As System.Windows.Forms.CheckBox
    Public WithEvents Label84 As System.Windows.Forms.Label
    Public WithEvents CheckCDir As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' These three are plain text boxes, so their Text is a string and any arithmetic on these
    ''' balances needs explicit parsing.
    ''' </summary>
    Public WithEvents SaldoE1 As System.Windows.Forms.TextBox
    Public WithEvents SaldoR1 As System.Windows.Forms.TextBox
    Public WithEvents SaldoV1 As System.Windows.Forms.TextBox
    Public WithEvents Label87 As System.Windows.Forms.Label
    Public WithEvents Label88 As System.Windows.Forms.Label
    Public WithEvents CheckPartners As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Private, unlike every other field, so only code inside this class can reach it.
    ''' </summary>
    Private WithEvents ShowAllLabel As ToolStripStatusLabel

End Class
