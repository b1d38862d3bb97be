''' <summary>
''' Builds a mailto URI from recipient, copy, blind copy, subject, body and attachment name, then
''' passes it to ShellExecute so the default mail client opens a prefilled message. SendEmail
''' returns True only when ShellExecute reports success; a runtime error shows its description in a
''' message box and returns False.
''' </summary>
Module ApriOutlook
    ''' <summary>
    ''' This is the ANSI ShellExecute. A return value above 32 means the open succeeded, and a show
    ''' command of 2 opens the window minimized.
    ''' </summary>
    Private Declare Function ShellExecute Lib "SHELL32" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Public Function SendEmail(ByRef hWnd As Integer, ByRef sTo As String, Optional ByRef sCc As String = "", Optional ByRef sCcn As String = "", Optional ByRef sSubject As String = "", Optional ByRef sBody As String = "", Optional ByRef NomeAttach As String = "") As Boolean
        SendEmail = False
        On Error GoTo ErrorH

        Dim sFullMail As String
        ' Creo la stringa completa (mailto:xxx@xxx?subject=blabla&body=bla&bcc=xxxx)
        sFullMail = "mailto:" & sTo


        If IsNothing.IsNt(sCc) Then
        Else
            sFullMail = sFullMail & "&cc=" & sCc
        End If
        If IsNothing.IsNt(sCcn) Then
        Else
            sFullMail = sFullMail & "&bcc=" & sCcn
        End If
        If IsNothing.IsNt(sSubject) Then
        Else
            sFullMail = sFullMail & "&subject=" & Uri.EscapeDataString(sSubject)
        End If
        If IsNothing.IsNt(NomeAttach) Then
        Else
            ' The attachment name is appended to sBody, and because sBody is ByRef the caller's
            ' variable changes too.
            sBody = sBody & vbNewLine & NomeAttach
        End If
        If IsNothing.IsNt(sBody) Then
        Else
            sFullMail = sFullMail & "&body=" & Uri.EscapeDataString(sBody)
        End If
        If IsNothing.IsNt(NomeAttach) Then
        Else
            ' Each part is added with a leading "&", and the step after this overwrites the first
            ' one with "?". So sTo "x" with only a subject gives "mailto:x?subject=...".
            sFullMail = sFullMail & "&Attachement=" & Uri.EscapeDataString(NomeAttach)
        End If
        ' il primo parametro dopo l'indirizzo va separato con "?"
        If Len(sFullMail) > Len("mailto:" & sTo) Then Mid(sFullMail, Len("mailto:" & sTo) + 1, 1) = "?"
        ' lancio il client di posta (di default):
        If ShellExecute(hWnd, "open", sFullMail, vbNullString, vbNullString, 2) > 32 Then SendEmail = True

        Exit Function

ErrorH:
        MsgBox(Err.Description)
        SendEmail = False

    End Function
End Module
