' Stand-in for Outlook (Microsoft.Office.Interop.Outlook), which can't run here: a mail item
' keeps what the code sets, and Send writes it as a .eml file (through the framework's pickup
' folder delivery) into C:\coge\Outbox under the working folder, where it can be read. No server
' is reached.
Imports System.Runtime.InteropServices
Imports System.Net.Mail

Namespace Global.Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    <ProgId("Outlook.Application")>
    Public Class Application
        ''' <summary>
        ''' ItemType is ignored and a MailItem always comes back, whereas Outlook creates the kind
        ''' of item asked for.
        ''' </summary>
        Public Function CreateItem(ItemType As OlItemType) As Object
            Return New MailItem()
        End Function
    End Class

    Public Class MailItem
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public ReadOnly Property Recipients As New Recipients()
        Public ReadOnly Property Attachments As New Attachments()

        Friend Shared ReadOnly Property Outbox As String
            Get
                Return If(IO.Path.DirectorySeparatorChar = "/"c, "C:/coge/Outbox", "C:\coge\Outbox")
            End Get
        End Property

        Public Sub Send()
            IO.Directory.CreateDirectory(Outbox)
            Using message As New MailMessage()
                message.From = New MailAddress(Environment.UserName & "@" & Environment.MachineName)
                For Each address In Recipients.List
                    message.To.Add(address)
                Next
                message.Subject = Subject
                message.Body = Body
                For Each file In Attachments.List
                    message.Attachments.Add(New Attachment(file))
                Next
                Using client As New SmtpClient("localhost")
                    client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
                    client.PickupDirectoryLocation = IO.Path.GetFullPath(Outbox)
                    client.Send(message)
                End Using
            End Using
        End Sub
    End Class

    Public Class Recipients
        Friend ReadOnly List As New List(Of String)

        ''' <summary>
        ''' Outlook returns a Recipient object here; this stub returns the name string itself.
        ''' </summary>
        Public Function Add(Name As String) As Object
            List.Add(Name)
            Return Name
        End Function
    End Class

    Public Class Attachments
        Friend ReadOnly List As New List(Of String)

        Public Function Add(Source As Object) As Object
            Dim path = CStr(Source)
            List.Add(If(IO.Path.DirectorySeparatorChar = "/"c, path.Replace("\"c, "/"c), path))
            Return Source
        End Function
    End Class

End Namespace
