' Declares the controls, data tables, binding sources and SQL commands shared by the rest of this
' form's partial class, builds the form through InitializeComponent, and releases the designer
' components on disposal.
#Region "Imports"

Imports System.Data.SqlClient

#End Region

Partial Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Label21 As System.Windows.Forms.Label

    ' DataGridView
    Private colDescStato As New DataGridViewComboBoxColumn

    Private DataTableDescStato As New DataTable
    Private bsDescStato As New BindingSource
    Private bsDescStatoFiltered As New BindingSource
    Private DataTableMain As New DataTable

    Private Command01 As New SqlClient.SqlCommand
    Private Command03 As New SqlClient.SqlCommand
    Private Command02 As New SqlClient.SqlCommand

    Private Fatto As Boolean = False

    ''' <summary>
    ''' The ampersand marks A as the mnemonic character, so it is not shown literally.
    ''' </summary>
    Private Property ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are disposed only on an explicit Dispose, not from a finalizer, while the
        ' base call below runs in both cases.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

End Class
