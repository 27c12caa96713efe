Imports MailKit
Imports MimeKit
Imports QUAVATRA

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' QUAVATRA's jobs through Module1.Main, on the IMAP server that stubs/imap-server.sh starts.
''' </summary>
Public Class QuavatraTests

    ''' <summary>
    ''' IMAP_PORT overrides the port, which defaults to 10143. It is Shared because every test talks
    ''' to the same server.
    ''' </summary>
    Private Shared ReadOnly Port As String = If(Environment.GetEnvironmentVariable("IMAP_PORT"), "10143")
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test downloads into its own empty
    ''' temporary folder.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' A fresh token goes into every subject and folder name. Messages left on the server by other
    ''' tests therefore never match this test's search.
    ''' </summary>
    Private ReadOnly Token As String = "T" & Guid.NewGuid().ToString("N")

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' The counter is reset so that, as the asserts expect, the first file written in each test
        ' is 1.eml. This shared state is also why the assembly turns off parallel test runs.
        EmlCntr = 0
    End Sub

    ''' <summary>
    ''' Runs Main with args, hands the window to onWindow once it shows, and closes each message
    ''' box; returns what those message boxes held.
    ''' </summary>
    Private Shared Function RunMain(ByVal onWindow As Action(Of frmImapX), ByVal ParamArray args() As String) As String
        ' This collects the title and string fields of every non-main form that shows while Main
        ' runs.
        Dim shown As String = ""
        Dim handed As Boolean = False
        ' A WinForms Timer ticks on the UI thread inside the message loop that Main runs, checking
        ' every 50 ms.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' ToList takes a snapshot first, because closing a form changes OpenForms during
                ' the loop.
                For Each form As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                    If TypeOf form Is frmImapX Then
                        ' The main window stays open across many ticks. The handed flag makes sure
                        ' onWindow runs only once.
                        If Not handed Then
                            handed = True
                            onWindow(CType(form, frmImapX))
                        End If
                    Else
                        ' Any other visible form is read by reflection, recording all its private
                        ' string instance fields, and then closed. This keeps it from blocking
                        ' Main and lets tests assert on its text.
                        shown &= form.Text & ": " & String.Join(" ", form.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                            .Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) f.GetValue(form))) & vbLf
                        form.Close()
                    End If
                Next
            End Sub
        timer.Start()
        ' Main returns only when its window closes. Until then, the timer drives the test from
        ' inside its loop.
        Module1.Main(args)
        ' The timer is disposed so that it cannot fire during the next test.
        timer.Dispose()
        Return shown
    End Function

    ''' <summary>
    ''' With no messages given, this just creates the folder, which is how the listing test makes
    ''' one. INBOX is used as it is; other names are created under the first personal namespace.
    ''' </summary>
    Private Shared Sub Append(ByVal mailbox As String, ByVal ParamArray messages() As MimeMessage)
        Using client As New MailKit.Net.Imap.ImapClient()
            client.Connect("127.0.0.1", CInt(Port), Security.SecureSocketOptions.None)
            client.Authenticate("tester", "secret")
            Dim target As IMailFolder = If(mailbox = "INBOX", client.Inbox, client.GetFolder(client.PersonalNamespaces(0)).Create(mailbox, True))
            For Each message As MimeMessage In messages
                target.Append(message)
            Next
        End Using
    End Sub

    Private Shared Function Mail(ByVal subject As String, ByVal sent As Date, Optional ByVal html As String = Nothing, Optional ByVal attachment() As Byte = Nothing) As MimeMessage
        ' The text body is always "Body of " plus the subject. HTML and the attachment named
        ' report.bin are added only when given.
        Dim builder As New BodyBuilder With {.TextBody = "Body of " & subject, .HtmlBody = html}
        If attachment IsNot Nothing Then builder.Attachments.Add("report.bin", attachment)
        ' Date sets the Date header, which is what the SentSince condition compares.
        Dim message As New MimeMessage With {.Subject = subject, .Date = sent, .Body = builder.ToMessageBody()}
        message.From.Add(New MailboxAddress("Sender", "sender@example.com"))
        message.To.Add(New MailboxAddress("Tester", "tester@example.com"))
        Return message
    End Function

    <Fact>
    Public Sub Start_ListsEveryFolderWithInboxAloneTicked_AndCancelCloses()
        Dim items As List(Of String) = Nothing
        Dim ticked As List(Of String) = Nothing
        ' An empty folder is enough for it to appear in the list.
        Append("Listed" & Token)

        Dim shown As String = RunMain(
            Sub(window)
                items = window.ListBox1.Items.Cast(Of String)().ToList()
                ticked = window.ListBox1.CheckedItems.Cast(Of String)().ToList()
                ' Cancel closes the window, which lets Main return.
                window.cmdCancel.PerformClick()
            End Sub, "127.0.0.1", Port, "False", "tester", "secret", Folder)

        Assert.Contains("INBOX", items)
        Assert.Contains("Listed" & Token, items)
        ' INBOX is the only folder ticked at start.
        Assert.Equal({"INBOX"}, ticked)
        ' An empty string means no other form appeared.
        Assert.Equal("", shown)
    End Sub

    <Fact>
    Public Sub Start_ShowsTheErrorAndEnds_OnBadDateOrLogin()
        ' This stays 0 when an error ends Main before its window is ever shown.
        Dim windows As Integer = 0
        Dim onWindow As Action(Of frmImapX) =
            Sub(window)
                windows += 1
                window.Close()
            End Sub

        ' The arguments are host, port, ssl, user, password, folder, search text and date. The
        ' date 31/31/2020 cannot be parsed.
        Assert.Contains("Invalid Date !", RunMain(onWindow, "127.0.0.1", Port, "False", "tester", "secret", Folder, "", "31/31/2020"))
        ' A wrong password makes the login fail, and its message reaches a shown form.
        Assert.Contains("Authentication failed", RunMain(onWindow, "127.0.0.1", Port, "False", "tester", "wrong", Folder))
        Assert.Equal(0, windows)
    End Sub

    <Fact>
    Public Sub Proceed_DownloadsTheMatchingMessagesOfTheTickedFolders()
        Dim content() As Byte = {0, 1, 2, 255}
        ' The "old" message, dated 2020, falls before the 2026-11-01 limit, so it must not be
        ' downloaded.
        Append("INBOX", Mail(Token & " one", #12/1/2026#, "<p>Html of one</p>", content), Mail(Token & " two", #12/2/2026#), Mail(Token & " old", #1/1/2020#))
        Append("Other" & Token, Mail(Token & " three", #12/3/2026#))

        Dim shown As String = RunMain(
            Sub(window)
                ' The second folder is ticked in addition to INBOX, which is already ticked.
                window.ListBox1.SetItemChecked(window.ListBox1.Items.IndexOf("Other" & Token), True)
                window.cmdDownload.PerformClick()
            End Sub, "127.0.0.1", Port, "False", "tester", "secret", Folder, Token, "2026-11-01")

        Assert.Equal("", shown)
        ' Only the two INBOX matches and the one match from the other folder are expected. Their
        ' numbering order is not fixed, so message "one" is found by its subject.
        Dim emls As Dictionary(Of String, String) = {"1", "2", "3"}.ToDictionary(Function(n) n, Function(n) File.ReadAllText(Path.Combine(Folder, n & ".eml")))
        Dim one As String = emls.Single(Function(eml) eml.Value.Contains("Subject: " & Token & " one")).Key
        ' There are four files: three .eml files plus the attachment, saved as
        ' <number>_report.bin.
        Assert.Equal(4, Directory.GetFiles(Folder).Length)
        Assert.Equal(content, File.ReadAllBytes(Path.Combine(Folder, one & "_report.bin")))
        Assert.Contains("From: Sender <sender@example.com>", emls(one))
        ' Splitting at the first blank line isolates the headers, so the subject must appear among
        ' them.
        Assert.Contains("Subject: " & Token & " one", emls(one).Split({Environment.NewLine & Environment.NewLine}, StringSplitOptions.None)(0))
        Assert.Contains("Body of " & Token & " one", emls(one))
        ' The "Html Body" section appears only in the message that has HTML, as the last assert
        ' checks.
        Assert.Contains("Html Body" & Environment.NewLine, emls(one))
        Assert.Contains("<p>Html of one</p>", emls(one))
        Assert.Contains("name:report.bin", emls(one))
        Assert.Contains("content-type:application/octet-stream", emls(one))
        Assert.Contains("content-transfer-encoding:Base64", emls(one))
        Assert.Single(emls.Values, Function(eml) eml.Contains("Body of " & Token & " three"))
        Assert.DoesNotContain(emls.Values, Function(eml) eml.Contains("Html Body") AndAlso Not eml.Contains(Token & " one"))
    End Sub

    <Fact>
    Public Sub Proceed_OverAnEarlierDownload_WritesEachAttachmentWhole()
        Dim content() As Byte = {7, 8}
        Append("INBOX", Mail(Token & " again", #12/1/2026#, attachment:=content))
        ' The pre-existing file is longer than the new attachment. If it were only written over in
        ' place, its tail would survive.
        File.WriteAllBytes(Path.Combine(Folder, "1_report.bin"), {1, 2, 3, 4, 5, 6})

        RunMain(Sub(window) window.cmdDownload.PerformClick(), "127.0.0.1", Port, "False", "tester", "secret", Folder, Token)

        Assert.Equal(content, File.ReadAllBytes(Path.Combine(Folder, "1_report.bin")))
    End Sub

    <Fact>
    Public Sub Cancel_StopsTheDownloadAfterTheCurrentMessage()
        ' The button's Tag is captured after the download returns.
        Dim tag As Object = Nothing
        Append("INBOX", Mail(Token & " first", #12/1/2026#), Mail(Token & " second", #12/2/2026#))

        RunMain(
            Sub(window)
                ' The first change to the progress label clicks Cancel, so the cancel arrives
                ' while the first message is being processed.
                AddHandler window.Label1.TextChanged, Sub() window.cmdCancel.PerformClick()
                window.cmdDownload.PerformClick()
                tag = window.cmdCancel.Tag
            End Sub, "127.0.0.1", Port, "False", "tester", "secret", Folder, Token)

        Assert.Equal("", tag)
        ' Only the first message is written. The second one is never fetched.
        Assert.Equal({"1.eml"}, Directory.GetFiles(Folder).Select(Function(f) Path.GetFileName(f)))
    End Sub

End Class
