Imports Xunit

''' <summary>
''' Search shows a message when nothing is archived and changes the client's view when filed mails
''' exist. Without a logged-in client it asks for the client to be started.
''' </summary>
Public Class SearchTests
    <Fact>
    Public Sub SearchFindsFiledMailsOnly()
        Dim s As New Session()
        s.ArchiveFolder("Mail;Received")
        s.Start()
        User.Answer("OK")
        s.Click("ButtonSearch")
        Assert.Equal({"OBSALIN: No archived mails were found."}, User.Seen.ToArray())

        s.Select(s.Mail("Inbox", "a.eml", "Anna Berger <anna@example.com>", "Tom Keller <tom@example.com>", "Offer"))
        ' After one mail is auto-filed, Search shows no window, and SelectView(0) reads back 4.
        ' The constructor had set view 1, which the case without a client below leaves unchanged.
        s.Click("ButtonAutoTransfer")
        User.Reset()
        s.Click("ButtonSearch")
        Assert.Empty(User.Seen)
        Assert.Equal(4, CInt(s.Client.SelectView(0)))
    End Sub

    <Fact>
    Public Sub SearchWithoutAClientAsksToStartIt()
        Dim s As New Session(loggedIn:=False)
        s.Start()
        User.Answer("OK")
        s.Click("ButtonSearch")
        Assert.Equal({"Search: Please start OBSALIN first."}, User.Seen.ToArray())
        Assert.Equal(1, CInt(s.Client.SelectView(0)))
    End Sub
End Class
