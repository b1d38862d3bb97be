' Declares, as one part of a Windows Forms form class, the form's controls as fields: many text
' boxes, one combo box, two buttons, four labels, a group box and a progress bar. The file holds
' no logic. These fields give typed access to each control, whether the caller is the form's own
' code or outside code. None has an initializer, so each stays Nothing until something assigns it,
' and reading a member through it before then throws NullReferenceException.
Partial Class Gestione_budget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every field is WithEvents, so a method bound with a Handles clause follows the field:
    ''' assigning a new control here moves those handlers to the new one. Being Public, any code
    ''' holding the form can read or replace these controls.
    ''' </summary>
    Public WithEvents s_budgetapproved As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A TextBox keeps its content only as a string in Text, so a rate or amount read from any of
    ''' these boxes must be parsed before arithmetic and formatted again when written back.
    ''' </summary>
    Public WithEvents RealRate As System.Windows.Forms.TextBox
    Public WithEvents QuotaDonor As System.Windows.Forms.TextBox
    Public WithEvents QuoteTotali As System.Windows.Forms.TextBox
    Public WithEvents QPLocale As System.Windows.Forms.TextBox
    Public WithEvents QOng As System.Windows.Forms.TextBox
    Public WithEvents QuotaAltri As System.Windows.Forms.TextBox
    Public WithEvents QuotaOng As System.Windows.Forms.TextBox
    Public WithEvents QuotaTerzi As System.Windows.Forms.TextBox
    ''' <summary>
    ''' SelectedIndex is -1 when no item is chosen. SelectedIndexChanged fires for changes made in
    ''' code as well as by the user.
    ''' </summary>
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Budget_2_5 As System.Windows.Forms.TextBox
    Public WithEvents Budget_1_1 As System.Windows.Forms.TextBox
    Public WithEvents Budget_2_1 As System.Windows.Forms.TextBox
    Public WithEvents Budget_1_2 As System.Windows.Forms.TextBox
    Public WithEvents Budget_2_2 As System.Windows.Forms.TextBox
    Public WithEvents Budget_1_3 As System.Windows.Forms.TextBox
    Public WithEvents Budget_2_3 As System.Windows.Forms.TextBox
    Public WithEvents Budget_1_4 As System.Windows.Forms.TextBox
    Public WithEvents Budget_2_4 As System.Windows.Forms.TextBox
    Public WithEvents Budget_1_5 As System.Windows.Forms.TextBox
    Public WithEvents Budget_1_6 As System.Windows.Forms.TextBox
    Public WithEvents Budget_2_6 As System.Windows.Forms.TextBox
    Public WithEvents QuotaForfait As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Click fires both on a mouse press and on PerformClick.
    ''' </summary>
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents PercPart As System.Windows.Forms.TextBox
    Public WithEvents PercOng As System.Windows.Forms.TextBox
    Public WithEvents PercAltri As System.Windows.Forms.TextBox
    Public WithEvents TotaleAltri As System.Windows.Forms.TextBox
    Public WithEvents TotaleOcontribution As System.Windows.Forms.TextBox
    Public WithEvents TotalePcontribution As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    ''' <summary>
    ''' Controls added to this GroupBox's Controls collection are positioned relative to it, and
    ''' setting Enabled to False disables all of them.
    ''' </summary>
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Bilancio As System.Windows.Forms.TextBox
    Public WithEvents RateOfExchange As System.Windows.Forms.TextBox
    Public WithEvents Text85 As System.Windows.Forms.TextBox
    Public WithEvents Testo39 As System.Windows.Forms.TextBox
    Public WithEvents Text83 As System.Windows.Forms.TextBox
    Public WithEvents SaldoBudget As System.Windows.Forms.TextBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents valute As System.Windows.Forms.TextBox
    Public WithEvents BudgetApproved As System.Windows.Forms.TextBox
    Public WithEvents Nomeconto As System.Windows.Forms.TextBox
    Public WithEvents revisione As System.Windows.Forms.TextBox
    Public WithEvents Id As System.Windows.Forms.TextBox
    Public WithEvents Contoreport As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Value must stay between Minimum and Maximum; setting it outside that range throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
