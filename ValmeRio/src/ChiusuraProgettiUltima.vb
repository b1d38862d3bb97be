' Partial Windows Forms form whose constructor runs the designer setup and whose Dispose override
' releases the designer component container. Fields keep per-instance state: SQL commands,
' positions, export strings, Double and Decimal amounts, dates and a status-bar label.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ChiusuraProgettiUltima
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers, such as the SQL commands and ShowAllLabel, run before this body, so they
    ''' already exist when InitializeComponent runs.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization, when other managed objects may already be gone.
        If disposing Then
            ' The container stays Nothing when the form holds no components that need disposal, so
            ' this check prevents a null reference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whatever disposing is, so the base Form always releases its own handle and
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Dim ImportoConVirgola As String
    Dim Command03 As New SqlClient.SqlCommand
    Dim PosDgv3, PosStart3 As Integer
    Dim StringaExportDataGrid3 As String
    Dim Command01 As New SqlClient.SqlCommand
    Dim PosDgv1, PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Dim Command05 As New SqlClient.SqlCommand
    Dim PosDgv5, PosStart5 As Integer
    Dim StringaExportDataGrid5 As String
    Dim C_Progetto, C_ContoDonor, C_ContoOng, C_ContoPL As Double
    Dim C_ContoAltriF As Double
    Dim C_ContoTerzi, C_ContattoDonor, C_ContattoPl, C_ContattoTerzi As Double
    Dim Posizione_datagrid_1 As Double
    Dim valida As Boolean
    Dim Val_Data As String
    Dim NomeTabella As String
    Dim DateStart As Date
    Dim DataComodo As Date
    Dim TempConto As Integer
    Dim SpeseTerziEuro As Decimal
    Dim SpeseFOngEuro As Decimal
    Dim SpesePartnerEuro As Decimal
    Dim SpeseDonorEuro As Decimal
    Dim TotaleSpeseEuro As Decimal
    Dim SpeseOngEuro As Decimal
    Dim ControlloImporto As Decimal
    Dim RegTerziEuro As Decimal
    Dim RegDonorEuro As Decimal
    Dim TotaleRegEuro As Decimal
    Dim RegOngEuro As Decimal
    Dim RegControlloImporto As Decimal
    Dim C_ProC As Double '  Conto proporionale   ( ricavi - costi )
    Dim C_ProDonorC As Double '  Conto proporionale Donor  ( ricavi - costi )
    Dim C_ProOngC As Double '  Conto proporionale   ( ricavi - costi )
    Dim C_ProTerziC As Double '  Conto proporionale   ( ricavi - costi )
    Dim C_Pro As Double
    Dim N_revisione As Integer
    Dim C_ProDonor As Double
    Dim C_ProDonorChiuso As Double
    Dim C_ProOng As Double
    Dim C_ProTerzi As Double
    Dim C_CreDonor As Double
    Dim C_CreDonorChiuso As Double
    Dim C_CreOng As Double
    Dim C_CreTerzi As Double

    Dim DataComodoFine As Date
    Dim DataComodoFine1 As Date
    Dim Mastro2 As Double

    ''' <summary>
    ''' WithEvents lets handlers attach with a Handles clause; the ampersand marks A as the label's
    ''' mnemonic.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

End Class
