' Designer half of a Windows Forms dialog: it declares the dialog's controls as public or friend
' fields, and private Double, Decimal, Date and Boolean fields that hold per-form state. The
' constructor runs InitializeComponent to build the controls. Dispose releases the components
' container and then hands off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handlers in this class attach through Handles clauses, and assigning a new
    ''' control to the field moves those handlers to it.
    ''' </summary>
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Combo7 As System.Windows.Forms.ComboBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents Lifo As System.Windows.Forms.TextBox
    Public WithEvents NetTransferred As System.Windows.Forms.TextBox
    Public WithEvents AmountInCurrency As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Command4 As System.Windows.Forms.Button
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox

    Private C_ContoDiffC As Double
    Private C_ProgettoRendiconto As Double
    Private C_idgruppo1 As Double
    Private C_idgruppo2 As Double
    Private C_idgruppo3 As Double
    Private C_ContoTransfers As Double
    Private C_contobanca As Double
    Private C_ValutaC As Double
    Private C_SedeC As Double
    Private C_ContoSpese As Double
    ''' <summary>
    ''' Inside a class, Dim with no modifier declares a Private field, so valida, xRate_C,
    ''' C_ValutaSC and C_Contatto are as private as the fields around them.
    ''' </summary>
    Dim valida As Boolean
    Private C_Transferred As Decimal
    Private C_received As Decimal
    Private C_bank As Decimal
    Private C_SedeAmm As Double
    Private C_SedeAmm1 As Double
    Private Sede_PassaggioT As Double
    Private Importo_cambiato As Double
    Private Parziale_Euro_Cambiato As Double
    Private salvataggio_pn As Boolean
    Private DComodo As Date
    Private C_progetto_Crendiconto_C As Double
    Private C_idgruppo1_C As Double
    Private C_idgruppo2_C As Double
    Private C_idgruppo3_C As Double
    Private C_SedeCompetenza_C As Double
    Private C_ContoBanca_C As Double
    Private C_ContoSpese_C As Double
    Private CC_Cassaloco_C As Double
    Private CC_Bancaloco_C As Double
    Dim xRate_C As Decimal
    Dim C_ValutaSC As Double
    Dim C_Contatto As Double

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization.
        If disposing Then
            ' components may be Nothing, so it is checked before disposing.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs in every case so the form's own resources are freed.
        MyBase.Dispose(disposing)
    End Sub

End Class
