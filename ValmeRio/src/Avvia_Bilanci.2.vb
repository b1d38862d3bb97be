' Holds the designer-managed part of a Windows Forms form. The constructor builds the controls
' through InitializeComponent, and Dispose releases the components container before the base form.
' The fields hold the form's labels, combo boxes, text boxes, check boxes, tab pages, buttons and
' progress bar, plus a DataTable and a SqlCommand that are created with each instance.
Imports System.Data.SqlClient
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        ' The base Form is constructed first, and only then does InitializeComponent create and
        ' attach the controls declared below.
        MyBase.New()
        InitializeComponent()
    End Sub
    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, so owned components are not touched
        ' when the runtime finalizes the form.
        If Disposing Then
            ' The container can be Nothing if no container-owned components were created, and this
            ' check avoids a NullReferenceException.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base form is released last in both paths.
        MyBase.Dispose(Disposing)
    End Sub
    'Richiesto da Progettazione Windows Form

    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' The table is created with the form, so it starts empty rather than Nothing.
    ''' </summary>
    Public WithEvents AdcSedi As DataTable = New DataTable
    Public WithEvents Etichetta8 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents LblSoloLoco As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents DcAreaBil As System.Windows.Forms.ComboBox
    Public WithEvents DCDonor As System.Windows.Forms.ComboBox
    Public WithEvents DCStato As System.Windows.Forms.ComboBox
    Public WithEvents DataProgetto As System.Windows.Forms.ComboBox
    Public WithEvents DataSede As System.Windows.Forms.ComboBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Check7 As System.Windows.Forms.CheckBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Command37 As System.Windows.Forms.Button
    Public WithEvents Command35 As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As TabControl
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Label21 As Label
#End Region

    ''' <summary>
    ''' A single command object is created per form instance and shared by all code in this class.
    ''' </summary>
    Dim Command As SqlCommand = New SqlCommand

    ''' <summary>
    ''' In ToolStrip item text, the '&amp;' acts as a mnemonic prefix rather than showing as a
    ''' literal character.
    ''' </summary>
    Private Property ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

End Class
