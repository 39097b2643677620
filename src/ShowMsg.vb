' A form whose handlers are all empty except the timer tick, which disables the form and stops the
' timer, so each timer start yields one tick.
Option Strict Off
Option Explicit On
Friend Class ShowMsg
	Inherits System.Windows.Forms.Form
	Private Sub Timer1_Timer()
	End Sub
	
	Private Sub OlItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OlItem.Click
	End Sub
	
	Private Sub msg_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles msg.Paint
	End Sub
	
	Private Sub ShowMsg_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
	End Sub
	
	Public Sub test()

	End Sub
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' A disabled form stays visible but takes no input on any of its controls.
        Me.Enabled = False
        Timer1.Stop()
	End Sub
End Class
