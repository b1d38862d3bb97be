' Partial Windows Forms dialog class that declares the form's controls and a set of private
' numeric, decimal, date and string fields that every member of the class shares across the form's
' lifetime. The constructor builds the controls through InitializeComponent, and the Dispose
' override releases the components container before handing off to the base form's disposal.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container for components created by the designer; it stays Nothing until something assigns
    ''' it, which is why Dispose checks it before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Declaring controls WithEvents lets other members of the class attach handlers with Handles
    ''' clauses.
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
    Friend WithEvents Command4 As System.Windows.Forms.Button
    Friend WithEvents Frame4 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Form-level working state: most fields are Double, while the transfer and bank amounts and
    ''' xRate_C are Decimal.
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
    Dim i As Double 'Variabile di Comodo 
    Dim C_SedeC As Double
    Dim C_ContoSpese As Double
    Dim valida As Boolean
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
    Dim DComodo As Date
    Dim C_progetto_Crendiconto_C As Double
    Dim C_idgruppo1_C As Double
    Dim C_idgruppo2_C As Double
    Dim C_idgruppo3_C As Double
    Dim C_SedeCompetenza_C As Double
    Dim C_ContoBanca_C As Double
    Dim C_ContoSpese_C As Double
    Dim CC_Cassaloco_C As Double
    Dim CC_Bancaloco_C As Double
    Dim xRate_C As Decimal
    Dim C_ValutaSC As Double
    Dim C_Contatto As Double
    Dim Valore As String

    ''' <summary>
    ''' InitializeComponent must run here, before any control field is read, or those fields remain
    ''' Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so managed components are released
        ' only on that path and not during finalization.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Form cleanup runs on both paths, whatever the value of Disposing.
        MyBase.Dispose(Disposing)
    End Sub
End Class
