' Designer-side part of a Windows Forms form that holds its buttons, label, data tables, SQL
' commands and a status-bar label; the constructor calls InitializeComponent, and Dispose frees
' the designer component container before the base form.
Partial Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form

    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Label21 As System.Windows.Forms.Label

    Private DataTableDescStato As New DataTable
    Private DataTableMain As New DataTable

    Private Command01 As New SqlClient.SqlCommand
    Private Command03 As New SqlClient.SqlCommand

    Private Command02 As New SqlClient.SqlCommand

    Private Fatto As Boolean = False

    Private Property ShowAllLabel As New ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            ' components stays Nothing when no designer component was added, so the check avoids a
            ' null call.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether or not Disposing is set.
        MyBase.Dispose(Disposing)
    End Sub

End Class
