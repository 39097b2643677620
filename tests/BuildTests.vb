Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' These tests check that the forms load their icons and images and that the ribbon XML fits the
''' add-in's callbacks.
''' </summary>
Public Class BuildTests
    <Fact>
    Public Sub EachFormOpensWithItsResources()
        Dim config As New EllaNo.ConfigFrm
        Dim progress As New EllaNo.OBSALINMailFrm
        ' Each form is shown so that its resources are loaded. The form's name is passed as the
        ' message, so a failure names the form.
        For Each f As Form In {New EllaNo.AutoSendDialog, New EllaNo.ColorDlg, config, New EllaNo.ShowMsg, progress}
            f.Show()
            Assert.True(f.Icon IsNot Nothing, f.Name)
        Next
        For Each box In {config.ObsalinAutoSaveMask, config.ObsalinAutoSaveBmp, config.OffConfigBmp, config.OffBmp, config.OffSearchBmp, config.ConfigMask, config.BmpMask, config.SearchMask, progress.Picture1}
            Assert.True(box.Image IsNot Nothing, box.Name)
        Next
        ' OpenForms is copied with ToList first, because closing a form removes it from the
        ' collection being looped over.
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    <Fact>
    Public Sub RibbonGivesTheTabToTheExplorerOnlyAndEachCallbackExists()
        Dim addin As New EllaNo.Connect
        Dim ui = XDocument.Parse(addin.GetCustomUI("Microsoft.Outlook.Explorer"))
        Assert.Equal("OBSALIN", ui.Descendants().First(Function(x) x.Name.LocalName = "tab").@label)
        Dim callbacks = ui.Descendants().SelectMany(Function(x) x.Attributes()).Where(Function(a) {"getLabel", "getImage", "onAction"}.Contains(a.Name.LocalName)).ToList()
        ' 13 counts the getLabel, getImage and onAction attributes across the whole Explorer
        ' ribbon. Each value must name a public instance method on Connect, which is how
        ' Session.Click calls it through CallByName.
        Assert.Equal(13, callbacks.Count)
        For Each callback In callbacks
            Assert.NotNull(GetType(EllaNo.Connect).GetMethod(callback.Value, BindingFlags.Public Or BindingFlags.Instance))
        Next
        ' Any other ribbon id gets an empty string, so a mail read window gets no custom ribbon.
        Assert.Equal("", addin.GetCustomUI("Microsoft.Outlook.Mail.Read"))
    End Sub
End Class
