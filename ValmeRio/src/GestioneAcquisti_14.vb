' Windows Forms dialog that declares its input controls (a language combo box, a command button,
' radio buttons, text boxes and labels) along with class-level working fields. The constructor
' runs InitializeComponent before anything else, and Dispose releases the components container
' before handing off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class GestioneAcquisti_14
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As ToolTip
    ''' <summary>
    ''' WithEvents lets methods of this class attach to these controls through Handles clauses;
    ''' ToolTip1, declared without it, cannot be used that way.
    ''' </summary>
    Public WithEvents ComboLingua As ComboBox
    Public WithEvents Command7 As Button
    Public WithEvents Option10 As RadioButton
    Public WithEvents DataAcquisti As TextBox
    Public WithEvents Option11 As RadioButton
    Public WithEvents Option12 As RadioButton
    Public WithEvents Acconti2 As TextBox
    Public WithEvents Acconti1 As TextBox
    Public WithEvents S_budget As TextBox
    Public WithEvents Saldo1 As TextBox
    Public WithEvents DataReport As TextBox
    Public WithEvents CampoDes As TextBox
    Public WithEvents Ref_Nr As TextBox
    Public WithEvents Eurodepositi As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label1 As Label

    ''' <summary>
    ''' Class-level Dim fields are private and shared by every method of this form instance; numeric
    ''' ones start at zero.
    ''' </summary>
    Dim I_progetto As Double
    Dim C_SedeAmm As Double
    ''' <summary>
    ''' In VB.NET both iii and C_Contatto become Double, since As applies to each name in the list.
    ''' </summary>
    Dim iii, C_Contatto As Double
    Dim C_Conto As Integer
    Dim C_contoCp As Double
    Dim C_ContoCp1 As Double

    Dim C_contoCp2 As Double

    Dim c_conto1 As Integer
    Dim Cd_conto As Double
    Dim percentualeprogetto As Double
    Dim C_Valuta As Integer
    Dim C_spese As Integer, Cd_Progetto As Double
    Dim Cd_descrizione As String
    ''' <summary>
    ''' Stringa and sql are both String and start as Nothing.
    ''' </summary>
    Dim Stringa, sql As String
    Dim ImportoConVirgola As String
    Dim TipoCollaboratore As Double
    ''' <summary>
    ''' Starts as False until some method sets it.
    ''' </summary>
    Dim Errore_Dati As Boolean
    Dim collaboratore As String

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only when Disposing is True, meaning the call came from
        ' Dispose rather than from finalization.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base Form always releases its own resources.
        MyBase.Dispose(Disposing)
    End Sub
End Class
