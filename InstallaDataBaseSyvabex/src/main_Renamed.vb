' On form load, sets Database_in_sql and creates the folders backup, Cogedati, CogedatiHQ, sedi
' and Files under C:\coge\ through a Scripting.FileSystemObject. Each path is built from
' ApriDbSede.Stringa.
Option Compare Binary
Option Explicit On
Friend Class main_Renamed
	Inherits System.Windows.Forms.Form
	
	Dim Valore_ricerca As String
	Private Sub main_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Database_in_sql = True
        ' Resume Next lets each CreateFolder call fail, for example on a folder that already
        ' exists, without stopping the remaining calls.
        On Error Resume Next
        On Error Resume Next
        Fso = CreateObject("Scripting.FileSystemObject")

rit:    Dim NomeCartella As String

rit_nomecartella:
        ApriDbSede.Stringa = "backup"
        NomeCartella = "C:\coge\" & ApriDbSede.Stringa & "\"
        Fso.CreateFolder(NomeCartella)
        ApriDbSede.Stringa = "Cogedati"
        NomeCartella = "C:\coge\" & ApriDbSede.Stringa & "\"
        Fso.CreateFolder(NomeCartella)

        ApriDbSede.Stringa = "CogedatiHQ"
        NomeCartella = "C:\coge\" & ApriDbSede.Stringa & "\"
        Fso.CreateFolder(NomeCartella)

rit_nomecartellaFiles:
        ApriDbSede.Stringa = "sedi"
        NomeCartella = "C:\coge\" & ApriDbSede.Stringa & "\"
        Fso.CreateFolder(NomeCartella)

        ' ApriDbSede.Stringa is left holding "Files" after this handler ends.
        ApriDbSede.Stringa = "Files"
        NomeCartella = "C:\coge\" & ApriDbSede.Stringa & "\"
        Fso.CreateFolder(NomeCartella)
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrLabel:
        Resume Next

    End Sub

End Class
