' Zips a local database file with an external command-line zipper and mails the archive through
' Outlook to an address picked from a combo box. On load the form builds the source path under
' C:\Coge from global branch and company values, derives the archive path from it, and fills the
' address list from the indirizzomail table. The zip button deletes any old archive, launches the
' zipper and blocks until it exits. The send button checks the address, the archive path and the
' message, then goes through Timer1_Timer, which confirms the archive exists, before Invio_email
' builds and sends the mail. With no archive on disk the existence check stops the send.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class ZipAndEmail
	Inherits System.Windows.Forms.Form
	Dim NameToSearch As String
	Dim nomePATH As String
	Dim i As Integer
	Dim ii As Integer
	
	''' <summary>
	''' Declared with the ANSI alias; the startup and process structures go by reference so the call
	''' can fill pi with the new process and thread handles.
	''' </summary>
	Private Declare Function CreateProcess Lib "kernel32"  Alias "CreateProcessA"(ByVal lpApplicationName As String, ByVal lpCommandLine As String, ByRef lpProcessAttributes As Long, ByRef lpThreadAttributes As Long, ByVal bInheritHandles As Integer, ByVal dwCreationFlags As Integer, ByRef lpEnvironment As Long, ByVal lpCurrentDriectory As String, ByRef lpStartupInfo As STARTUPINFO, ByRef lpProcessInformation As PROCESS_INFORMATION) As Integer
	Private Declare Function OpenProcess Lib "kernel32.dll" (ByVal dwAccess As Integer, ByVal fInherit As Short, ByVal hObject As Integer) As Integer
    Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer
	Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
	Private Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
	''' <summary>
	''' As a signed Integer this is -1, which WaitForSingleObject treats as waiting with no timeout.
	''' </summary>
	Private Const INFINITE As Integer = &HFFFFFFFF
	Private Const SYNCHRONIZE As Integer = &H100000
	Private Const NORMAL_PRIORITY_CLASS As Integer = &H20
	Dim verofalso As Boolean
	Dim NomeFileOrigine As String
	Dim name1 As String
	''' <summary>
	''' Holds the value of the last committed combo selection; the KeyPress handler tests it to
	''' decide whether Enter or Tab moves on to the send button.
	''' </summary>
	Dim C_Sede As Double
	
	Private Structure PROCESS_INFORMATION
		Dim hProcess As Integer
		Dim hThread As Integer
		Dim dwProcessId As Integer
		Dim dwThreadId As Integer
	End Structure
	Private Structure STARTUPINFO
		Dim cb As Integer
		Dim lpReserved As String
		Dim lpDesktop As String
		Dim lpTitle As String
		Dim dwX As Integer
		Dim dwY As Integer
		Dim dwXSize As Integer
		Dim dwYSize As Integer
		Dim dwXCountChars As Integer
		Dim dwYCountChars As Integer
		Dim dwFillAttribute As Integer
		Dim dwflags As Integer
		Dim wShowWindow As Short
		Dim cbReserved2 As Short
		Dim lpReserved2 As Integer
		Dim hStdInput As Integer
		Dim hStdOutput As Integer
		Dim hStdError As Integer
	End Structure
	''' <summary>
	''' The wait cursor stays up for the whole zip, because Apri_winzip blocks the UI thread until
	''' the external process ends.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		Err.Clear()
        Apri_winzip()
		Err.Clear()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Err.Clear()
        ' Checks run in order: address, then archive path, then message text; when IsNt holds for
        ' Text1, focus goes to the message box and nothing is sent.
        If IsNt(DataCombo3.Text) Then
            MsgBox(S_MancaMail)
            Exit Sub
        End If
        If txtFileZippato.Text = "" Then
            MsgBox("Choose a  file", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If IsNt(Text1) Then
            Text1.Focus()
        Else
            Err.Clear()
            Timer1_Timer()
        End If
    End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	
	Private Sub ZipAndEmail_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormZipAndEmail()
		Dim Percorso As String = ""
		Err.Clear()
		Percorso = "C:\Coge"
		' Spaces are removed only from IdSedeGlobal and Nome_Azienda; for example Id_SedeGlobale
		' "1", IdSedeGlobal "A B", C_sede_Sql "2" and Nome_Azienda "My Co" give
		' C:\Coge\CoGeDati1AB2MyCoLoco.mdb.
		txtFileOrigine.Text = Percorso & "\CoGeDati" & Id_SedeGlobale & Replace(IdSedeGlobal, " ", "") & C_sede_Sql & Replace(Nome_Azienda, " ", "") & "Loco.mdb"
		txtFileOrigineHQ.Text = txtFileOrigine.Text
        ' Drops the last three characters and appends "zip", so ...Loco.mdb becomes ...Loco.zip;
        ' the source path needs a three-letter extension for this to hold.
        txtFileZippato.Text = Mid(txtFileOrigine.Text, 1, Len(txtFileOrigine.Text) - 3) & "zip"
        sql = "SELECT idautonumber, indirizzomail from indirizzomail where not indirizzomail is null order by indirizzomail"
        CaricaCB(DataCombo3, sql, "indirizzomail", "idAutonumber")

    End Sub
	Private Sub Apri_winzip()
		Dim NomeProgrammaImp As String
		Dim CmdLine As String
		
		Dim pi As PROCESS_INFORMATION
		Dim Sui As STARTUPINFO
		Dim ret As Object
		
		Err.Clear()
		Sui.cb = 0
		NomeProgrammaImp = "wzzip.exe"
		CmdLine = ""
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
		' From here errors are ignored, so Kill failing because no earlier archive exists does not
		' stop the zip.
		On Error Resume Next
        Kill(txtFileZippato.Text)
		
		' Program name, archive path and source path joined by spaces; with a null application
		' name CreateProcess takes the program from the start of this line.
		CmdLine = NomeProgrammaImp & " " & txtFileZippato.Text & "  " & txtFileOrigine.Text
		Err.Clear()
		Sui.cb = 0
		Sui.cbReserved2 = 0
		Sui.dwFillAttribute = 0
		Sui.dwflags = 0
		Sui.dwX = 0
		Sui.dwXCountChars = 0
		Sui.dwXSize = 0
		Sui.dwY = 0
		Sui.dwYCountChars = 0
		Sui.dwYSize = 0
		Sui.hStdError = 0
		Sui.hStdInput = 0
		Sui.hStdOutput = 0
		Sui.lpDesktop = ""
		Sui.lpReserved = ""
		Sui.lpReserved2 = ""
		Sui.lpTitle = ""
		Sui.wShowWindow = CShort(0)
		
		' CreateProcess returns as soon as the zip process starts, so the code waits here for it to
		' finish. The only later check is whether the zip file exists on disk.
		ret = CreateProcess(vbNullString, CmdLine, 0, 0, 1, NORMAL_PRIORITY_CLASS, 0, vbNullString, Sui, pi)
		' A nonzero return means the process started; only then is there a handle to wait on, and
		' both returned handles are closed after the wait.
		If ret <> 0 Then
			WaitForSingleObject(pi.hProcess, INFINITE)
			CloseHandle(pi.hThread)
			CloseHandle(pi.hProcess)
		End If
	End Sub
	
	Private Sub Timer1_Timer()
        ' Dir returns an empty string for a missing file, so a send with no archive stops here.
        If Dir(txtFileZippato.Text) = "" Then
            MsgBox("Nome del file di origine errato, ricontrollare !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Errore")
            Exit Sub
        End If
        If IsNt(DataCombo3.Text) Then
            MsgBox(S_MancaMail)
            Exit Sub
        End If
        ' Once a send starts the archive path box stays disabled for the rest of the form's life,
        ' fixing the path that is mailed.
        txtFileZippato.Enabled = False
        NomeFileOrigine = txtFileZippato.Text
        name1 = txtFileZippato.Text
		
		Invio_email()
	End Sub
	
	Private Sub Invio_email()
		Dim olApp As Microsoft.Office.Interop.Outlook.Application
		Dim olNewMessage As Object
        ' This instance is replaced below by CreateObject, which runs under the error handler so a
        ' failure there is reported.
        olApp = New Microsoft.Office.Interop.Outlook.Application
        On Error Resume Next
        If IsNt(DataCombo3.Text) Then
            MsgBox(S_MancaMail)
            Exit Sub
        End If
		'Se si verifica un errore
        On Error GoTo Err_Handler
		'crea riferimento a Microsoft Outlook
		olApp = CreateObject("Outlook.Application")
		' Read again from the text box, so the mailed path is whatever the box holds at send time.
		name1 = txtFileZippato.Text
		'Crea un nuovo oggetto MailItem
		olNewMessage = olApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
		
		'aggiunge un destinatario al messaggio
		olNewMessage.Recipients.Add(DataCombo3.Text)
		'imposta l'oggetto
        olNewMessage.Subject = "Book keeping attached file to HQ "
		
		'aggiunge u messaggio di avviso all'e-mail
        olNewMessage.Body = Text1.Text & vbCrLf & name1
		
		
		'aggiunge un allegato
        olNewMessage.Attachments.Add(name1)
		'invia l'e-mail
        olNewMessage.Send()
		
		'chiude e ripulisce l'oggetto
        olNewMessage = Nothing
		
		
		'Output di un messaggio di completamento
		MsgBox(S_Done, MsgBoxStyle.Information)
		Exit Sub
		
' Any failing statement after this point stops the send and the error is shown.
Err_Handler:
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
	End Sub
	
	Private Sub ZipAndEmail_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        ' The selected value is stored as a Double in C_Sede, and the displayed address is copied
        ' back into the text, which the send checks read.
        C_Sede = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Command2.Focus()
    End Sub

    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        ' Selecting all text on entry lets typing replace the current address.
        DataCombo3.Select(0, Len(DataCombo3.Text))
    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        ' Character 13 is Enter and 9 is Tab.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_Sede) Then
                Command2.Focus()
            End If
        End If
    End Sub

    Private Sub TraduciFormZipAndEmail()
        On Error Resume Next
        ' Any language code other than EN, ES, PO or FR falls to the Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                Command2.Text = "Send file"
                Label1.Text = "Message"
                Label2.Text = "Local File"
                Label21.Text = "Zip and E-mail DataBase"
                Label4.Text = "Origin"
                Label5.Text = "Address"
            Case "ES"
                Command2.Text = "Enviar archivo"
                Label1.Text = "Mensaje"
                Label2.Text = "File"
                Label21.Text = "Zip y E-mail DataBase"
                Label4.Text = "Origen"
                Label5.Text = "Dirección"
            Case "PO"
                Command2.Text = "Enviar arquivo"
                Label1.Text = "Mensagem"
                Label2.Text = "File"
                Label21.Text = "Zip e E-mail DataBase"
                Label4.Text = "Origem"
                Label5.Text = "Endereço"
            Case "FR"
                Command2.Text = "Envoyer le fichier"
                Label1.Text = "Mensaje"
                Label2.Text = "File"
                Label21.Text = "Zip ET E-mail DataBase"
                Label4.Text = "Origine"
                Label5.Text = "Adresse"
            Case Else
                Command2.Text = "Invia File"
                Label1.Text = "Messaggio"
                Label2.Text = "File locale"
                Label21.Text = "Zip and E-mail DataBase"
                Label4.Text = "Origine"
                Label5.Text = "Indirizzo"
        End Select
    End Sub
End Class
