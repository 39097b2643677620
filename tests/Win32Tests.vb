Imports System.IO
Imports EllaNo.Functions
Imports Xunit

Public Class Win32Tests
    <Fact>
    Public Sub RegistryValuesReadBackPerRootAndLandInAPlainRegistryFile()
        Dim s As New Session()
        Assert.True(SetKeyValue(HKEY_CURRENT_USER, "Software\Test", "Name", "user value", REG_SZ))
        Assert.True(SetKeyValue(HKEY_LOCAL_MACHINE, "Software\Test", "Name", "C:\machine ""value""", REG_SZ))
        ' Key path and value name are matched without regard to case: "software\TEST" and "name"
        ' find what was stored as "Software\Test" and "Name".
        Assert.Equal("user value", GetKeyValueEx(HKEY_CURRENT_USER, "software\TEST", "name"))
        Assert.Equal("C:\machine ""value""", GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\Test", "Name"))
        ' Appending "" turns a Nothing result into "", so a missing value and a missing key pass
        ' whether the lookup returns Nothing or an empty string.
        Assert.Equal("", GetKeyValueEx(HKEY_CURRENT_USER, "Software\Test", "Missing") & "")
        Assert.Equal("", GetKeyValueEx(HKEY_CURRENT_USER, "Software\Missing", "Name") & "")
        ' An empty key path is refused with False.
        Assert.False(SetKeyValue(HKEY_CURRENT_USER, "", "Name", "x", REG_SZ))
        Dim text = File.ReadAllText(Environment.GetEnvironmentVariable("WIN32_REGISTRY"))
        Assert.StartsWith("REGEDIT4", text)
        Assert.Contains("[HKEY_CURRENT_USER\Software\Test]" & vbLf & """Name""=""user value""", text)
        ' In the REGEDIT4 text, backslashes and quotes inside a value are escaped as \\ and \".
        Assert.Contains("[HKEY_LOCAL_MACHINE\Software\Test]" & vbLf & """Name""=""C:\\machine \""value\""""", text)
    End Sub

    <Theory>
    <InlineData("0", "1", 0)>
    <InlineData("n", Nothing, 0)>
    <InlineData("N", Nothing, 0)>
    <InlineData("j", "0", 1)>
    <InlineData(Nothing, "0", 0)>
    <InlineData(Nothing, Nothing, 1)>
    Public Sub OwnRegistrationReadsTheUserValueBeforeTheMachineValue(ByVal user As String, ByVal machine As String, ByVal expected As Integer)
        Dim s As New Session()
        ' The cases show that a user value wins over the machine value whenever both exist. "n"
        ' and "N" both give 0, "j" gives 1 despite a machine "0", and 1 results when neither value
        ' is set.
        If user IsNot Nothing Then s.Setting("Ownreg", user)
        If machine IsNot Nothing Then SetKeyValue(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "Ownreg", machine, REG_SZ)
        bAutoSaveBtnClicked = True
        Assert.Equal("tester", GetActiveUser())
        ' Resetting the shared flag keeps later tests from starting with it set.
        bAutoSaveBtnClicked = False
        Assert.Equal(expected, OwnReg)
    End Sub

    <Fact>
    Public Sub IniValuesAreReadWithBackslashPaths()
        Dim s As New Session()
        Dim ini = Path.Combine(s.Folder, "Test.ini")
        File.WriteAllLines(ini, {"[English]", " Greeting = Hello there ", "[Other]", "Greeting=No"})
        Dim value As String = Nothing
        Dim addin As New EllaNo.Outladdin
        ' Backslash paths, an upper-case section and a lower-case key still find the value, with
        ' surrounding spaces trimmed. The [Other] section's Greeting is not read.
        addin.OBSALINReadBigIni(ini.Replace("/", "\"), "ENGLISH", "greeting", value)
        Assert.Equal("Hello there", value)
        ' A key that is missing overwrites the earlier "Hello there" with "", rather than leaving
        ' the value unchanged.
        addin.OBSALINReadBigIni(ini, "English", "Missing", value)
        Assert.Equal("", value)
    End Sub

    <Fact>
    Public Sub TimeStringIsTheLocalTime()
        Dim before = Date.Now
        Dim text = New EllaNo.Outladdin().GetTimeStr()
        Dim parsed = Date.ParseExact(text, "yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture)
        ' The text has no fractions of a second, so the lower bound is one second before the call.
        Assert.InRange(parsed, before.AddSeconds(-1), Date.Now)
    End Sub
End Class
