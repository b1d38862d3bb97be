' Partial Windows Forms form: the constructor runs InitializeComponent, and Dispose frees the
' designer component container before the base form's own cleanup. The rest declares controls, two
' DataTables, two SqlCommand objects and typed private state fields shared by the form's other
' parts.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Project
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on an explicit Dispose, not when finalization passes False.
        If Disposing Then
            ' components stays Nothing if the designer created no component, so it is checked
            ' first.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Base cleanup runs in every case, whatever Disposing is.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Field initializers run before the constructor body, so both tables exist before
    ''' InitializeComponent.
    ''' </summary>
    Public WithEvents ElencoSedeSecondaria As New System.Data.DataTable
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents QuotaDonor As System.Windows.Forms.TextBox
    Public WithEvents QuoteTotali As System.Windows.Forms.TextBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Report As System.Windows.Forms.TextBox
    Friend WithEvents kindofproject As System.Windows.Forms.RichTextBox
    Friend WithEvents ProjectLocation As System.Windows.Forms.RichTextBox

    Private ComOpt3 As New SqlCommand
    Private Command As New SqlCommand
    ''' <summary>
    ''' Type characters set the types: $ is String, # is Double and % is Integer.
    ''' </summary>
    Private StringaExportDataGrid1$
    Private StringaExportDataGrid3$
    Private C_Sede#
    Private C_Periodo%
    Private C_Valuta#
    Private C_Numero_old$

    Private NomePrev, NomeOld, NomeFuturo As String
    Private CambiaNome, Ce1, Ce2 As Boolean

    ''' <summary>
    ''' With no access modifier, this WithEvents field is Private.
    ''' </summary>
    WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

End Class
