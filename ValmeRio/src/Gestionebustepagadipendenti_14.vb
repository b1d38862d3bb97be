' Declares a Windows Forms window that keeps its text boxes, combo boxes, buttons, labels, group
' boxes and a radio button as public fields, alongside a form-level data table, a SQL command and
' a status-strip label. The constructor builds the form through the base constructor and
' InitializeComponent, and Dispose releases the component container before the base form cleans
' up. Option Strict Off allows late binding and implicit narrowing conversions throughout the
' class, such as assigning a text box's string value to a numeric variable.
Option Strict Off
Option Explicit On
Partial Friend Class Gestionebustepagadipendenti_14

    Inherits System.Windows.Forms.Form
#Disable Warning BC42105 ' Il valore restituito della funzione non è accessibile da qui
#Disable Warning BC42105 ' Il valore restituito della funzione non è accessibile da qui
	''' <summary>
	''' Created together with the form, so code elsewhere in the class can fill or read it without
	''' first checking it for Nothing.
	''' </summary>
	Dim Elenco As New DataTable
	''' <summary>
	''' A parameterless SqlCommand starts with no connection and no command text, so both must be
	''' set before it is executed.
	''' </summary>
	Dim Command01 As New SqlClient.SqlCommand 
#Disable Warning BC42105 ' Il valore restituito della funzione non è accessibile da qui
#Disable Warning BC42105 ' Il valore restituito della funzione non è accessibile da qui
	''' <summary>
	''' Created when the form is, but it appears on screen only once it is added to a status strip;
	''' the ampersand marks the mnemonic letter.
	''' </summary>
	Private ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
#Enable Warning BC42105 ' Il valore restituito della funzione non è accessibile da qui
#Enable Warning BC42105 ' Il valore restituito della funzione non è accessibile da qui

#Region "Codice generato da Progettazione Windows Form "
    ''' <summary>
    ''' InitializeComponent must run here, because the control fields below stay Nothing until
    ''' something assigns them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub
    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not when the finalizer
        ' runs.
        If Disposing Then
            ' The check avoids a NullReferenceException on a form that never created a component
            ' container.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs in every case and runs last, so the base form frees its own handle after the
        ' components are gone.
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses bind event handlers to these controls, and Public lets other
    ''' forms read and set them directly.
    ''' </summary>
    Public WithEvents ImpIrpef0 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef7 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef6 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef5 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef4 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef3 As System.Windows.Forms.TextBox
    Public WithEvents IrpefNetta As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef1 As System.Windows.Forms.TextBox
    Public WithEvents ImpIrpef2 As System.Windows.Forms.TextBox
    Public WithEvents Acconti As System.Windows.Forms.TextBox
    Public WithEvents AltreTrattenute As System.Windows.Forms.TextBox
    Public WithEvents NumeroTransazione As System.Windows.Forms.TextBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents NettoInBusta As System.Windows.Forms.TextBox
    Public WithEvents EmolumentoNetto As System.Windows.Forms.TextBox
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents ArrPrecedente As System.Windows.Forms.TextBox
    Public WithEvents ArrAttuale As System.Windows.Forms.TextBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents DataReport As System.Windows.Forms.TextBox
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents AltriFondiDipendente As System.Windows.Forms.TextBox
    Public WithEvents AltriFondiDatore As System.Windows.Forms.TextBox
    Public WithEvents TotaleAltriFondi As System.Windows.Forms.TextBox
    Public WithEvents ImponibileInail As System.Windows.Forms.TextBox
    Public WithEvents ImponibileInps As System.Windows.Forms.TextBox
    Public WithEvents InpsDipendente As System.Windows.Forms.TextBox
    Public WithEvents InpsDatore As System.Windows.Forms.TextBox
    Public WithEvents InpsTotale As System.Windows.Forms.TextBox
    Public WithEvents InailTotale As System.Windows.Forms.TextBox
    Public WithEvents InailDatore As System.Windows.Forms.TextBox
    Public WithEvents InailDipendente As System.Windows.Forms.TextBox
    Public WithEvents Emolumentolordo As System.Windows.Forms.TextBox
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
#End Region

End Class
