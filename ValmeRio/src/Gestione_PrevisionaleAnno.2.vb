' Declares a Windows form's data-access objects, its controls and its construction and disposal
' steps. The controls are exposed with WithEvents so their events can be bound by Handles clauses.
' Construction runs the base Form constructor, then InitializeComponent. Disposal releases the
' components container only on an explicit Dispose call, and always passes on to the base class.
' Twelve month boxes, Mese0 to Mese11, sit beside total, quota and percentage boxes, but nothing
' here computes between them.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Friend Class Gestione_PrevisionaleAnno
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built when the field is initialized, before the constructor body runs, so it exists as an
    ''' empty table before any code fills it.
    ''' </summary>
    Dim DAttività As DataTable = New DataTable()
    ''' <summary>
    ''' Created with no connection or command text, so both must be set before the command is
    ''' executed.
    ''' </summary>
    Dim Command0t As SqlCommand = New SqlCommand()
    ''' <summary>
    ''' Public and built with the form, so other code can reach it; this declaration does not place
    ''' it on any strip.
    ''' </summary>
    Public ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")

#Region "Windows Form Designer generated code "
	''' <summary>
	''' MyBase.New must come first, so the Form is fully set up before InitializeComponent creates
	''' and attaches the controls.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call; during finalization managed objects
		' such as components must not be touched, so this branch is skipped.
		If Disposing Then
			' The container can be Nothing, and this check avoids a NullReferenceException in that
			' case.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Called outside both checks, so the base Form releases its own resources on either path.
		MyBase.Dispose(Disposing)
	End Sub
    ''' <summary>
    ''' WithEvents lets methods declared with Handles Command63.Click bind to this button, and
    ''' assigning a new button to the field moves those bindings to it.
    ''' </summary>
    Public WithEvents Command63 As System.Windows.Forms.Button
    Public WithEvents Command17 As System.Windows.Forms.Button
    Public WithEvents Command37 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Successivo As System.Windows.Forms.TextBox
    Public WithEvents Precedente As System.Windows.Forms.TextBox
    Public WithEvents TotaleAnno As System.Windows.Forms.TextBox
    Public WithEvents Mese11 As System.Windows.Forms.TextBox
    Public WithEvents Mese10 As System.Windows.Forms.TextBox
    Public WithEvents Mese9 As System.Windows.Forms.TextBox
    Public WithEvents Mese8 As System.Windows.Forms.TextBox
    Public WithEvents Mese7 As System.Windows.Forms.TextBox
    Public WithEvents Mese6 As System.Windows.Forms.TextBox
    Public WithEvents Mese5 As System.Windows.Forms.TextBox
    Public WithEvents Mese4 As System.Windows.Forms.TextBox
    Public WithEvents Mese3 As System.Windows.Forms.TextBox
    Public WithEvents Mese2 As System.Windows.Forms.TextBox
    Public WithEvents Mese1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The month boxes are numbered from 0 to 11, twelve in all, so a zero-based month index
    ''' matches the name suffix.
    ''' </summary>
    Public WithEvents Mese0 As System.Windows.Forms.TextBox
    Public WithEvents anno As System.Windows.Forms.TextBox
    Public WithEvents Tasso As System.Windows.Forms.TextBox
    Public WithEvents Combo5 As System.Windows.Forms.ComboBox
    Public WithEvents TotaleBudget As System.Windows.Forms.TextBox
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents QuotaLoco0 As System.Windows.Forms.TextBox
    Public WithEvents QuotaLoco1 As System.Windows.Forms.TextBox
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Quota6 As System.Windows.Forms.TextBox
    Public WithEvents Percen6 As System.Windows.Forms.TextBox
    Public WithEvents Percen5 As System.Windows.Forms.TextBox
    Public WithEvents Quota5 As System.Windows.Forms.TextBox
    Public WithEvents Percen4 As System.Windows.Forms.TextBox
    Public WithEvents Percen3 As System.Windows.Forms.TextBox
    Public WithEvents Percen2 As System.Windows.Forms.TextBox
    Public WithEvents Percen1 As System.Windows.Forms.TextBox
    Public WithEvents Percen0 As System.Windows.Forms.TextBox
    Public WithEvents Quota4 As System.Windows.Forms.TextBox
    Public WithEvents Quota3 As System.Windows.Forms.TextBox
    Public WithEvents Quota2 As System.Windows.Forms.TextBox
    Public WithEvents Quota1 As System.Windows.Forms.TextBox
    Public WithEvents Quota0 As System.Windows.Forms.TextBox
    Public WithEvents s_budget_attività As System.Windows.Forms.TextBox
    Public WithEvents s_budgetapproved As System.Windows.Forms.TextBox
    Public WithEvents Label30 As Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents revisione As System.Windows.Forms.TextBox
#End Region 
End Class
