Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports EllaNo.Functions
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A test's Outlook session: its own registry file, archive and mail folder, the add-in registered
''' and the archive client logged in; Start connects the add-in as the host does.
''' </summary>
Public Class Session
    ''' <summary>
    ''' Options is the HKCU key where the constructor writes ActiveUser. Settings is where the
    ''' add-in settings live and where ConfigTests reads them back.
    ''' </summary>
    Public Const Options As String = "Software\OBSALIN Digital\Obsalin32.1\Options"
    Public Const Settings As String = "Software\OBSALIN Digital\ELOoutl"
    ''' <summary>
    ''' The GUID makes Folder unique for each instance, so the registry file, archive and mails of
    ''' one session never meet another's.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "ellano-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Mails As String = Path.Combine(Folder, "mails")
    Public App As Outlook.Application
    Public Addin As EllaNo.Connect
    Public Client As Object

    Public Sub New(Optional ByVal loggedIn As Boolean = True)
        Directory.CreateDirectory(Mails)
        ' Both variables point into Folder and are set before the registry writes and the client
        ' creation below.
        Environment.SetEnvironmentVariable("WIN32_REGISTRY", Path.Combine(Folder, "registry.reg"))
        Environment.SetEnvironmentVariable("OBSALIN_ARCHIVE", Path.Combine(Folder, "archive"))
        ' User is one shared module, so Reset clears the answers and windows left by an earlier
        ' test. Patience 30 means 30 ticks of 100 ms, so a window with no answer is cancelled
        ' after about 3 s instead of blocking the test.
        User.Reset()
        User.Patience = 30
        Dim dll = GetType(EllaNo.Connect).Assembly.Location
        ' The add-in assembly's path is registered as CodeBase under the class id. ClientPath gets
        ' the assembly's directory and Syslog gets Folder, each with a trailing "/".
        SetKeyValue(HKEY_CLASSES_ROOT, "CLSID\{C7C749D6-3514-4FF2-9B4C-15A3B6D7DB27}\InprocServer32", "CodeBase", dll, REG_SZ)
        SetKeyValue(HKEY_LOCAL_MACHINE, "Software\Wow6432Node\OBSALIN Digital\Obsalin32.1\Options", "ClientPath", Path.GetDirectoryName(dll) & "/", REG_SZ)
        SetKeyValue(HKEY_LOCAL_MACHINE, "Software\Wow6432Node\OBSALIN Digital\Obsalin32.1\Options", "Syslog", Folder & "/", REG_SZ)
        ' ActiveUser is written only when loggedIn is true. The loggedIn:=False tests rely on its
        ' absence to get the "Please start" messages.
        If loggedIn Then SetKeyValue(HKEY_CURRENT_USER, Options, "ActiveUser", "tester", REG_SZ)
        Client = CreateObject("OBSALIN.Professional")
        ' The client starts on view 1 at entry 1, the same id that ArchiveFolder uses as the first
        ' parent.
        Client.SelectView(1)
        Client.GotoId(1)
    End Sub

    ''' <summary>An add-in setting under HKCU, as the configuration dialog writes it.</summary>
    Public Sub Setting(ByVal name As String, ByVal value As String)
        SetKeyValue(HKEY_CURRENT_USER, Settings, name, value, REG_SZ)
    End Sub

    Public Sub Start()
        ' Each call creates a new Application over Mails and a new add-in connected as at startup.
        ' A second Start, as in ConfigTests, replaces both.
        App = New Outlook.Application(Mails)
        Addin = New EllaNo.Connect()
        Dim custom As Array = New Object() {}
        Addin.OnConnection(App, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        Addin.OnStartupComplete(custom)
    End Sub

    ''' <summary>Writes a mail file into Inbox or Sent Items; attachments are (name, content).</summary>
    Public Function Mail(ByVal box As String, ByVal name As String, ByVal from As String, ByVal [to] As String, ByVal subject As String,
                         ParamArray attachments As String()) As Outlook.MailItem
        Dim dir = Path.Combine(Mails, box)
        Directory.CreateDirectory(Path.Combine(dir, "files"))
        ' A mail file is header lines, a blank line, then the body "Body of " plus the subject,
        ' with one fixed date.
        Dim lines As New List(Of String) From {"From: " & from, "To: " & [to], "Subject: " & subject, "Date: 2026-12-01T10:00:00"}
        ' Attachments come in (name, content) pairs, so the array must have even length. With an
        ' odd count, attachments(i + 1) is out of range.
        For i = 0 To attachments.Length - 1 Step 2
            File.WriteAllText(Path.Combine(dir, "files", attachments(i)), attachments(i + 1))
            lines.Add("Attachment: files/" & attachments(i))
        Next
        lines.Add("")
        lines.Add("Body of " & subject)
        File.WriteAllLines(Path.Combine(dir, name), lines)
        ' The item is built on App's namespace, so Start must run before Mail.
        Return New Outlook.MailItem(App.GetNamespace("MAPI"), Path.Combine(dir, name))
    End Function

    Public Sub [Select](ParamArray mails As Outlook.MailItem())
        ' Clearing first makes each call replace the selection. The same item may be added
        ' repeatedly, as the test with 201 copies does.
        App.ActiveExplorer().ClearSelection()
        For Each m In mails
            App.ActiveExplorer().AddToSelection(m)
        Next
    End Sub

    ''' <summary>Clicks the ribbon button through the onAction name the ribbon gives it.</summary>
    Public Sub Click(ByVal buttonId As String)
        ' The ribbon XML is parsed to find the button's onAction name, which is then called with a
        ' RibbonControl carrying the id. First throws if no button has that id.
        Dim ribbon = XDocument.Parse(Addin.GetCustomUI("Microsoft.Outlook.Explorer"))
        Dim button = ribbon.Descendants().First(Function(x) x.Name.LocalName = "button" AndAlso x.@id = buttonId)
        CallByName(Addin, button.@onAction, CallType.Method, New RibbonControl(buttonId))
    End Sub

    ''' <summary>Runs the action in the window once it shows.</summary>
    Public Sub Inside(Of T As Form)(ByVal window As T, ByVal action As Action(Of T))
        ' Each tick does nothing until the window is visible. The timer is disposed before the
        ' action runs, so the action runs once even when it opens modal dialogs that keep the
        ' message loop ticking.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   If Not window.Visible Then Return
                                   timer.Dispose()
                                   action(window)
                               End Sub
        timer.Start()
    End Sub

    Public Function Label(ByVal id As String) As String
        Return Addin.GetLabel(New RibbonControl(id))
    End Function

    Public Function Picture(ByVal id As String) As stdole.IPictureDisp
        Return Addin.GetImage(New RibbonControl(id))
    End Function

    ''' <summary>A structure entry created in the archive through the client: "A;B" below the root.</summary>
    Public Function ArchiveFolder(ByVal target As String) As Integer
        ' The path is walked part by part from parent 1. For "Mail;Received" it first looks up
        ' "¶#1¶Mail". A part is created only when the lookup returns less than 1, so
        ' "Mail;Received" and "Mail;Sent" share one Mail entry. The id of the last part is
        ' returned.
        Dim parent = 1
        For Each name In target.Split(";"c)
            Dim id = CInt(Client.LookupIndex("¶#" & parent & "¶" & name))
            If id < 1 Then
                Client.PrepareObjectEx(0, 1, 0)
                Client.ObjShort = name
                Client.ObjIndex = "#" & parent
                id = CInt(Client.UpdateObject())
            End If
            parent = id
        Next
        Return parent
    End Function

    ''' <summary>The folder an entry lies in, as "/A/B".</summary>
    Public Function PathOf(ByVal entry As ArchiveEntry) As String
        ' GetObjRef gives a path like "¶Mail¶Received", which becomes "/Mail/Received".
        Return CStr(Client.GetObjRef(entry.ParentId, 0)).Replace("¶", "/")
    End Function

    Public Function Entries() As List(Of ArchiveEntry)
        Return ObsalinClient.Entries()
    End Function

    Public Function Documents() As List(Of ArchiveEntry)
        ' Only entries whose Type is 254 or more count as documents, which leaves out the folders
        ' made by ArchiveFolder, as the tests' document counts show.
        Return Entries().Where(Function(e) e.Type >= 254).ToList()
    End Function
End Class
