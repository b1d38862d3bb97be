' Windows Forms form holding shared state for its other partial parts: public DataTables,
' SqlCommand objects, export strings, grid position counters and numeric identifiers kept as
' Doubles. The constructor runs InitializeComponent, and Dispose releases the components container
' before deferring to the base form.
Imports System.Data.SqlClient
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Avvio_Sitgen
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' These DataTables are created as fields, so they are never Nothing once the form exists, even
    ''' before InitializeComponent runs.
    ''' </summary>
    Public WithEvents tipo_anagrafica As New System.Data.DataTable
    Public WithEvents elenco As New System.Data.DataTable
    Public WithEvents tabella_conti_utili As New System.Data.DataTable
    Public WithEvents tipo_anagr As New System.Data.DataTable
    Public WithEvents ContiIva As New System.Data.DataTable
    Public WithEvents elencoP As New System.Data.DataTable

    Dim C_tabellacontiutili As Double

    ''' <summary>
    ''' Each SqlCommand here starts with no connection or text set.
    ''' </summary>
    Dim Command0e As New SqlCommand
    Dim StringaExportDataGridPersonale As String

    Dim Command01 As New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String

    Dim Command04 As New SqlCommand
    Dim PosDgv4 As Integer
    Dim PosStart4 As Integer
    Dim StringaExportDataGrid4 As String

    Dim Command02 As New SqlCommand
    Dim StringaExportDataGrid2 As String

    Dim C_tabellacontiutili_1 As Double
    Dim C_contochiusura As Double
    Dim C_tipoanagrafica As Double

    Dim OrigineDatiConti As Double
    Dim i As Short
    Dim id_tabella As Double
    Dim C_TraIva As Double
    Dim sql As String
    Dim Absolute_pos As Integer
    Dim Absolute_Position As Integer
    Dim C_Conto As Double
    Dim C_fornitore As Double
    Dim N_riga As Double

    Dim valore As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components are released only on explicit disposal, not during finalization.
        If Disposing Then
            ' components stays Nothing when the designer added no components.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed last on both paths.
        MyBase.Dispose(Disposing)
    End Sub
End Class
