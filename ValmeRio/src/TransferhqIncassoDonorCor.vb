' Windows Forms dialog class whose designer half declares the public controls and the private
' form-level values shared by the form's code. Option Strict Off allows late binding and implicit
' narrowing conversions in the class, while Option Explicit On still requires every variable to be
' declared.
Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TransferhqIncassoDonorCor
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls are Public, so other code can read and set them directly; WithEvents lets handlers
    ''' attach to their events through Handles clauses.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents NumerotransazioneIncasso As System.Windows.Forms.TextBox
    Public WithEvents Combo4 As System.Windows.Forms.TextBox
    Public WithEvents Combo7 As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
    Public WithEvents V_sede As System.Windows.Forms.TextBox
    Public WithEvents v_progetto As System.Windows.Forms.TextBox
    Public WithEvents v_Valuta As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents ContoAvereDonor As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox

	''' <summary>
	''' These fields last as long as the form instance, so a value set by one handler is still seen
	''' by later ones; numeric fields start at 0, Val_Data at Nothing and valida at False.
	''' </summary>
	Dim C_Progetto As Double
	Dim Id_conto As Double
	Dim C_ProgettoRendiconto As Double
	Dim C_sede_1 As Double
	Dim C_SedeCompetenza As Double
	Dim CassaLoco As Double 
	Dim Cassa As Double
	Dim Banca As Double
	Dim BancaLoco As Double
	Dim C_ContoInvio As Double
	Dim C_SedeAmm As Double
	Dim C_Contatto As Double
	Dim C_contobanca As Double
	Dim C_ContoDebito As Double
	Dim C_ContoDebitoAppoggio As Double
	Dim C_Valuta_2 As Double
	Dim valida As Boolean
	Dim Val_Data As String
	''' <summary>
	''' Decimal holds the rate in base ten, so it avoids the binary rounding a Double would carry
	''' into converted amounts.
	''' </summary>
	Dim xRate As Decimal

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call; on the finalizer path other managed
        ' objects must not be touched.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed on both paths, so it can still free its own resources.
        MyBase.Dispose(Disposing)
    End Sub
End Class
