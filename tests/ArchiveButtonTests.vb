Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.IO
Imports System.Linq
Imports Xunit

''' <summary>
''' Each test runs the ButtonTransfer ribbon action through a new Session. The Session gives it its
''' own registry file, archive and mail folder, and User answers the folder picker or message box
''' that the action opens.
''' </summary>
Public Class ArchiveButtonTests
    ''' <summary>
    ''' The first mail carries one attachment, offer.txt, whose content is "12 shelves". The second
    ''' has no attachment and two recipients. Between them the tests can check attachment handling
    ''' and how several recipients are joined.
    ''' </summary>
    Private Shared Function TwoMails(ByVal s As Session) As Outlook.MailItem()
        Return {s.Mail("Inbox", "a.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Offer", "offer.txt", "12 shelves"),
                s.Mail("Inbox", "b.eml", "Carl Dorn <carl@example.com>", "Tom Keller <tom@example.com>; Erik Faber <erik@example.com>", "Meeting")}
    End Function

    <Fact>
    Public Sub SelectedMailsAreFiledBelowThePickedFolder()
        Dim s As New Session()
        s.Setting("ObjShortWithA", "1")
        Dim target = s.ArchiveFolder("Mail;Received")
        s.Start()
        Dim mails = TwoMails(s)
        s.Select(mails)
        ' The answer is queued before the click because the picker opens modally inside Click.
        ' User's timer then selects the tree node with this text and presses the dialog's accept
        ' button.
        User.Answer("Received")
        s.Click("ButtonTransfer")
        Dim docs = s.Documents()
        Assert.Equal(2, docs.Count)
        Assert.All(docs, Sub(d) Assert.Equal(target, d.ParentId))
        ' With ObjShortWithA set to 1, the mail that has an attachment gets "[A] " before its
        ' short name. The mail without one keeps its plain subject, as the Meeting lookup below
        ' shows.
        Dim offer = docs.Single(Function(d) d.ShortName = "[A] Offer")
        ' The three fields hold the sender's name, the recipient's name (both without the address
        ' part) and the mail's EntryID, in that order.
        Assert.Equal({"Anna Berger", "Tom Keller", mails(0).EntryID}, offer.Fields.Values.ToArray())
        Assert.Contains("offer.txt", offer.Memo)
        Assert.Contains("Body of Offer", offer.Memo)
        Dim meeting = docs.Single(Function(d) d.ShortName = "Meeting")
        ' Two addressed recipients in the To line become just their names, joined by "; ".
        Assert.Equal("Tom Keller; Erik Faber", meeting.Fields(1))
        Assert.True(File.Exists(offer.Path))
    End Sub

    <Fact>
    Public Sub WithoutQueryDestTheClientsSelectedFolderIsTheTarget()
        Dim s As New Session()
        s.Setting("QueryDest", "0")
        Dim target = s.ArchiveFolder("Mail;Received")
        ' With QueryDest 0 no picker opens, so no answer is queued and Seen must stay empty. The
        ' target comes from the entry the client was moved to with GotoId.
        s.Client.GotoId(target)
        s.Start()
        s.Select(TwoMails(s))
        s.Click("ButtonTransfer")
        Assert.Empty(User.Seen)
        Assert.Equal({target, target}, s.Documents().Select(Function(d) d.ParentId).ToArray())
    End Sub

    <Fact>
    Public Sub ThePrefixMarksFiledMailsWhichAreNotFiledAgain()
        Dim s As New Session()
        s.Setting("SetPrefixForArchivedDocuments", "1")
        s.Setting("ArchivedPrefix", "[OBSALIN]")
        s.ArchiveFolder("Mail;Received")
        s.Start()
        Dim mails = TwoMails(s)
        s.Select(mails)
        User.Answer("Received")
        s.Click("ButtonTransfer")
        Assert.Equal(2, s.Documents().Count)
        ' The Inbox is read again to show that filing rewrote each subject as the configured
        ' prefix, a space, then the old subject.
        Dim reread = s.App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).Items
        Assert.Equal({"[OBSALIN] Offer", "[OBSALIN] Meeting"}, reread.Select(Function(m) m.Subject).ToArray())
        s.Select(reread.ToArray())
        User.Answer("Received")
        s.Click("ButtonTransfer")
        ' Filing the prefixed mails a second time adds nothing: the document count stays at 2.
        Assert.Equal(2, s.Documents().Count)
    End Sub

    <Theory>
    <InlineData("3")>
    <InlineData("8")>
    Public Sub InModes3And8EachAttachmentIsADocumentLinkedToTheMail(ByVal mode As String)
        Dim s As New Session()
        s.Setting("OutlMode", mode)
        s.ArchiveFolder("Mail;Received")
        s.Start()
        ' Only the first mail, which has one attachment, is selected, so the two documents are
        ' that mail and its attachment.
        s.Select(TwoMails(s)(0))
        User.Answer("Received")
        s.Click("ButtonTransfer")
        Dim docs = s.Documents()
        Assert.Equal(2, docs.Count)
        Dim mail = docs.Single(Function(d) d.ShortName = "Offer")
        Dim attachment = docs.Single(Function(d) d.ShortName.Contains("offer.txt"))
        ' The mail document's single link points to the attachment document, and the attachment's
        ' file holds the content written by Session.Mail.
        Assert.Equal({attachment.Id}, mail.Links.ToArray())
        Assert.Equal("12 shelves", File.ReadAllText(attachment.Path))
    End Sub

    <Fact>
    Public Sub InMode2TheAttachmentGoesIntoTheMailsDocument()
        Dim s As New Session()
        s.Setting("OutlMode", "2")
        s.ArchiveFolder("Mail;Received")
        s.Start()
        ' Attachments that cannot be saved are skipped, and the next mail is still filed.
        Dim photos = s.Mail("Inbox", "c.eml", "Erik Faber <erik@example.com>", "Tom Keller <tom@example.com>", "Photos", "1.jpg", "", "2.jpg", "")
        ' Deleting both written attachment files makes their save fail. The photos mail is
        ' selected first, so the test shows that the next mail is still filed with its attachment.
        File.Delete(Path.Combine(s.Mails, "Inbox", "files", "1.jpg"))
        File.Delete(Path.Combine(s.Mails, "Inbox", "files", "2.jpg"))
        s.Select(photos, TwoMails(s)(0))
        User.Answer("Received")
        s.Click("ButtonTransfer")
        Assert.Empty(s.Documents().Single(Function(d) d.ShortName = "Photos").Attachments)
        Dim doc = s.Documents().Single(Function(d) d.ShortName = "Offer")
        Assert.Equal(1, doc.Attachments.Count)
        ' In mode 2 the attachment is stored in a folder named after the document's path plus
        ' ".attachments", under the name listed in Attachments.
        Assert.Equal("12 shelves", File.ReadAllText(Path.Combine(doc.Path & ".attachments", doc.Attachments(0))))
    End Sub

    <Fact>
    Public Sub FiledMailsAreDeletedWhenSet()
        Dim s As New Session()
        s.Setting("DeleteSavedDocuments", "1")
        s.ArchiveFolder("Mail;Received")
        s.Start()
        s.Select(TwoMails(s))
        User.Answer("Received")
        s.Click("ButtonTransfer")
        Assert.Equal(2, s.Documents().Count)
        ' DeleteSavedDocuments removes the filed mail files from Inbox. The files subfolder is a
        ' directory, so GetFiles does not list it.
        Assert.Empty(Directory.GetFiles(Path.Combine(s.Mails, "Inbox")))
    End Sub

    <Fact>
    Public Sub NothingIsFiledWithoutAClientTooManyMailsOrTheWrongArchive()
        ' Three separate sessions each hit one refusal, and each time the queued "OK" closes the
        ' message: first no logged-in client, then too many mails, then the wrong archive.
        Dim s As New Session(loggedIn:=False)
        s.Start()
        s.Select(TwoMails(s))
        User.Answer("OK")
        s.Click("ButtonTransfer")
        Assert.Equal({"Archive: Please start OBSALIN first."}, User.Seen.ToArray())

        s = New Session()
        s.Start()
        Dim mail = TwoMails(s)(1)
        ' 201 copies of one mail exceed the limit of 200 that the message states, and the message
        ' reports the selected count of 201.
        s.Select(Enumerable.Repeat(mail, 201).ToArray())
        User.Answer("OK")
        s.Click("ButtonTransfer")
        Assert.Equal("OBSALIN: Too many entries are selected (at most 200)." & vbCrLf & vbCrLf & "Selected entries:  201", User.Seen.Single())

        s = New Session()
        ' CheckArchive 1 together with an EmailArchive name that differs from the client's archive
        ' stops the transfer before any document is written.
        s.Setting("CheckArchive", "1")
        s.Setting("EmailArchive", "Another archive")
        s.Start()
        s.Select(mail)
        User.Answer("OK")
        s.Click("ButtonTransfer")
        Assert.Equal("EllaNo: The active archive is not the configured mail archive.", User.Seen.Single())
        Assert.Empty(s.Documents())
    End Sub
End Class
