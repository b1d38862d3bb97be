' Declares the state of a Windows Forms window: public buttons and a grid, a DataTable that raises
' events, one reusable SqlCommand, and private flags, strings and Double-typed positions and
' codes. The constructor calls InitializeComponent before anything else, and Dispose frees the
' component container only on explicit disposal, then defers to the base form.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Anagrafica
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As ToolTip
    ''' <summary>
    ''' The table is created along with the form, so it is never Nothing when its event handlers
    ''' run.
    ''' </summary>
    Public WithEvents Elenco As New DataTable
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView

    Private StringaExportXls As String
    Private C_idfunzione As Double
    Private C_primo_contatto As Double
    Private C_Stato As Double : Private C_IdGruppo As Double
    Private C_tipo_contatto As Double
    Private C_Pagamento As Double
    Private C_Sede As Double
    Private C_Id As Double
    Private valida As Boolean
    Private C_funzione As String
    Private sql As String
    Private Cancella As Boolean
    Private PosStart1 As Double
    Private PosDgv1 As Double
    ''' <summary>
    ''' One SqlCommand instance is created per form and kept for the form's lifetime.
    ''' </summary>
    Private Command As SqlCommand = New SqlCommand
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' A finalizer call passes False, leaving managed components untouched.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' Base disposal runs in both cases, after the components.
        MyBase.Dispose(Disposing)
    End Sub
End Class
