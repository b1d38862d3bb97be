' Holds the form-level state of a partial form class: controls exposed WithEvents so handlers
' elsewhere in the class can attach, grid combo columns each sitting beside a DataTable and
' BindingSource, two integer counters and five SQL commands. The constructor builds the controls,
' and Dispose releases the component container before the base form cleans up.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes


Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form

    Public WithEvents DCProgetti As ComboBox
    Public WithEvents Label6 As Label
    Public WithEvents Command8 As Button
    Public WithEvents CommandClose As Button
    Public WithEvents Label3 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Data_report As TextBox
    Public WithEvents ComboSedeAmm As ComboBox
    Public WithEvents Label22 As Label
    Public WithEvents Data As TextBox
    Public WithEvents ComboSede As ComboBox
    Public WithEvents Label1 As Label
    Public WithEvents DcContatti As ComboBox
    Public WithEvents Label5 As Label
    Public WithEvents TFatt As TextBox
    Public WithEvents Label7 As Label
    Public WithEvents DataDoc As TextBox

    Dim ColBLine As New System.Windows.Forms.DataGridViewComboBoxColumn
    Dim ColBLineD As New System.Windows.Forms.DataGridViewComboBoxColumn
    Dim ColTipoIva As New System.Windows.Forms.DataGridViewComboBoxColumn

    Dim DtBLine As New DataTable
    Dim DtTipoIva As New DataTable


    Dim BsBLine As New BindingSource
    Dim BsTipoIva As New BindingSource

    Dim ColBadge As New System.Windows.Forms.DataGridViewComboBoxColumn
    Dim DtBadge As New DataTable
    Dim BsBadge As New BindingSource


    Dim F As Integer = 0
    Dim FI As Integer = 0
    ''' <summary>
    ''' These commands are created once per form instance, so any text or parameters set on them
    ''' persist between uses unless reset.
    ''' </summary>
    Dim Command01 As New SqlClient.SqlCommand
    Dim Command02 As New SqlClient.SqlCommand
    Dim Command03 As New SqlClient.SqlCommand
    Dim Command05 As New SqlClient.SqlCommand
    Dim Command06 As New SqlClient.SqlCommand

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally ensures the base form is disposed even if releasing components throws;
        ' components is released only when disposing is True, not from finalization.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
