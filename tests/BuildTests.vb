Imports System.Windows.Forms
Imports Xunit

Public Class BuildTests
    <Fact>
    Public Sub EachFormOpensWithItsResources()
        For Each f As Form In {New EllaNo.AutoSendDialog, New EllaNo.ColorDlg, New EllaNo.ConfigFrm, New EllaNo.ShowMsg, New EllaNo.OBSALINMailFrm}
            f.Show()
            Assert.NotNull(f.Icon)
            f.Close()
        Next
    End Sub
End Class
