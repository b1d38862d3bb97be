' Declares a Windows Forms form with grid combo-box columns, each paired with a DataTable and a
' BindingSource, two integer fields that start at zero, and five SQL Server command objects
' created with the form. Its constructor builds the designer controls, and its Dispose override
' releases the designer components.
Imports System.Data.SqlClient

Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form

    Private ColBLine As New DataGridViewComboBoxColumn
    Private ColBLineD As New DataGridViewComboBoxColumn
    Private ColTipoIva As New DataGridViewComboBoxColumn
    Private DtBLine As New DataTable
    Private DtTipoIva As New DataTable
    Private BsBLine As New BindingSource
    Private BsTipoIva As New BindingSource

    Private ColBadge As New DataGridViewComboBoxColumn
    Private DtBadge As New DataTable
    Private BsBadge As New BindingSource

    Private F As Integer = 0
    Private FI As Integer = 0

    Private Command01 As New SqlCommand
    Private Command02 As New SqlCommand
    Private Command03 As New SqlCommand
    Private Command05 As New SqlCommand
    Private Command06 As New SqlCommand

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before anything uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose, not on a finalizer pass.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs inside Finally so the base form still disposes even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
