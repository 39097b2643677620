Imports System.IO
Imports EllaNo.Functions
Imports Xunit

Public Class StartTests
    <Fact>
    Public Sub ConnectingWritesTheVersionAndInDebugModeTheLog()
        Dim s As New Session()
        ' Setting Debug to "1" turns on debug mode, which makes Start name the log file in a
        ' message and write to it.
        s.Setting("Debug", "1")
        ' Supplies an "OK" reply before Start so the debug-mode message can be answered and then
        ' found in User.Seen.
        User.Answer("OK")
        s.Start()
        Dim log = Path.Combine(Path.GetTempPath(), "NorvoBex.log")
        Dim dll = GetType(EllaNo.Connect).Assembly.Location
        Dim version = Diagnostics.FileVersionInfo.GetVersionInfo(dll).FileVersion
        ' The stored value joins the assembly's file version and its full path with " @ ", under
        ' the add-in's entry in the user's Versions key.
        Assert.Equal(version & " @ " & dll, GetKeyValueEx(HKEY_CURRENT_USER, "SOFTWARE\OBSALIN Digital\Versions", "Microsoft Outlook Add-In (JalneTo.dll)"))
        Assert.Contains(User.Seen, Function(w) w.Contains("Debug mode, LOG-File name is: " & log))
        ' The log must already hold an OpenTmpFile entry after Start, so writing to it begins
        ' during startup.
        Assert.Contains("OpenTmpFile: ", File.ReadAllText(log))
        ' Disconnects the add-in as on host shutdown once all checks have passed.
        s.Addin.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, New Object() {})
    End Sub

    <Fact>
    Public Sub LabelsComeFromTheIniInItsLanguage()
        Dim s As New Session()
        s.Start()
        Assert.Equal("Archive", s.Label("ButtonTransfer"))
        Assert.Equal("Auto transfer", s.Label("ButtonAutoTransfer"))
        Assert.Equal("Search", s.Label("ButtonSearch"))
        Assert.Equal("Settings", s.Label("ButtonCfg"))
        Assert.Equal("OBSALIN", s.Label("ObsalinGroup"))
        ' An id with no entry gives an empty string, not Nothing.
        Assert.Equal("", s.Label("Unknown"))
    End Sub

    <Fact>
    Public Sub WithoutALanguageInTheRegistryOrTheClientsIniTheTextsAreInOutlooks()
        Dim s As New Session()
        Dim client = Directory.CreateDirectory(Path.Combine(s.Folder, "client")).FullName
        Dim ini = Path.Combine(Path.GetDirectoryName(GetType(EllaNo.Connect).Assembly.Location), "ObsalinMakro.ini")
        ' Copies the shipped ini into the client folder without its Language= lines, so that ini
        ' names no language.
        File.WriteAllLines(Path.Combine(client, "ObsalinMakro.ini"), File.ReadAllLines(ini).Where(Function(l) Not l.StartsWith("Language=")))
        ' Points ClientPath at that folder, with a trailing slash, so Start reads the stripped
        ' ini. The registry holds no language either, so the settings form title must come from
        ' the Outlook language.
        SetKeyValue(HKEY_LOCAL_MACHINE, "Software\Wow6432Node\OBSALIN Digital\Obsalin32.1\Options", "ClientPath", client & "/", REG_SZ)
        s.Start()
        Assert.Equal("OBSALIN for Outlook - Settings", EllaNo.My.MyProject.Forms.ConfigFrm.Text)
    End Sub

    <Fact>
    Public Sub ImagesArePicturesOfTheButtonsPngs()
        Dim s As New Session()
        s.Start()
        For Each button In {"ButtonTransfer", "ButtonAutoTransfer", "ButtonSearch", "ButtonCfg"}
            Dim picture = s.Picture(button)
            ' Each of the four button images must be type 1 and 847 by 847. The group id has no
            ' image and gives Nothing.
            Assert.Equal(1, picture.Type)
            Assert.Equal(847, picture.Width)
            Assert.Equal(847, picture.Height)
        Next
        Assert.Null(s.Picture("ObsalinGroup"))
    End Sub
End Class
