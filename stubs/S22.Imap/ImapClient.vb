' Stand-in for the S22.Imap package, which the registry here does not serve: only the members that
' QUAVATRA calls, with the package's signatures, handing the work on to MailKit.
Imports System.Net.Mail
Imports System.Net.Mime
Imports MailKit
Imports MimeKit

''' <summary>How the client logs in; MailKit picks the mechanism.</summary>
Public Enum AuthMethod
    Auto
End Enum

Public Class ImapClient

    Private ReadOnly client As New MailKit.Net.Imap.ImapClient()

    ''' <summary>Connects and logs in; ssl True means TLS on connect.</summary>
    Public Sub New(ByVal hostname As String, ByVal port As Integer, ByVal username As String, ByVal password As String,
                   Optional ByVal method As AuthMethod = AuthMethod.Auto, Optional ByVal ssl As Boolean = False)
        client.Connect(hostname, port, If(ssl, Security.SecureSocketOptions.SslOnConnect, Security.SecureSocketOptions.None))
        client.Authenticate(username, password)
    End Sub

    ''' <summary>The full name of every mailbox of the account.</summary>
    Public Function ListMailboxes() As IEnumerable(Of String)
        Return client.GetFolders(client.PersonalNamespaces(0)).Select(Function(f) f.FullName).ToList()
    End Function

    ''' <summary>The UIDs of the messages in mailbox that meet criteria.</summary>
    Public Function Search(ByVal criteria As SearchCondition, Optional ByVal mailbox As String = Nothing) As IEnumerable(Of UInteger)
        Return Open(mailbox).Search(criteria.Query).Select(Function(u) u.Id).ToList()
    End Function

    ''' <summary>The message with that UID, marked as read when seen is True.</summary>
    Public Function GetMessage(ByVal uid As UInteger, Optional ByVal seen As Boolean = True, Optional ByVal mailbox As String = Nothing) As MailMessage
        Dim folder As IMailFolder = Open(mailbox)
        Dim id As New UniqueId(uid)
        Dim mime As MimeMessage = folder.GetMessage(id)
        Dim message As New MailMessage()

        If seen Then folder.AddFlags(id, MessageFlags.Seen, True)
        ' The message's own headers only, not the MIME-Version that MailMessage starts with.
        message.Headers.Clear()
        For Each header As Header In mime.Headers.Concat(mime.Body.Headers)
            message.Headers.Add(header.Field, header.Value)
        Next
        If mime.From.Mailboxes.Any() Then message.From = New MailAddress(mime.From.Mailboxes.First().ToString())
        For Each address As MailboxAddress In mime.To.Mailboxes
            message.To.Add(address.ToString())
        Next
        message.Subject = mime.Subject

        If mime.TextBody IsNot Nothing Then
            message.Body = mime.TextBody
            If mime.HtmlBody IsNot Nothing Then
                message.AlternateViews.Add(AlternateView.CreateAlternateViewFromString(mime.HtmlBody, Nothing, MediaTypeNames.Text.Html))
            End If
        ElseIf mime.HtmlBody IsNot Nothing Then
            message.Body = mime.HtmlBody
            message.IsBodyHtml = True
        End If

        For Each part As MimePart In mime.Attachments.OfType(Of MimePart)()
            Dim content As New MemoryStream()
            part.Content.DecodeTo(content)
            content.Position = 0
            Dim attachment As New Attachment(content, part.FileName, part.ContentType.MimeType)
            If part.ContentId IsNot Nothing Then attachment.ContentId = part.ContentId
            message.Attachments.Add(attachment)
        Next
        Return message
    End Function

    Public Sub Logout()
        If client.IsConnected Then client.Disconnect(True)
    End Sub

    Private Function Open(ByVal mailbox As String) As IMailFolder
        Dim folder As IMailFolder = If(mailbox Is Nothing, client.Inbox, client.GetFolder(mailbox))
        If Not folder.IsOpen Then folder.Open(FolderAccess.ReadWrite)
        Return folder
    End Function

End Class
