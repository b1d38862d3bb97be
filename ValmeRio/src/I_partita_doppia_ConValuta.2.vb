' Keeps a data table, a SQL command and a status label as form fields, and builds the designer
' controls when the form is created.
Imports System.Data.SqlClient

Partial Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form
    Dim Elenco As New System.Data.DataTable
    Dim Command02 As New SqlCommand
    Dim ShowAllLabel As New ToolStripStatusLabel("Show &All")

#Region "Codice generato da Progettazione Windows Form "
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		' The base Form constructor runs first, so InitializeComponent adds its controls to an
		' already constructed form.
		MyBase.New()
		'Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()
	End Sub
#End Region
End Class
