<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowMsg
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents OlAtt As System.Windows.Forms.Label
    Public WithEvents OlItem As System.Windows.Forms.Label
    Public WithEvents msg As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowMsg))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OlAtt = New System.Windows.Forms.Label
        Me.OlItem = New System.Windows.Forms.Label
        Me.msg = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1500
        '
        'OlAtt
        '
        Me.OlAtt.BackColor = System.Drawing.SystemColors.Control
        Me.OlAtt.Cursor = System.Windows.Forms.Cursors.Default
        Me.OlAtt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OlAtt.Location = New System.Drawing.Point(16, 47)
        Me.OlAtt.Name = "OlAtt"
        Me.OlAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OlAtt.Size = New System.Drawing.Size(373, 21)
        Me.OlAtt.TabIndex = 2
        '
        'OlItem
        '
        Me.OlItem.BackColor = System.Drawing.SystemColors.Control
        Me.OlItem.Cursor = System.Windows.Forms.Cursors.Default
        Me.OlItem.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OlItem.Location = New System.Drawing.Point(16, 22)
        Me.OlItem.Name = "OlItem"
        Me.OlItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OlItem.Size = New System.Drawing.Size(377, 25)
        Me.OlItem.TabIndex = 1
        '
        'msg
        '
        Me.msg.BackColor = System.Drawing.SystemColors.Control
        Me.msg.Cursor = System.Windows.Forms.Cursors.Default
        Me.msg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.msg.Location = New System.Drawing.Point(16, 91)
        Me.msg.Name = "msg"
        Me.msg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.msg.Size = New System.Drawing.Size(369, 24)
        Me.msg.TabIndex = 0
        '
        'ShowMsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(404, 129)
        Me.Controls.Add(Me.OlAtt)
        Me.Controls.Add(Me.OlItem)
        Me.Controls.Add(Me.msg)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ShowMsg"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Message"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
