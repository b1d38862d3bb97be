' Declares a Windows Form's controls (four buttons, two text boxes, a grid and a status strip with
' a label) together with SQL data-access objects and many numeric code fields, all held at form
' level where every member of the class can read and change them.
Imports System.Windows.Forms.DataGridView
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Command4 As System.Windows.Forms.Button
    Friend WithEvents Command1 As System.Windows.Forms.Button
    Friend WithEvents Command2 As System.Windows.Forms.Button
    Friend WithEvents Command3 As System.Windows.Forms.Button
    Friend WithEvents Saldo_Banca3 As System.Windows.Forms.TextBox
    Friend WithEvents Saldo_Cassa3 As System.Windows.Forms.TextBox
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView

    Dim C_Sede As Double
    ''' <summary>
    ''' The adapter and data set start as Nothing and must be assigned before anything is filled or
    ''' updated through them.
    ''' </summary>
    Dim da As SqlDataAdapter
    Dim ds As DataSet
    Dim StringaCs As String
    Dim Command01 As SqlClient.SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid2 As String
    Dim valida As Boolean
    ''' <summary>
    ''' C_valuta is an Integer while C_valutaF is a Double, so moving a value between them needs a
    ''' conversion.
    ''' </summary>
    Dim C_valuta As Integer
    Dim C_Conto As Double
    Dim C_IdGruppo As Double
    Dim C_contoCp As Double
    Dim C_IdgruppoCp As Double
    Dim C_fornitoreCp As Double
    Dim C_Progetto As Double
    ''' <summary>
    ''' The As clause applies to each name in the list, so PP and P are both Double.
    ''' </summary>
    Dim PP, P As Double
    Dim Risposta As Boolean
    Dim C_Cassa As Double
    Dim C_ContoF As Double
    Dim C_ProgettoF As Double
    Dim C_SedeAmmF As Double
    Dim C_ContattoF As Double
    Dim C_Banca As Double
    Dim C_valutaF As Double
    Dim C_Transf As Double
    Dim C_Terzi As Double
    Dim NomeTabella As String
    Dim C_SedeAmm As Double
    Dim N_riga As Integer
    Dim PsLC1 As Double
    Dim PsTC1 As Double
    Dim PsLC2 As Double
    Dim PsTC2 As Double
    Dim N_rigaStampa As Integer
    ''' <summary>
    ''' N_BadgeCp holds text, while Id_BadgeCp below is a Double.
    ''' </summary>
    Dim N_BadgeCp As String
    Dim iii As Double
    Dim C_fornitore As Double
    Dim Id_BadgeCp As Double
    Dim pos As Integer
    Dim largo As Integer
    Dim largoInizio As Integer

    ''' <summary>
    ''' These are declared Private without WithEvents, so no Handles clause can bind to their
    ''' events.
    ''' </summary>
    Private statusStrip1 As System.Windows.Forms.StatusStrip
    Private filterStatusLabel As System.Windows.Forms.ToolStripStatusLabel
End Class
