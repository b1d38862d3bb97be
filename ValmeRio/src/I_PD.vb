' A Windows Forms window that holds a data table, two SQL commands and a set of False flags, and
' builds its designer controls when it is constructed.
Imports System.Data.SqlClient
Imports System.Math
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    Public WithEvents Command4 As System.Windows.Forms.Button
    ''' <summary>
    ''' WithEvents lets handlers declared with Handles Elenco receive this table's events.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents Label21 As System.Windows.Forms.Label

    Dim RACommand As New SqlCommand
    Dim BP24Command02 As New SqlCommand

    Dim TP1Done As Boolean = False
    Dim TP2Done As Boolean = False
    Dim TP3Done As Boolean = False
    Dim TP4Done As Boolean = False
    Dim TP5Done As Boolean = False
    Dim TP6Done As Boolean = False
    Dim TP7Done As Boolean = False
    Dim TP8Done As Boolean = False
    Dim TP9Done As Boolean = False
    Dim TP10Done As Boolean = False
    Dim TP11Done As Boolean = False
    Dim TP12Done As Boolean = False
    Dim TP13Done As Boolean = False

    Dim TP17Done As Boolean = False
    Dim TP20Done As Boolean = False

    Private Property ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Field and property initializers run before this constructor body, so the commands, flags and
    ''' status label already exist when InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
