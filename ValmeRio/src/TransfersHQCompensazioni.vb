' A designer-generated Windows Forms window declaring input controls (language and other combo
' boxes, a check box, text boxes for description, date, amounts and exchange rate, a button and a
' group box) plus private per-instance fields. The constructor builds the controls through
' InitializeComponent, and Dispose releases the designer's component container before the base
' form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TransfersHQCompensazioni
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The tooltip and controls are public so code outside the form can read or set them directly.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events with Handles clauses.
    ''' </summary>
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Combo7 As System.Windows.Forms.ComboBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox
    Public WithEvents Lifo As System.Windows.Forms.TextBox
    Public WithEvents NetTransferred As System.Windows.Forms.TextBox
    Public WithEvents AmountInCurrency As System.Windows.Forms.TextBox
    Public WithEvents ExchangeRate As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Command4 As System.Windows.Forms.Button
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Private fields keep state for each open form instance; most are Double values.
    ''' </summary>
    Dim C_ContoDiffC As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_idgruppo1 As Double
    Dim C_idgruppo2 As Double
    Dim C_idgruppo3 As Double
    Dim C_ContoTransfers As Double
    Dim C_ContoCompensazioni As Double
    Dim C_contobanca As Double
    Dim C_ValutaC As Double
    Dim C_sede_1 As Double
    Dim C_SedeC As Double
    Dim C_ContoSpese As Double
    Dim valida As Boolean
    Dim Condizione As String
    Dim C_contoTransitorio As Double
    ''' <summary>
    ''' These amounts use Decimal rather than Double, which avoids binary rounding in base-ten
    ''' arithmetic.
    ''' </summary>
    Dim C_Transferred As Decimal
    Dim C_received As Decimal
    Dim ValoreBanca As Decimal
    Dim C_bank As Decimal
    Dim C_SedeAmm As Double
    Dim C_SedeAmm1 As Double
    Dim Importo_cambiato As Double
    Dim Euro_Cambiato As Double
    Dim Parziale_cambiato As Double
    Dim Parziale_Euro_Cambiato As Double
    Dim rapporto As Double
    Dim Parziale As Double
    Dim DComodo As DateTime
    Dim C_progetto_Crendiconto_C As Double
    Dim C_idgruppo1_C As Double
    Dim C_idgruppo2_C As Double
    Dim C_idgruppo3_C As Double
    Dim C_SedeCompetenza_C As Double
    Dim C_ContoTransfers_C As Double
    Dim C_ContoBanca_C As Double
    Dim C_ContoSpese_C As Double
    Dim CC_Cassaloco_C As Double
    Dim CC_Bancaloco_C As Double
    Dim xRate_C As Decimal
    Dim C_ValutaSC As Double
    Dim C_Contatto As Double
    Dim Valore As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so the component container is
        ' released only then and not from finalization.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call always runs, even when there is no container to release.
        MyBase.Dispose(Disposing)
    End Sub
End Class
