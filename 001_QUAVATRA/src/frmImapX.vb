' Lets the user tick IMAP folders and saves their matching messages and attachments as files.
' InitMe must run first: it stores the connection, search text, since-date and output folder,
' checks the date, and fills the checked list with the server's folders. The download click builds
' one search condition, walks each ticked folder's matching UIDs, and writes each message through
' ToEml and each attachment through SaveAttachment. cmdCancel.Tag is shared state: empty means
' idle, "N" means a download is running, and "Y" means a stop was requested; the loop checks it
' between messages.
Imports System.Text
Imports S22.Imap
Imports System.Net.Mail
Imports System.IO

Friend Class frmImapX

    Dim objConImapX As ImapClient
    Dim StrSearch As String
    Dim TmpPath As String
    ''' <summary>
    ''' Kept as text; cmdDownload_Click converts it with CDate when it builds the search.
    ''' </summary>
    Dim SinceDate As String = String.Empty


    Public Sub New()
        InitializeComponent()
        ' Wired by AddHandler rather than Handles, so the handler is attached once, when the form
        ' is constructed.
        AddHandler cmdDownload.Click, AddressOf cmdDownload_Click
    End Sub


    Public Function InitMe(ByRef oConImapX As S22.Imap.ImapClient, ByVal vSrchStr As String, ByVal FromDate As String, ByVal vTmpPath As String) As Boolean
        On Error GoTo ErrorHandler
        Dim aDate As DateTime

        ' An empty Tag marks the form idle, so Cancel or Escape closes it.
        cmdCancel.Tag = ""
        objConImapX = oConImapX
        StrSearch = vSrchStr
        TmpPath = vTmpPath
        SinceDate = FromDate


        If Not String.IsNullOrEmpty(SinceDate) Then

            ' Only validates the text; the parsed value is discarded and the string is parsed
            ' again at download time.
            If Not DateTime.TryParse(SinceDate, aDate) Then
                MsgBox("Invalid Date ! " & vbCrLf & SinceDate, MsgBoxStyle.Exclamation, "Genius")
                Return False
            End If

        End If


        ListBox1.Items.Clear()

        For Each sMailBox As String In oConImapX.ListMailboxes

            ListBox1.Items.Add(sMailBox)
            ' Only INBOX starts ticked, compared after UCase, so "Inbox" is ticked too.
            ListBox1.SetItemChecked(ListBox1.Items.Count - 1, UCase(sMailBox) = "INBOX")

        Next

        ' False when the server lists no folders, so Main never shows the form.
        Return ListBox1.Items.Count > 0


ErrorHandler:
        ' Returns InitMe's own value, which is still False here because no result was assigned
        ' before the error.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Listing Folders")
        Return InitMe
    End Function


    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        ' While a download runs, Cancel only requests a stop. When idle it closes the form, and
        ' when a stop is already pending it does nothing.
        If cmdCancel.Tag = "N" Then
            cmdCancel.Tag = "Y"
        ElseIf cmdCancel.Tag = "" Then
            Me.Close()
        End If
    End Sub


    Private Sub frmImapX_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        ' KeyPreview lets the form see Escape whichever control has focus.
        If Asc(e.KeyChar) = Keys.Escape Then
            If cmdCancel.Tag = "N" Then
                cmdCancel.Tag = "Y"
            ElseIf cmdCancel.Tag = "" Then
                Me.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Downloads each ticked folder's messages that meet StrSearch and SinceDate into TmpPath,
    ''' until the folders are done or Cancel sets cmdCancel.Tag to "Y".
    ''' </summary>
    Private Sub cmdDownload_Click(ByVal sender As Object, ByVal e As EventArgs)
        On Error GoTo ErrorHandler
        Dim oCondition As SearchCondition
        Dim oMessage As MailMessage
        Dim attachment As Attachment

        ' Optional filters are ANDed onto All; with both set, the condition is All AND
        ' Text(search) AND SentSince(date).
        oCondition = SearchCondition.All()
        If Not String.IsNullOrEmpty(StrSearch) Then oCondition = oCondition.And(SearchCondition.Text(StrSearch))
        If Not String.IsNullOrEmpty(SinceDate) Then oCondition = oCondition.And(SearchCondition.SentSince(CDate(SinceDate)))

        ' Marks a download as running, so Cancel now requests a stop instead of closing.
        cmdCancel.Tag = "N"
        Label1.Visible = True

        For Each sMailBox As String In ListBox1.CheckedItems

            For Each uid As UInteger In objConImapX.Search(oCondition, sMailBox)

                ' Leaves only this folder's loop; the check after the loop then ends the folder
                ' loop too.
                If cmdCancel.Tag = "Y" Then Exit For

                oMessage = objConImapX.GetMessage(uid, False, sMailBox)
                ' EmlCntr lives in the module and is never reset, so numbering runs across
                ' folders. If the first folder yields 3 messages, the next starts at 4, writing
                ' "4.eml" and "4_<attachment name>".
                EmlCntr = EmlCntr + 1
                Label1.Text = sMailBox & " : " & EmlCntr

                File.WriteAllText(Path.Combine(TmpPath, EmlCntr & ".eml"), ToEml(oMessage))

                For Each attachment In oMessage.Attachments
                    SaveAttachment(attachment, Path.Combine(TmpPath, EmlCntr & "_" & attachment.Name))
                Next

                ' Pumps messages so a Cancel click or Escape can change the Tag, and the label
                ' repaints between messages.
                System.Windows.Forms.Application.DoEvents()

            Next

            If cmdCancel.Tag = "Y" Then Exit For

        Next

        ' Reached on completion or cancel: resets to idle, then closes.
        cmdCancel.Tag = ""
        Me.Close()
        Exit Sub


ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Downloading")
        ' Any error ends the whole download but leaves the form open and idle.
        cmdCancel.Tag = ""
    End Sub


    Private Sub frmImapX_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub


    ''' <summary>
    ''' Builds a text rendering of the message: headers, a blank line, the body as plain text, then
    ''' the first alternate view and a description of each attachment.
    ''' </summary>
    Public Shared Function ToEml(ByVal message As MailMessage) As String

        Dim sb As New StringBuilder()

        Dim browser As WebBrowser
        Dim attachment As Attachment

        Dim EmlBndry As String

        For Each headerName In message.Headers.AllKeys

            sb.AppendLine(String.Format("{0}: {1}", headerName, message.Headers(headerName)))
        Next

        sb.AppendLine()

        EmlBndry = Guid.NewGuid().ToString("N")

        ' An HTML body is loaded into a WebBrowser so its rendered InnerText can be kept instead
        ' of the markup.
        If message.IsBodyHtml Then

            browser = New WebBrowser
            browser.CreateControl()

            If Not browser.Document Is Nothing Then
                browser.Document.Write(String.Empty)
            End If

            browser.DocumentText = message.Body

            ' DocumentText loads asynchronously, so messages are pumped until the document has
            ' loaded before Document.Body is used.
            While (browser.ReadyState <> WebBrowserReadyState.Complete)

                System.Windows.Forms.Application.DoEvents()

            End While

            sb.AppendLine(browser.Document.Body.InnerText)
            browser.Dispose()

        Else

            sb.AppendLine(message.Body)

        End If
        ' Only the first alternate view is written, and its content stream is read as text.
        If message.AlternateViews.Count > 0 Then

            sb.AppendLine()
            sb.AppendLine("Html Body")
            sb.AppendLine("--" & Convert.ToString(message.AlternateViews(0).ContentId) & "--")
            sb.AppendLine(" base-uri:" & Convert.ToString(message.AlternateViews(0).BaseUri))
            sb.AppendLine(" content-type:" & Convert.ToString(message.AlternateViews(0).ContentType))
            sb.AppendLine(" transfer-encoding:" & message.AlternateViews(0).TransferEncoding.ToString())
            sb.AppendLine(New StreamReader(message.AlternateViews(0).ContentStream).ReadToEnd)
            sb.AppendLine()
            sb.AppendLine("--" & Convert.ToString(message.AlternateViews(0).ContentId) & "--")
            sb.AppendLine()
        End If

        ' Attachments are only described here; SaveAttachment writes their contents to separate
        ' files.
        If message.Attachments.Count > 0 Then

            sb.AppendLine("This is a multipart message in MIME format")
            sb.AppendLine()

            For Each attachment In message.Attachments

                sb.AppendLine("--" & Convert.ToString(attachment.ContentId) & "--")
                sb.AppendLine("name:" & Convert.ToString(attachment.Name))
                sb.AppendLine("content-type:" & Convert.ToString(attachment.ContentType))
                sb.AppendLine("content-transfer-encoding:" & attachment.TransferEncoding.ToString())
                sb.AppendLine("content-disposition:" & Convert.ToString(attachment.ContentDisposition))
                sb.AppendLine()

                sb.AppendLine("--" & attachment.ContentId & "--")

            Next
        End If

        sb.AppendLine()

        Return sb.ToString()

    End Function

    Private Function SaveAttachment(ByVal attachment As Attachment, ByVal FilePath As String) As Boolean

        Dim bw As BinaryWriter
        Dim mByteArray As Byte() 'Single file data
        Dim mBytesRead As Integer

        SaveAttachment = False

        Try

            ' ReDim takes an upper bound, so a 100-byte stream gives indices 0 to 99.
            ReDim mByteArray(CInt(attachment.ContentStream.Length - 1))
            mBytesRead = attachment.ContentStream.Read(mByteArray, 0, CInt(attachment.ContentStream.Length))
            ' FileMode.Create overwrites any existing file with the same name.
            bw = New BinaryWriter(New System.IO.FileStream(FilePath, FileMode.Create, FileAccess.Write, FileShare.None))
            bw.Write(mByteArray)
            bw.Close()

            SaveAttachment = True

        Catch ex As Exception

            ' The failure is shown and reported as False. cmdDownload_Click does not check the
            ' result, so the download carries on.
            MsgBox("Error while saving attachment !" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Genius")

        End Try


        Return SaveAttachment

    End Function


End Class
