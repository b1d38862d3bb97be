Partial Class ImportaFE
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public WithEvents DCProgetti As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents CommandClose As System.Windows.Forms.Button
    Friend WithEvents CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents DcContatti As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGrid3 As System.Windows.Forms.DataGridView
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents TFatt As System.Windows.Forms.TextBox
    Friend WithEvents DataGrid4 As System.Windows.Forms.DataGridView
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents DataDoc As System.Windows.Forms.TextBox
    Dim ColBLine As New DataGridViewComboBoxColumn
    Dim ColBLineD As New DataGridViewComboBoxColumn
    Dim DtBLine As New DataTable
    Dim BsBLine As New BindingSource
    Dim ColBadge As New DataGridViewComboBoxColumn
    Dim DtBadge As New DataTable
    Dim BsBadge As New BindingSource
    Dim F As Integer = 0
    Dim FI As Integer = 0
    Dim Command01 As New SqlClient.SqlCommand
    Dim Command02 As New SqlClient.SqlCommand
    Dim Command03 As New SqlClient.SqlCommand
    Dim Command05 As New SqlClient.SqlCommand
    Dim Command06 As New SqlClient.SqlCommand
End Class
