Option Strict On
Option Explicit On

Namespace My
    'The hidden VB6 main window main_Renamed is loaded first (its Load makes the C:\coge folders),
    'then the dialog NpwLogon runs the installation; closing the dialog ends the program.
    Partial Friend Class MyApplication
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Global.InstallaDataBaseSyvabex.main_Renamed.Show()
            Me.MainForm = Global.InstallaDataBaseSyvabex.NpwLogon
        End Sub
    End Class
End Namespace
