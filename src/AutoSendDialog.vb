''' <summary>
''' Each button handler sets the three public flags to its own combination and then hides the form,
''' so the caller reads bAutoTarget, bManualTarget and bCancelBtnPressed to learn which button was
''' pressed. bDebugMode is set from outside and only gates trace lines written during load.
''' </summary>
Friend Class AutoSendDialog
    Inherits System.Windows.Forms.Form
    Public bAutoTarget As Boolean
    Public bManualTarget As Boolean
    Public bCancelBtnPressed As Boolean
    Public bDebugMode As Boolean

    Private Sub AutoTarget_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AutoTarget.Click
        bAutoTarget = True
        bManualTarget = False
        bCancelBtnPressed = False
        Me.Hide()
    End Sub

    Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click
        bAutoTarget = False
        bManualTarget = False
        bCancelBtnPressed = True
        Me.Hide()
    End Sub

    Private Sub AutoSendDialog_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Functions.dfile must already be open when the form loads with bDebugMode True.
        If bDebugMode = True Then
            Functions.dfile.WriteLine("FormLoad AutoSendDialog, SetWindowPos hwnd, -1, 0, 0, 0, 0, 1")
        End If
        If bDebugMode = True Then
            Functions.dfile.WriteLine("End Formload AutoSendDialog")
        End If
    End Sub

    Private Sub ManualTarget_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ManualTarget.Click
        bAutoTarget = False
        bManualTarget = True
        bCancelBtnPressed = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' All three flags end False here, which is what tells this choice apart from the other three
    ''' buttons.
    ''' </summary>
    Private Sub NoTransfer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NoTransfer.Click
        bAutoTarget = False
        bManualTarget = False
        bCancelBtnPressed = False
        Me.Hide()
    End Sub
End Class
