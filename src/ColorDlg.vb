Friend Class ColorDlg
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Closing as a modal dialog keeps the form and the ColorList selection for the caller to read.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub
	Private Sub ColorDlg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
	End Sub
End Class
