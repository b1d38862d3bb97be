Imports ADODB
Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents DcContattoR As System.Windows.Forms.ComboBox
	Public WithEvents Text1R As System.Windows.Forms.TextBox
	Public WithEvents Label34 As System.Windows.Forms.Label
	Public WithEvents Label35 As System.Windows.Forms.Label
	Public WithEvents Label36 As System.Windows.Forms.Label
	Public WithEvents EuroprelieviR As System.Windows.Forms.TextBox
	Public WithEvents DCProgettoR As System.Windows.Forms.ComboBox
	Public WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents DcContoR As System.Windows.Forms.ComboBox
    Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents Button4 As System.Windows.Forms.Button
	Public WithEvents Label38 As System.Windows.Forms.Label
	Public WithEvents S_EuroSelR As System.Windows.Forms.TextBox
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents Label21 As System.Windows.Forms.Label
#End Region
    ''' <summary>
    ''' Errors are suppressed, so if the update fails the form still loads with no message.
    ''' </summary>
    Private Sub Movimenti_Apertura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Runs on every load and replaces each null IdContatto in Partitadoppia with 0; rows that
        ' already have a value are left as they are.
        cn.Execute("Update Partitadoppia set IdContatto =0 where idcontatto is null")

    End Sub
    Private Sub Movimenti_Apertura_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' Any assignment that raises an error is skipped and the later resizing lines still run.
        On Error Resume Next
        ' The tab control tracks the form's size, for example a 600 by 800 form with the tab top
        ' at 50 gives a height of 505 and a width of 765.
        TabControl2.Height = Me.Height - TabControl2.Top - 45
        TabControl2.Width = Me.Width - 35
        ' The three grids share the same margins: tab width minus 19, and tab height minus the
        ' grid's own top minus 39.
        DataGrid1.Width = TabControl2.Width - 19
        DataGrid1.Height = TabControl2.Height - DataGrid1.Top - 39
        DataGridSaldi.Width = TabControl2.Width - 19
        DataGridSaldi.Height = TabControl2.Height - DataGridSaldi.Top - 39
        DataGridR.Width = TabControl2.Width - 19
        DataGridR.Height = TabControl2.Height - DataGridR.Top - 39

        Label21.Width = TabControl2.Width
        ' Only X, Y and Width are applied, so the zero height is ignored and the width set just
        ' above is replaced by the form's width.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        On Error Resume Next
    End Sub
    Private Sub Movimenti_Apertura_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        TreatForms.Back_Form()
    End Sub
End Class
