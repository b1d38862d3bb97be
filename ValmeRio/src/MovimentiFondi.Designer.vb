Imports System.Data.SqlClient

Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    Dim Elenco As New DataTable
    Dim Elenco2 As New DataTable
    Dim Elenco3 As New DataTable
    Dim Elenco4 As New DataTable
    Dim Command01 As New SqlClient.SqlCommand
    Dim Command02 As New SqlClient.SqlCommand
    Dim Command03 As New SqlClient.SqlCommand
    Dim Command04 As New SqlClient.SqlCommand
    Dim ShowAllLabel As New ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Overloads Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents S_Report As System.Windows.Forms.TextBox
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents CheckCBL73 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL72 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL71 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL77 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL78 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL79 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL80 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL81 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL82 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL83 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL84 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL85 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL86 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL87 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL91 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL90 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL89 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL88 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL76 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL97 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL96 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL95 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL94 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL93 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL92 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL99 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL98 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL75 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL74 As System.Windows.Forms.CheckBox
    Public WithEvents SSTabCBL_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents CheckCBL46 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL47 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL48 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL52 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL55 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL57 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL56 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL51 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL50 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL49 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL54 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL68 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL69 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL70 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL53 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL58 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL59 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL60 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL61 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL62 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL63 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL64 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL65 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL66 As System.Windows.Forms.CheckBox
    Public WithEvents CheckCBL67 As System.Windows.Forms.CheckBox
    Public WithEvents SSTabCBL_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents CheckCBL1_45 As System.Windows.Forms.CheckBox
    Public WithEvents CommandCBL34 As System.Windows.Forms.Button
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents CheckCBL10 As System.Windows.Forms.CheckBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Europrelievi As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
End Class
