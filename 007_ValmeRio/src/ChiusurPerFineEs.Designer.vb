Imports System.Data.SqlClient
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Button2CCG As System.Windows.Forms.Button
    Public WithEvents DataTransazione As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents Righe As New System.Data.DataTable
    Public WithEvents RigheOaO As New System.Data.DataTable
    Public WithEvents ProgressBar1 As ProgressBar
    Public WithEvents DcProgettoL As ComboBox
    Public WithEvents DCSede As ComboBox
    Public WithEvents Label8 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label21 As Label
    Public WithEvents RigheDTR As New DataTable

    Dim CommandCCG, Command4 As New SqlCommand
    Private Property ShowAllLabel As New ToolStripStatusLabel("Show &All")
    Dim Command01 As New SqlCommand
    Dim CommandCEvdarex As New SqlCommand
    Dim Command05 As New SqlCommand
    Dim Command01GV As New SqlCommand
    Dim CommandCPO As New SqlCommand
    Dim Command01RR As New SqlCommand
    Dim CommandDCPO As New SqlCommand
    Dim CommandCPr_Cr As New SqlCommand
    Dim CommandCaONG As New SqlCommand
    Dim CommandSede As New SqlCommand
End Class
