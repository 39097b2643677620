''' <summary>
''' Form whose MailAbort button turns itself off when clicked.
''' </summary>
Friend Class OBSALINMailFrm
    Inherits System.Windows.Forms.Form

    Private Sub MailAbort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MailAbort.Click
        MailAbort.Enabled = False
    End Sub
End Class
