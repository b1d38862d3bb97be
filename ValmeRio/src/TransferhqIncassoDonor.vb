' A Windows Forms dialog whose designer-generated half declares its controls and a set of private
' working fields. The controls are public `WithEvents` fields, so other code can reach them
' directly and handlers can bind to them with `Handles` clauses. The numeric, flag, text and rate
' fields are private state for the form's own code. `Dispose` frees the component container before
' handing off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TransferhqIncassoDonor
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared without `WithEvents`, so no `Handles` clause can bind to this field's events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' `WithEvents` rebinds any `Handles` handlers whenever a new control is assigned to this
    ''' field.
    ''' </summary>
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents NumerotransazioneIncasso As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
    Public WithEvents V_sede As System.Windows.Forms.TextBox
    Public WithEvents v_progetto As System.Windows.Forms.TextBox
    Public WithEvents v_Valuta As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents ContoAvereDonor As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem2 As System.Windows.Forms.ComboBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents grossbirr As System.Windows.Forms.TextBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents NetTransferred As System.Windows.Forms.TextBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' These `Double` fields start at zero until the form's code assigns them.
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
    Dim C_ContoTransfers As Double
    Dim C_ContoInvio As Double
    Dim C_SedeAmm As Double
    Dim C_Contatto As Double
    Dim C_contobanca As Double
    Dim C_ContoDebito As Double
    Dim C_ContoDebitoAppoggio As Double
    Dim C_Valuta_2 As Double
    ''' <summary>
    ''' A `Boolean` field starts as `False`.
    ''' </summary>
    Dim valida As Boolean
    Dim Val_Data As String
    ''' <summary>
    ''' A `Decimal` keeps exact base-ten digits, so a rate such as 0.1 adds without binary rounding
    ''' drift.
    ''' </summary>
    Dim xRate As Decimal

    ''' <summary>
    ''' Every control field is `Nothing` until `InitializeComponent` runs, so other setup belongs
    ''' after that call.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is `True` on an explicit `Dispose` call and `False` from the finalizer, where
        ' managed objects must not be touched.
        If Disposing Then
            ' The container may never have been created, so it is checked for `Nothing` first.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form always releases its handle.
        MyBase.Dispose(Disposing)
    End Sub
End Class
