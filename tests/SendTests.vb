Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Linq
Imports Xunit

''' <summary>
''' Each test raises ItemSend for one outgoing mail. RaiseItemSend returns whether the send was
''' cancelled.
''' </summary>
Public Class SendTests
    ''' <summary>
    ''' The mail file is written into Inbox but has the sender and two recipients that filing by
    ''' first recipient needs.
    ''' </summary>
    Private Shared Function Outgoing(ByVal s As Session) As Outlook.MailItem
        Return s.Mail("Inbox", "new.eml", "Tom Keller <tom@example.com>", "Carl Dorn <carl@example.com>; Erik Faber <erik@example.com>", "Order")
    End Function

    <Fact>
    Public Sub ASentMailIsFiledBelowTheTargetByItsFirstRecipient()
        Dim s As New Session()
        s.Setting("AutoSend", "1")
        s.Setting("MyNameIndex", "0")
        s.ArchiveFolder("Mail;Sent")
        s.Start()
        ' With MyNameIndex 0 there is no user level in the path. The mail lies under the first
        ' recipient, and the second recipient is a reference.
        Assert.False(s.App.RaiseItemSend(Outgoing(s)))
        Dim doc = s.Documents().Single()
        Assert.Equal("Order", doc.ShortName)
        Assert.Equal("/Mail/Sent/Carl Dorn", s.PathOf(doc))
        Assert.Equal("¶Mail¶Sent¶Erik Faber", s.Client.GetObjRef(doc.References.Single(), 0))
    End Sub

    <Theory>
    <InlineData(Nothing)>
    <InlineData("0")>
    Public Sub WithoutAutoSendNothingIsFiled(ByVal autoSend As String)
        Dim s As New Session()
        If autoSend IsNot Nothing Then s.Setting("AutoSend", autoSend)
        s.ArchiveFolder("Mail;Sent")
        s.Start()
        ' With AutoSend missing or 0, nothing is filed and no window opens.
        Assert.False(s.App.RaiseItemSend(Outgoing(s)))
        Assert.Empty(s.Documents())
        Assert.Empty(User.Seen)
    End Sub

    <Fact>
    Public Sub AMissingTargetIsReportedAndTheMailStillSent()
        Dim s As New Session()
        s.Setting("AutoSend", "1")
        s.Start()
        User.Answer("OK")
        ' The missing Mail;Sent target is reported, and the send is not cancelled.
        Assert.False(s.App.RaiseItemSend(Outgoing(s)))
        Assert.Equal("OBSALIN: ¶Mail¶Sent" & vbCrLf & vbCrLf & "The target folder does not exist in the archive.", User.Seen.Single())
        Assert.Empty(s.Documents())
    End Sub

    <Theory>
    <InlineData("Auto transfer", False, "/Mail/Sent/{user}/Carl Dorn")>
    <InlineData("No transfer", False, Nothing)>
    <InlineData("Cancel", True, Nothing)>
    <InlineData("Manual target", False, "/Mail/Picked")>
    Public Sub TheSendDialogChoosesHowTheMailIsFiled(ByVal choice As String, ByVal cancelled As Boolean, ByVal folder As String)
        Dim s As New Session()
        s.Setting("AutoSend", "1")
        s.Setting("AutoSendShowDialog", "1")
        s.ArchiveFolder("Mail;Sent")
        s.ArchiveFolder("Mail;Picked")
        s.Start()
        ' The first answer presses a button in the "Transfer options" dialog. "Picked" is taken
        ' only by the tree picker that the manual target opens. In the other rows it stays queued
        ' until the next Session calls User.Reset.
        User.Answer(choice, "Picked")
        Assert.Equal(cancelled, s.App.RaiseItemSend(Outgoing(s)))
        ' The dialog has no msgbox_text field, so TextOf gives its title followed by ": " and
        ' nothing more.
        Assert.Equal("Transfer options: ", User.Seen(0))
        Dim docs = s.Documents()
        If folder Is Nothing Then
            Assert.Empty(docs)
        Else
            Assert.Equal(folder.Replace("{user}", s.App.GetNamespace("MAPI").CurrentUser.Name), s.PathOf(docs.Single()))
        End If
    End Sub

    <Theory>
    <InlineData("OK", False)>
    <InlineData("Cancel", True)>
    Public Sub WithoutAClientTheQuestionDecides(ByVal answer As String, ByVal cancelled As Boolean)
        ' Without a logged-in client, the answer to the question decides the outcome: "OK" lets
        ' the mail go, and "Cancel" cancels the send.
        Dim s As New Session(loggedIn:=False)
        s.Setting("AutoSend", "1")
        s.Start()
        User.Answer(answer)
        Assert.Equal(cancelled, s.App.RaiseItemSend(Outgoing(s)))
        Assert.Equal("Archive: Please start OBSALIN first." & vbCrLf & "Send the mail without archiving it?", User.Seen.Single())
    End Sub
End Class
