<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OBSALINMailFrm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents MailAbort As System.Windows.Forms.Button
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents MailStatus As System.Windows.Forms.Label
    Public WithEvents MailTotal As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents MailNo As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents MailShort As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OBSALINMailFrm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MailAbort = New System.Windows.Forms.Button()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.MailStatus = New System.Windows.Forms.Label()
        Me.MailTotal = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MailNo = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MailShort = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MailAbort
        '
        Me.MailAbort.BackColor = System.Drawing.SystemColors.Control
        Me.MailAbort.Cursor = System.Windows.Forms.Cursors.Default
        Me.MailAbort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MailAbort.Location = New System.Drawing.Point(200, 164)
        Me.MailAbort.Name = "MailAbort"
        Me.MailAbort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MailAbort.Size = New System.Drawing.Size(73, 25)
        Me.MailAbort.TabIndex = 7
        Me.MailAbort.Text = "Abbruch"
        Me.MailAbort.UseVisualStyleBackColor = False
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.SystemColors.Control
        Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
        Me.Picture1.Location = New System.Drawing.Point(12, 16)
        Me.Picture1.Name = "Picture1"
        Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture1.Size = New System.Drawing.Size(41, 37)
        Me.Picture1.TabIndex = 0
        '
        'MailStatus
        '
        Me.MailStatus.BackColor = System.Drawing.SystemColors.Control
        Me.MailStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.MailStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MailStatus.Location = New System.Drawing.Point(16, 164)
        Me.MailStatus.Name = "MailStatus"
        Me.MailStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MailStatus.Size = New System.Drawing.Size(173, 25)
        Me.MailStatus.TabIndex = 8
        Me.MailStatus.Text = "Label2"
        '
        'MailTotal
        '
        Me.MailTotal.BackColor = System.Drawing.SystemColors.Control
        Me.MailTotal.Cursor = System.Windows.Forms.Cursors.Default
        Me.MailTotal.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MailTotal.Location = New System.Drawing.Point(136, 108)
        Me.MailTotal.Name = "MailTotal"
        Me.MailTotal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MailTotal.Size = New System.Drawing.Size(57, 25)
        Me.MailTotal.TabIndex = 6
        Me.MailTotal.Text = "y"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(124, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(9, 25)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "/"
        '
        'MailNo
        '
        Me.MailNo.BackColor = System.Drawing.SystemColors.Control
        Me.MailNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.MailNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MailNo.Location = New System.Drawing.Point(96, 108)
        Me.MailNo.Name = "MailNo"
        Me.MailNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MailNo.Size = New System.Drawing.Size(25, 25)
        Me.MailNo.TabIndex = 4
        Me.MailNo.Text = "x"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(16, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(45, 25)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "EMail"
        '
        'MailShort
        '
        Me.MailShort.BackColor = System.Drawing.SystemColors.Control
        Me.MailShort.Cursor = System.Windows.Forms.Cursors.Default
        Me.MailShort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MailShort.Location = New System.Drawing.Point(16, 72)
        Me.MailShort.Name = "MailShort"
        Me.MailShort.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MailShort.Size = New System.Drawing.Size(253, 25)
        Me.MailShort.TabIndex = 2
        Me.MailShort.Text = "Label2"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(68, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(201, 45)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Übertragen der ausgewählten Emails ins OBSALIN Archiv"
        '
        'OBSALINMailFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(291, 201)
        Me.Controls.Add(Me.MailAbort)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me.MailStatus)
        Me.Controls.Add(Me.MailTotal)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.MailNo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.MailShort)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OBSALINMailFrm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OBSALIN Email Transfer"
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
