Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Command02 = New System.Data.SqlClient.SqlCommand()
        ResGrid = True
        ResGridAICS = True
        ShowAllLabel = New ToolStripStatusLabel("Show &All")
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If (Not components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents DataGrid2 As DataGridView
    Public WithEvents Check13 As CheckBox
    Public WithEvents Command4 As Button
    Public WithEvents Command3 As Button
    Public WithEvents Command2 As Button
    Public WithEvents Command8 As Button
    Public WithEvents Command1 As Button
    Public WithEvents SaldoR As System.Windows.Forms.TextBox
    Public WithEvents Command18 As Button
    Public WithEvents ComboLingua As ComboBox
    Public WithEvents Elenco As New DataTable
    Public WithEvents SaldoE As TextBox
    Public WithEvents SaldoV As TextBox
    Public WithEvents ElencoS As New DataTable
    Public WithEvents Label6 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label12 As Label
    Public WithEvents DCSedeAmm As ComboBox
    Public WithEvents DCSedeComp As ComboBox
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
    Public WithEvents RadioButton2 As RadioButton
    Public WithEvents RadioButton1 As RadioButton
    Public WithEvents RadioButton0 As RadioButton
    Public WithEvents Check7 As CheckBox
    Public WithEvents RadioButton3 As RadioButton
    Public WithEvents RadioButton4 As RadioButton
    Public WithEvents Check6 As CheckBox
    Public WithEvents Label27 As Label
    Public WithEvents Label23 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label4 As Label
End Class
