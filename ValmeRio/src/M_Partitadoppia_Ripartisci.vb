' Holds the designer-side half of a Windows Forms form. It declares the form's radio buttons, text
' boxes and tooltip, a DataTable and a SqlCommand, and many numeric, string and date fields that
' act as state shared across the form's code. The constructor runs InitializeComponent first, and
' Dispose releases the components container before handing off to the base Form.
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class M_Partitadoppia_Ripartisci
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, so assigning a new instance to the
    ''' field moves the handlers onto it.
    ''' </summary>
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents S_budget As System.Windows.Forms.TextBox
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Friend WithEvents ProgettoOrigine As System.Windows.Forms.TextBox
    Friend WithEvents Text2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Created at field initialization, so the table exists before InitializeComponent runs.
    ''' </summary>
    Public WithEvents Elenco_tmp As New System.Data.DataTable

    Dim C_SedeAmm As Double
    ''' <summary>
    ''' Created empty here, with no connection or command text set.
    ''' </summary>
    Dim Command01 As New System.Data.SqlClient.SqlCommand

    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Dim C_sedeAmmOrigine As Double
    Dim N_Origine As Double
    Dim ImportoConVirgola As String
    Dim Visualizzazione As Boolean
    Dim Totale As Double
    Dim ImportoDaRipartire As Double
    Dim Totale_euro As Double
    Dim Stringa_sql As String
    Dim N_riga As Double
    Dim P As Double
    Dim PP As Double
    Dim Non_Possibile As Boolean
    ''' <summary>
    ''' All three names in this Dim are Decimal, unlike most numeric fields here, which are Double.
    ''' </summary>
    Dim SedeDare, SedeAvere, LocaleDare As Decimal
    Dim C_Donor As Double
    Dim LocaleAvere As Decimal
    Dim C_Sede As Double
    Dim C_SedeC As Double
    Dim C_Badge As String
    Dim C_IdGruppo As Double
    Dim C_Idmacro As Double
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim DataComodo As Date
    Dim C_Valuta As Double
    Dim C_Progetto As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_SedeCompetenzaOrigine As Double
    Dim C_IdGruppoOrigine As Double
    Dim C_IdmacroOrigine As Double
    Dim C_ContoOrigine As Double
    Dim C_contattoOrigine As Double
    Dim C_ValutaOrigine As Double
    Dim C_progettorendicontoOrigine As Double
    Dim C_IdGruppoTransitorio As Double
    Dim C_contoTransitorio As Double
    Dim C_progettoOrigine As Double
    Dim iii As Double
    Dim C_descrizione As String
    Dim Passi As Double
    Dim Absolute_Positione As Decimal

    ''' <summary>
    ''' The ampersand marks the following letter as the label's mnemonic.
    ''' </summary>
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base cleanup runs in both cases.
        MyBase.Dispose(Disposing)
    End Sub

End Class
