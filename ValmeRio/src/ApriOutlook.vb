' Builds a mailto address from the recipients, subject, body and attachment name, then hands it to
' the Windows shell so the registered mail handler opens a new message. The function reports
' success from the shell's return code, and any runtime error shows a message box and returns
' False.
Option Strict Off
Option Explicit On

Module ApriOutlook

    ''' <summary>
    ''' This is the ANSI entry point of the Win32 call. A return value above 32 means success; 32 or
    ''' below is an error code.
    ''' </summary>
    Private Declare Function ShellExecute Lib "SHELL32" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer


    Public Function SendEmail(ByRef hWnd As Integer, ByRef sTo As String, Optional ByRef sCc As String = "", Optional ByRef sCcn As String = "", Optional ByRef sSubject As String = "", Optional ByRef sBody As String = "", Optional ByRef NomeAttach As String = "") As Boolean
        On Error GoTo ErrorHandler
        Dim strMailTo As String
        Dim lRet As Integer
        'Build the text string
        strMailTo = ""
        ' Each optional part is added with a leading "&". The first "&" is later swapped for "?".
        If Not IsNt(sCc) Then
            strMailTo = strMailTo & "&cc=" & sCc
        End If
        If Not IsNt(sCcn) Then
            strMailTo = strMailTo & "&bcc=" & sCcn
        End If
        If Not IsNt(sSubject) Then
            strMailTo = strMailTo & "&subject=" & sSubject
        End If
        ' Add an Alternative way to Send the attachement
        If IsNt(NomeAttach) = False Then
            ' sBody is ByRef, so the caller's variable also gets a new line plus the attachment
            ' name.
            sBody = sBody & vbCrLf & NomeAttach
        End If
        If IsNt(sBody) = False Then
            strMailTo = strMailTo & "&body=" & sBody
        End If
        If IsNt(NomeAttach) = False Then
            strMailTo = strMailTo & "&Attachement=" & NomeAttach
        End If
        ' For example, sTo "a@b" with subject "Hi" gives "mailto:a@b?subject=Hi". With no optional
        ' parts the result is just "mailto:a@b".
        strMailTo = "mailto:" & sTo & IIf(strMailTo = "", "", "?" & Mid(strMailTo, 2))
        'Open Mail
        lRet = ShellExecute(hWnd, "open", strMailTo, vbNullString, vbNullString, 2)
        SendEmail = (lRet > 32)
        Exit Function
ErrorHandler:
        MsgBox(Err.Description)
        SendEmail = False
    End Function

End Module
