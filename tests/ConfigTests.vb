Imports System.Windows.Forms
Imports EllaNo.Functions
Imports Xunit

''' <summary>
''' These tests drive the settings dialog through its buttons and check what it shows and what OK
''' writes to HKCU.
''' </summary>
Public Class ConfigTests
    ''' <summary>A click as a person makes it: the button's tab first.</summary>
    Private Shared Sub Press(ByVal button As Button)
        ' The loop walks up the parents until it reaches a TabPage, so the button must lie on a
        ' TabPage inside a TabControl. Selecting that page first makes the button's tab the
        ' visible one, as a real click would.
        Dim page = button.Parent
        While Not TypeOf page Is TabPage
            page = page.Parent
        End While
        CType(page.Parent, TabControl).SelectedTab = CType(page, TabPage)
        button.PerformClick()
    End Sub

    <Fact>
    Public Sub TheDialogShowsTheSettingsAndOkWritesThem()
        Dim s As New Session()
        s.Setting("ArchivedPrefix", "[USER]")
        ' These values are written machine-wide under WoW6432Node. The dialog shows the user's
        ' "[USER]" rather than "[MACHINE]", and it takes AutoSavePrefix and AutoSendTarget from
        ' the machine key because the user key has neither.
        SetKeyValue(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "ArchivedPrefix", "[MACHINE]", REG_SZ)
        SetKeyValue(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSavePrefix", "[AUTO]", REG_SZ)
        SetKeyValue(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSendTarget", "Mail;Out", REG_SZ)
        s.Start()
        Dim shown As New List(Of String)
        ' Inside is set up before the click because Click blocks while the dialog is open. Its
        ' timer runs the action once the form becomes visible.
        s.Inside(EllaNo.My.MyProject.Forms.ConfigFrm, Sub(f)
                                         shown.AddRange({f.Text, f.OKButton.Text, f.ArchivedPrefix.Text, f.AutoSavePrefix.Text, f.AutoSendTarget.Text})
                                         f.AutoTransfer.CheckState = CheckState.Checked
                                         f.AutoSaveBtnTarget.Text = "Mail;Inbox"
                                         f.TxtFormat.Checked = True
                                         f.OKButton.PerformClick()
                                     End Sub)
        s.Click("ButtonCfg")
        Assert.Equal({"OBSALIN for Outlook - Settings", "OK", "[USER]", "[AUTO]", "Mail;Out"}, shown.ToArray())
        ' After OK every value is in HKCU, including the ones the dialog read from the machine
        ' key. A checked AutoTransfer is stored as AutoSend=1, TxtFormat as OutlMode=2, and
        ' CheckArchive and AutoSaveBtnTargetSended hold 0 and Mail;Sent.
        For Each setting In {"AutoSend=1", "AutoSaveBtnTarget=Mail;Inbox", "AutoSendTarget=Mail;Out", "OutlMode=2", "ArchivedPrefix=[USER]", "AutoSavePrefix=[AUTO]", "CheckArchive=0", "AutoSaveBtnTargetSended=Mail;Sent"}
            Dim pair = setting.Split("="c)
            Assert.Equal(pair(1), GetKeyValueEx(HKEY_CURRENT_USER, Session.Settings, pair(0)))
        Next

        ' A second Start and open reads back what the first OK wrote: the checkbox, the target
        ' text and the format.
        s.Start()
        s.Inside(EllaNo.My.MyProject.Forms.ConfigFrm, Sub(f)
                                         shown.Clear()
                                         shown.AddRange({f.AutoTransfer.Checked.ToString(), f.AutoSaveBtnTarget.Text, f.TxtFormat.Checked.ToString()})
                                         f.OKButton.PerformClick()
                                     End Sub)
        s.Click("ButtonCfg")
        Assert.Equal({"True", "Mail;Inbox", "True"}, shown.ToArray())
    End Sub

    <Fact>
    Public Sub TheClientFillsTheArchiveNameTargetsAndColours()
        Dim s As New Session()
        s.ArchiveFolder("Mail;Received")
        s.ArchiveFolder("Mail;Sent")
        s.Start()
        Dim shown As New List(Of String)
        s.Inside(EllaNo.My.MyProject.Forms.ConfigFrm, Sub(f)
                                         ' GetArchiveName fills in "Mail archive". The three
                                         ' queued answers go, in order, to the tree pickers of
                                         ' ShowTree, ShowTree1 and ShowTree2. Choosing the
                                         ' "Archive" node replaces "x" with an empty target.
                                         Press(f.GetArchiveName)
                                         f.AutoTransfer.CheckState = CheckState.Checked
                                         User.Answer("Sent", "Received", "Archive")
                                         Press(f.ShowTree)
                                         Press(f.ShowTree1)
                                         f.AutoSaveBtnTargetSended.Text = "x"
                                         Press(f.ShowTree2)
                                         ' This action is set up before ColorInfo is pressed
                                         ' because the colour dialog opens modally. Index 2 of the
                                         ' five listed entries appears as " 2" in ColorReceived.
                                         s.Inside(EllaNo.My.MyProject.Forms.ColorDlg, Sub(c)
                                                                         shown.AddRange(c.ColorList.Items.Cast(Of String)())
                                                                         c.ColorList.SelectedIndex = 2
                                                                         c.Command1.PerformClick()
                                                                     End Sub)
                                         Press(f.ColorInfo)
                                         ' A second action is set up before ColorInfo1 is pressed.
                                         ' Index 4 appears as " 4" in ColorSended.
                                         s.Inside(EllaNo.My.MyProject.Forms.ColorDlg, Sub(c)
                                                                         c.ColorList.SelectedIndex = 4
                                                                         c.Command1.PerformClick()
                                                                     End Sub)
                                         Press(f.ColorInfo1)
                                         shown.AddRange({f.EmailArchive.Text, f.AutoSendTarget.Text, f.AutoSaveBtnTarget.Text, f.AutoSaveBtnTargetSended.Text, f.ColorReceived.Text, f.ColorSended.Text})
                                         f.OKButton.PerformClick()
                                     End Sub)
        s.Click("ButtonCfg")
        ' The expected list holds the five colour entries in " n   name" form, then the archive
        ' name, the three targets and the two colours.
        Assert.Equal({" 0   None", " 1   Red", " 2   Green", " 3   Blue", " 4   Yellow", "Mail archive", "Mail;Sent", "Mail;Received", "", " 2", " 4"}, shown.ToArray())
    End Sub

    <Fact>
    Public Sub WithoutAClientTheClientButtonsSayItIsNotActive()
        Dim s As New Session(loggedIn:=False)
        s.Start()
        s.Inside(EllaNo.My.MyProject.Forms.ConfigFrm, Sub(f)
                                         ' One "OK" is queued for each of the six client buttons
                                         ' pressed below. The assert expects the "please start"
                                         ' message exactly six times, once per button.
                                         User.Answer("OK", "OK", "OK", "OK", "OK", "OK")
                                         f.AutoTransfer.CheckState = CheckState.Checked
                                         For Each button In {f.GetArchiveName, f.ShowTree, f.ShowTree1, f.ShowTree2, f.ColorInfo, f.ColorInfo1}
                                             Press(button)
                                         Next
                                         f.OKButton.PerformClick()
                                     End Sub)
        s.Click("ButtonCfg")
        Assert.Equal(6, User.Seen.Where(Function(w) w = "EllaNo: Please start OBSALIN first.").Count())
    End Sub
End Class
