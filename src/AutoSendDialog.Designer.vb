<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class AutoSendDialog
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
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
	Public WithEvents CancelBtn As System.Windows.Forms.Button
	Public WithEvents NoTransfer As System.Windows.Forms.Button
	Public WithEvents ManualTarget As System.Windows.Forms.Button
	Public WithEvents AutoTarget As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoSendDialog))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.NoTransfer = New System.Windows.Forms.Button()
        Me.ManualTarget = New System.Windows.Forms.Button()
        Me.AutoTarget = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CancelBtn
        '
        Me.CancelBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CancelBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelBtn.Location = New System.Drawing.Point(16, 136)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelBtn.Size = New System.Drawing.Size(201, 33)
        Me.CancelBtn.TabIndex = 3
        Me.CancelBtn.Text = "Abbruch"
        Me.CancelBtn.UseVisualStyleBackColor = False
        '
        'NoTransfer
        '
        Me.NoTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.NoTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.NoTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NoTransfer.Location = New System.Drawing.Point(16, 96)
        Me.NoTransfer.Name = "NoTransfer"
        Me.NoTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NoTransfer.Size = New System.Drawing.Size(201, 34)
        Me.NoTransfer.TabIndex = 2
        Me.NoTransfer.Text = "Keine Ablage dieser Email"
        Me.NoTransfer.UseVisualStyleBackColor = False
        '
        'ManualTarget
        '
        Me.ManualTarget.BackColor = System.Drawing.SystemColors.Control
        Me.ManualTarget.Cursor = System.Windows.Forms.Cursors.Default
        Me.ManualTarget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ManualTarget.Location = New System.Drawing.Point(16, 56)
        Me.ManualTarget.Name = "ManualTarget"
        Me.ManualTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ManualTarget.Size = New System.Drawing.Size(201, 34)
        Me.ManualTarget.TabIndex = 1
        Me.ManualTarget.Text = "Ablageziel manuell auswählen"
        Me.ManualTarget.UseVisualStyleBackColor = False
        '
        'AutoTarget
        '
        Me.AutoTarget.BackColor = System.Drawing.SystemColors.Control
        Me.AutoTarget.Cursor = System.Windows.Forms.Cursors.Default
        Me.AutoTarget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AutoTarget.Location = New System.Drawing.Point(16, 16)
        Me.AutoTarget.Name = "AutoTarget"
        Me.AutoTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AutoTarget.Size = New System.Drawing.Size(201, 34)
        Me.AutoTarget.TabIndex = 0
        Me.AutoTarget.Text = "Automatische Ablage"
        Me.AutoTarget.UseVisualStyleBackColor = False
        '
        'AutoSendDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(233, 182)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.NoTransfer)
        Me.Controls.Add(Me.ManualTarget)
        Me.Controls.Add(Me.AutoTarget)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(184, 250)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutoSendDialog"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ablage Optionen"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
