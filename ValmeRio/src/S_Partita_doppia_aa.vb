' Partial form that declares its controls and private state and handles setup and teardown: the
' constructor runs the base Form constructor and then InitializeComponent, which must create the
' controls before anything uses them. Dispose releases the components container before handing
' over to the base class.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class S_Partita_doppia_aa
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, not during finalization, so managed
        ' components are released only in that case.
        If Disposing Then
            ' The container can be Nothing when no component needing it was created, so it is
            ' checked before use.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base class runs in both cases so that the form's own resources are always released.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses in this class bind to the control's events.
    ''' </summary>
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents SedeAmm As System.Windows.Forms.TextBox
    Public WithEvents CodiceValuta As System.Windows.Forms.TextBox
    Public WithEvents passaggio As System.Windows.Forms.TextBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Frame1 As GroupBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents Nr_record As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
#End Region
    ''' <summary>
    ''' These Double fields start at 0, the String fields at Nothing, and valida at False until code
    ''' assigns them.
    ''' </summary>
    Private C_Valuta As Double
    Private C_Conto As Double
    Private C_Contatto As Double
    Private C_IdGruppo_1 As String
    Private Stringa As String
    Private C_descrizione As String
    Private tblinput4 As String
    Private Tuttibi_1 As Double
    Private C_Idmacro As Double
    Private valida As Boolean
    Private Val_Data As String
End Class
