Imports System.IO
Imports System.Windows.Forms.Application
Imports Microsoft.Office.Interop.Access
Module GestioneAccess

    Public OAccess As System.Windows.Forms.Application

    Public Sub AccessReport(ByRef FileMDB As String, ByRef NomeReport As String, ByRef Modalità As Short)
        'stringa di report da utilizzare : riep02Vendite
        'stringa file mdb da utilizzare  : NPW32GEN.MDB  (nella cartella P32)

        '        accesso.acViewDesign = 0
        'accesso.acViewNormal = 1
        'accesso.acViewPreview = 2

        'FileMDB e NomeReportnp devono essere passati anche con il percorso
        'es. FileMDB = "c:\temp\dati.mdb"
        '    NomeReport= "c:\Temp\Report1.rpt"

        Dim accesso As New Microsoft.Office.Interop.Access.Application

        ' CreateObject runs only when New made no instance; if it fails, the error is skipped.
        On Error Resume Next
        If accesso Is Nothing Then accesso = CreateObject("Access.Application")

        ' From here any failure jumps to Errore, so callers get a message box, never an exception.
        On Error GoTo Errore


        accesso.OpenCurrentDatabase(FileMDB)
        accesso.Visible = True
        ' View is always 2, print preview, whatever Modalità holds.
        accesso.DoCmd.OpenReport(NomeReport, 2)
        ' Maximize acts on the active window, so it must come after OpenReport.
        accesso.DoCmd.Maximize()

        Dim r As Microsoft.Office.Interop.Access.Report
        r = accesso.Screen.ActiveReport

        Exit Sub
Errore:
        MsgBox(Err().Description)
    End Sub

    Public Sub AccessReportFatture(ByRef FileMDB As String, ByRef NomeReport As String, ByRef Modalità As Short)
        'riep02Vendite
        Dim accesso As New Microsoft.Office.Interop.Access.Application

        On Error Resume Next
        If accesso Is Nothing Then accesso = CreateObject("Access.Application")

        On Error GoTo Errore


        accesso.OpenCurrentDatabase(FileMDB)
        accesso.Visible = True
        ' Modalità goes straight through as the view: 0 design, 1 normal, 2 preview.
        accesso.DoCmd.OpenReport(NomeReport, Modalità)
        accesso.DoCmd.Maximize()

        Dim r As Microsoft.Office.Interop.Access.Report

        r = accesso.Screen.ActiveReport
        r.Visible = True
        Exit Sub
Errore:

        MsgBox(Err().Description)

    End Sub

End Module
