Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' ButtonAutoTransfer files the selected mails without a picker. It takes its target from the
''' settings and places each mail below it by user and by sender or recipient, as the expected paths
''' show.
''' </summary>
Public Class AutoTransferTests
    <Theory>
    <InlineData(Nothing, Nothing, Nothing, "/Mail/Received/{user}/Anna Berger")>
    <InlineData("0", "1", Nothing, "/Mail/Received/A/Anna Berger")>
    <InlineData("0", "1", "0", "/Mail/Received/A")>
    Public Sub InboxMailsAreFiledBelowTheTargetPerUserAndSender(ByVal myNameIndex As String, ByVal regAndOwnIndex As String, ByVal ownReg As String, ByVal folder As String)
        Dim s As New Session()
        If myNameIndex IsNot Nothing Then s.Setting("MyNameIndex", myNameIndex)
        If regAndOwnIndex IsNot Nothing Then s.Setting("RegAndOwnIndex", regAndOwnIndex)
        If ownReg IsNot Nothing Then s.Setting("OwnReg", ownReg)
        s.ArchiveFolder("Mail;Received")
        s.Start()
        s.Select(s.Mail("Inbox", "a.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Offer"),
                 s.Mail("Inbox", "b.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Price list"))
        s.Click("ButtonAutoTransfer")
        ' The user name is read from the namespace so that the "{user}" placeholder matches
        ' whatever CurrentUser returns.
        Dim user = s.App.GetNamespace("MAPI").CurrentUser.Name
        Dim docs = s.Documents()
        Assert.Equal({"Offer", "Price list"}, docs.Select(Function(d) d.ShortName).ToArray())
        Assert.All(docs, Sub(d) Assert.Equal(folder.Replace("{user}", user), s.PathOf(d)))
        Dim progress = EllaNo.My.MyProject.Forms.OBSALINMailFrm
        ' After the run the progress form still shows the last mail: a total of " 2" with a
        ' leading space, a number of "2" and the last subject.
        Assert.Equal({" 2", "2", "Price list"}, {progress.MailTotal.Text, progress.MailNo.Text, progress.MailShort.Text})
    End Sub

    <Theory>
    <InlineData("0", 1)>
    <InlineData("1", 0)>
    Public Sub SentMailsAreFiledByFirstRecipientWithReferencesForTheOthers(ByVal ignore As String, ByVal references As Integer)
        Dim s As New Session()
        s.Setting("IgnoreAdditionalRecipients", ignore)
        s.ArchiveFolder("Mail;Sent")
        s.Start()
        s.Select(s.Mail("Sent Items", "a.eml", "Tom Keller <tom@example.com>", "Carl Dorn <carl@example.com>; Erik Faber <erik@example.com>", "Invoice"))
        s.Click("ButtonAutoTransfer")
        Dim doc = s.Documents().Single()
        Assert.Equal("/Mail/Sent/Tom Keller/Carl Dorn", s.PathOf(doc))
        Assert.Equal(references, doc.References.Count)
        If references > 0 Then Assert.Equal("¶Mail¶Sent¶Tom Keller¶Erik Faber", s.Client.GetObjRef(doc.References(0), 0))
    End Sub

    <Fact>
    Public Sub InMode2AttachmentsThatCannotBeSavedAreSkipped()
        Dim s As New Session()
        s.Setting("OutlMode", "2")
        s.ArchiveFolder("Mail;Received")
        s.Start()
        Dim photos = s.Mail("Inbox", "a.eml", "Erik Faber <erik@example.com>", "Tom Keller <tom@example.com>", "Photos", "1.jpg", "", "2.jpg", "")
        File.Delete(Path.Combine(s.Mails, "Inbox", "files", "1.jpg"))
        File.Delete(Path.Combine(s.Mails, "Inbox", "files", "2.jpg"))
        ' The photos mail comes first and its attachment files are deleted, yet the next mail is
        ' filed with its attachment.
        s.Select(photos, s.Mail("Inbox", "b.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Offer", "offer.txt", "12 shelves"))
        s.Click("ButtonAutoTransfer")
        ' The names are sorted before comparing, so the check does not depend on the order in
        ' which the documents were filed.
        Assert.Equal({"Offer 1", "Photos 0"}, s.Documents().Select(Function(d) d.ShortName & " " & d.Attachments.Count).OrderBy(Function(d) d).ToArray())
    End Sub

    <Fact>
    Public Sub AMissingTargetFilesNothing()
        Dim s As New Session()
        ' No ArchiveFolder call is made, so Mail;Received is absent. The message names the missing
        ' path with ¶ separators, and nothing is filed.
        s.Start()
        s.Select(s.Mail("Inbox", "a.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Offer"))
        User.Answer("OK")
        s.Click("ButtonAutoTransfer")
        Assert.Equal("OBSALIN: ¶Mail¶Received" & vbCrLf & vbCrLf & "The target folder does not exist in the archive.", User.Seen.Single())
        Assert.Empty(s.Documents())
    End Sub

    <Fact>
    Public Sub ThePrefixMarksFiledMailsAndSkipsMarkedOnes()
        Dim s As New Session()
        s.Setting("SetPrefixForAutosavedDocuments", "1")
        s.Setting("AutoSavePrefix", "[AUTO]")
        s.ArchiveFolder("Mail;Received")
        s.Start()
        s.Select(s.Mail("Inbox", "a.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Offer"),
                 s.Mail("Inbox", "b.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "[AUTO] Done"))
        s.Click("ButtonAutoTransfer")
        Assert.Equal({"Offer"}, s.Documents().Select(Function(d) d.ShortName).ToArray())
        Dim subjects = s.App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items.Select(Function(m) m.Subject)
        Assert.Equal({"[AUTO] Offer", "[AUTO] Done"}, subjects.ToArray())
    End Sub

    <Fact>
    Public Sub AbortStopsAfterTheCurrentMail()
        Dim s As New Session()
        s.Setting("ShowSuccessMsg", "1")
        s.ArchiveFolder("Mail;Received")
        s.Start()
        s.Select(s.Mail("Inbox", "a.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Offer"),
                 s.Mail("Inbox", "b.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Price list"))
        Dim progress = EllaNo.My.MyProject.Forms.OBSALINMailFrm
        ' A Windows Forms timer tick runs only while the message loop runs, so this handler fires
        ' while Click is busy and pumping messages. It presses Abort as soon as the progress form
        ' shows it enabled, and the assert shows that only the first mail was filed.
        Using timer As New Timer With {.Interval = 500}
            AddHandler timer.Tick, Sub()
                                       If progress.Visible AndAlso progress.MailAbort.Enabled Then progress.MailAbort.PerformClick()
                                   End Sub
            timer.Start()
            s.Click("ButtonAutoTransfer")
        End Using
        Assert.Equal({"Offer"}, s.Documents().Select(Function(d) d.ShortName).ToArray())
    End Sub
End Class
