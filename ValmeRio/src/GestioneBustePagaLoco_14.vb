' Declares the form's tool tip, two radio buttons, four text boxes and private fields for codes,
' amounts, SQL text and two six-slot integer arrays; the constructor runs InitializeComponent, and
' Dispose releases the components container before the base form cleans up.
Imports System.Math
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class GestioneBustePagaLoco_14
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls; ToolTip1 lacks it, so Handles
    ''' clauses cannot target it.
    ''' </summary>
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents IrpefLorda As System.Windows.Forms.TextBox
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox

    Dim C_SedeAmm As Double
    Dim C_Contatto As Double
    Dim C_Conto As Integer
    Dim C_contoCp As Double
    Dim c_conto1 As Integer
    Dim Cd_conto As Double
    Dim percentualeprogetto As Decimal
    Dim C_Valuta As Double
    Dim C_spese As Double
    Dim C_Irpef As Double
    Dim TipoAnagrafica As Integer
    Dim Cd_Progetto As Double
    Dim Cd_descrizione As String
    Dim C_Personalizza As Boolean
    Dim Id_busta_dettaglio As Double
    Dim Stringa As String
    Dim sql As String
    Dim ImportoConVirgola As String
    Dim TipoCollaboratore As Double
    Dim Errore_Dati As Boolean
    Dim collaboratore As String
    Dim Controlli As Integer
    ''' <summary>
    ''' ArrOneri(5) allocates indexes 0 to 5, so each array holds six integers, all zero until
    ''' assigned.
    ''' </summary>
    Dim ArrOneri(5) As Integer 'passa Array con gli oneri 
    Dim ArrOneriOng(5) As Integer 'passa Array con gli oneri 
    Dim iii As Double
    Dim C_Fornitore As Double

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on explicit disposal; under finalization Disposing is False
        ' and they are skipped.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths, so the base form always cleans up.
        MyBase.Dispose(Disposing)
    End Sub
End Class
