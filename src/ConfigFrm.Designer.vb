<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigFrm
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
	Public WithEvents ObsalinAutoSaveMask As System.Windows.Forms.PictureBox
	Public WithEvents ObsalinAutoSaveBmp As System.Windows.Forms.PictureBox
  Public WithEvents OffConfigBmp As System.Windows.Forms.PictureBox
  Public WithEvents OffBmp As System.Windows.Forms.PictureBox
  Public WithEvents OffSearchBmp As System.Windows.Forms.PictureBox
  Public WithEvents ConfigMask As System.Windows.Forms.PictureBox
  Public WithEvents BmpMask As System.Windows.Forms.PictureBox
  Public WithEvents SearchMask As System.Windows.Forms.PictureBox
  Public WithEvents OKButton As System.Windows.Forms.Button
  Public WithEvents ObsalinNotActive As System.Windows.Forms.Label
  Public WithEvents f As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
  'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigFrm))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ObsalinAutoSaveMask = New System.Windows.Forms.PictureBox
		Me.ObsalinAutoSaveBmp = New System.Windows.Forms.PictureBox
		Me.OffConfigBmp = New System.Windows.Forms.PictureBox
		Me.OffBmp = New System.Windows.Forms.PictureBox
		Me.OffSearchBmp = New System.Windows.Forms.PictureBox
		Me.ConfigMask = New System.Windows.Forms.PictureBox
		Me.BmpMask = New System.Windows.Forms.PictureBox
		Me.SearchMask = New System.Windows.Forms.PictureBox
		Me.OKButton = New System.Windows.Forms.Button
		Me.ObsalinNotActive = New System.Windows.Forms.Label
		Me.f = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(Me.components)
		Me.TabPage4 = New System.Windows.Forms.TabPage
		Me.ArchivedPrefix = New System.Windows.Forms.TextBox
		Me.CheckArchive = New System.Windows.Forms.CheckBox
		Me.GetArchiveName = New System.Windows.Forms.Button
		Me.cbSavedPrefix = New System.Windows.Forms.CheckBox
		Me.EmailArchive = New System.Windows.Forms.TextBox
		Me.TabPage3 = New System.Windows.Forms.TabPage
		Me.AutoSendShowDialog = New System.Windows.Forms.CheckBox
		Me.ShowEditObject = New System.Windows.Forms.CheckBox
		Me.cbAutoSavePrefix = New System.Windows.Forms.CheckBox
		Me.AutoSavePrefix = New System.Windows.Forms.TextBox
		Me.MyNameIndex = New System.Windows.Forms.CheckBox
		Me.ColorSended = New System.Windows.Forms.TextBox
		Me.ColorReceived = New System.Windows.Forms.TextBox
		Me.AutoSaveBtnTargetSended = New System.Windows.Forms.TextBox
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.RegAndOwnIndex = New System.Windows.Forms.CheckBox
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.AutoSaveBtnTarget = New System.Windows.Forms.TextBox
		Me.OwnIndex = New System.Windows.Forms.CheckBox
		Me.AutoTransfer = New System.Windows.Forms.CheckBox
		Me.NotDocLevel = New System.Windows.Forms.CheckBox
		Me.AutoSendTarget = New System.Windows.Forms.TextBox
		Me.Picture3 = New System.Windows.Forms.Panel
		Me.ShowTree = New System.Windows.Forms.Button
		Me.ColorInfo1 = New System.Windows.Forms.Button
		Me.ColorInfo = New System.Windows.Forms.Button
		Me.ShowTree2 = New System.Windows.Forms.Button
		Me.ShowTree1 = New System.Windows.Forms.Button
		Me.ColorTxt = New System.Windows.Forms.Label
		Me.AutoSendTargetTxt = New System.Windows.Forms.Label
		Me.AutoSaveBtnTargetTxtSended = New System.Windows.Forms.Label
		Me.AutoSaveBtnTargetTxt = New System.Windows.Forms.Label
		Me.TabPage2 = New System.Windows.Forms.TabPage
		Me.ObsalinObjTypeMail = New System.Windows.Forms.CheckBox
		Me.GotoId = New System.Windows.Forms.CheckBox
		Me.IgnoreAdditionalRecipients = New System.Windows.Forms.CheckBox
		Me.ObjShortWithA = New System.Windows.Forms.CheckBox
		Me.DebugMode = New System.Windows.Forms.CheckBox
		Me.ManualTarget = New System.Windows.Forms.CheckBox
		Me.DeleteSavedDocuments = New System.Windows.Forms.CheckBox
		Me.ShowIndexForm = New System.Windows.Forms.CheckBox
		Me.OnlyMailbox = New System.Windows.Forms.CheckBox
		Me.ShowSuccessMsg = New System.Windows.Forms.CheckBox
		Me.Note = New System.Windows.Forms.Label
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.DlgMsgAttasAtt = New System.Windows.Forms.RadioButton
		Me.MsgFormatAttAsDocs = New System.Windows.Forms.RadioButton
		Me.MsgFormat = New System.Windows.Forms.RadioButton
		Me.OnlyAtt = New System.Windows.Forms.RadioButton
		Me.AttAsSingle = New System.Windows.Forms.RadioButton
		Me.TxtFormat = New System.Windows.Forms.RadioButton
		Me.PrinterAndFileAtt = New System.Windows.Forms.RadioButton
		Me.PrinterAndAtt = New System.Windows.Forms.RadioButton
		Me.UsePrinter = New System.Windows.Forms.RadioButton
		Me.Label1 = New System.Windows.Forms.Label
		Me.TabStrip1 = New System.Windows.Forms.TabControl
		CType(Me.ObsalinAutoSaveMask, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ObsalinAutoSaveBmp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OffConfigBmp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OffBmp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OffSearchBmp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ConfigMask, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.BmpMask, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.SearchMask, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.f, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabPage4.SuspendLayout()
		Me.TabPage3.SuspendLayout()
		Me.Picture3.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.TabStrip1.SuspendLayout()
		Me.SuspendLayout()
		'
		'ObsalinAutoSaveMask
		'
		Me.ObsalinAutoSaveMask.BackColor = System.Drawing.SystemColors.Control
		Me.ObsalinAutoSaveMask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.ObsalinAutoSaveMask.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObsalinAutoSaveMask.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObsalinAutoSaveMask.Image = CType(resources.GetObject("ObsalinAutoSaveMask.Image"), System.Drawing.Image)
		Me.ObsalinAutoSaveMask.Location = New System.Drawing.Point(308, 319)
		Me.ObsalinAutoSaveMask.Name = "ObsalinAutoSaveMask"
		Me.ObsalinAutoSaveMask.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObsalinAutoSaveMask.Size = New System.Drawing.Size(25, 25)
		Me.ObsalinAutoSaveMask.TabIndex = 39
		Me.ObsalinAutoSaveMask.TabStop = False
		Me.ObsalinAutoSaveMask.Visible = False
		'
		'ObsalinAutoSaveBmp
		'
		Me.ObsalinAutoSaveBmp.BackColor = System.Drawing.SystemColors.Control
		Me.ObsalinAutoSaveBmp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.ObsalinAutoSaveBmp.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObsalinAutoSaveBmp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObsalinAutoSaveBmp.Image = CType(resources.GetObject("ObsalinAutoSaveBmp.Image"), System.Drawing.Image)
		Me.ObsalinAutoSaveBmp.Location = New System.Drawing.Point(308, 287)
		Me.ObsalinAutoSaveBmp.Name = "ObsalinAutoSaveBmp"
		Me.ObsalinAutoSaveBmp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObsalinAutoSaveBmp.Size = New System.Drawing.Size(25, 25)
		Me.ObsalinAutoSaveBmp.TabIndex = 38
		Me.ObsalinAutoSaveBmp.TabStop = False
		Me.ObsalinAutoSaveBmp.Visible = False
		'
		'OffConfigBmp
		'
		Me.OffConfigBmp.BackColor = System.Drawing.SystemColors.Control
		Me.OffConfigBmp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.OffConfigBmp.Cursor = System.Windows.Forms.Cursors.Default
		Me.OffConfigBmp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OffConfigBmp.Image = CType(resources.GetObject("OffConfigBmp.Image"), System.Drawing.Image)
		Me.OffConfigBmp.Location = New System.Drawing.Point(204, 287)
		Me.OffConfigBmp.Name = "OffConfigBmp"
		Me.OffConfigBmp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OffConfigBmp.Size = New System.Drawing.Size(25, 25)
		Me.OffConfigBmp.TabIndex = 37
		Me.OffConfigBmp.TabStop = False
		Me.OffConfigBmp.Visible = False
		'
		'OffBmp
		'
		Me.OffBmp.BackColor = System.Drawing.SystemColors.Control
		Me.OffBmp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.OffBmp.Cursor = System.Windows.Forms.Cursors.Default
		Me.OffBmp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OffBmp.Image = CType(resources.GetObject("OffBmp.Image"), System.Drawing.Image)
		Me.OffBmp.Location = New System.Drawing.Point(236, 287)
		Me.OffBmp.Name = "OffBmp"
		Me.OffBmp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OffBmp.Size = New System.Drawing.Size(25, 25)
		Me.OffBmp.TabIndex = 36
		Me.OffBmp.TabStop = False
		Me.OffBmp.Visible = False
		'
		'OffSearchBmp
		'
		Me.OffSearchBmp.BackColor = System.Drawing.SystemColors.Control
		Me.OffSearchBmp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.OffSearchBmp.Cursor = System.Windows.Forms.Cursors.Default
		Me.OffSearchBmp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OffSearchBmp.Image = CType(resources.GetObject("OffSearchBmp.Image"), System.Drawing.Image)
		Me.OffSearchBmp.Location = New System.Drawing.Point(268, 287)
		Me.OffSearchBmp.Name = "OffSearchBmp"
		Me.OffSearchBmp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OffSearchBmp.Size = New System.Drawing.Size(25, 25)
		Me.OffSearchBmp.TabIndex = 35
		Me.OffSearchBmp.TabStop = False
		Me.OffSearchBmp.Visible = False
		'
		'ConfigMask
		'
		Me.ConfigMask.BackColor = System.Drawing.SystemColors.Control
		Me.ConfigMask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.ConfigMask.Cursor = System.Windows.Forms.Cursors.Default
		Me.ConfigMask.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ConfigMask.Image = CType(resources.GetObject("ConfigMask.Image"), System.Drawing.Image)
		Me.ConfigMask.Location = New System.Drawing.Point(204, 319)
		Me.ConfigMask.Name = "ConfigMask"
		Me.ConfigMask.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ConfigMask.Size = New System.Drawing.Size(25, 25)
		Me.ConfigMask.TabIndex = 32
		Me.ConfigMask.TabStop = False
		Me.ConfigMask.Visible = False
		'
		'BmpMask
		'
		Me.BmpMask.BackColor = System.Drawing.SystemColors.Control
		Me.BmpMask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.BmpMask.Cursor = System.Windows.Forms.Cursors.Default
		Me.BmpMask.ForeColor = System.Drawing.SystemColors.ControlText
		Me.BmpMask.Image = CType(resources.GetObject("BmpMask.Image"), System.Drawing.Image)
		Me.BmpMask.Location = New System.Drawing.Point(236, 319)
		Me.BmpMask.Name = "BmpMask"
		Me.BmpMask.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.BmpMask.Size = New System.Drawing.Size(25, 25)
		Me.BmpMask.TabIndex = 30
		Me.BmpMask.TabStop = False
		Me.BmpMask.Visible = False
		'
		'SearchMask
		'
		Me.SearchMask.BackColor = System.Drawing.SystemColors.Control
		Me.SearchMask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.SearchMask.Cursor = System.Windows.Forms.Cursors.Default
		Me.SearchMask.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SearchMask.Image = CType(resources.GetObject("SearchMask.Image"), System.Drawing.Image)
		Me.SearchMask.Location = New System.Drawing.Point(268, 319)
		Me.SearchMask.Name = "SearchMask"
		Me.SearchMask.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SearchMask.Size = New System.Drawing.Size(25, 25)
		Me.SearchMask.TabIndex = 26
		Me.SearchMask.TabStop = False
		Me.SearchMask.Visible = False
		'
		'OKButton
		'
		Me.OKButton.BackColor = System.Drawing.SystemColors.Control
		Me.OKButton.Cursor = System.Windows.Forms.Cursors.Default
		Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.OKButton.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OKButton.Location = New System.Drawing.Point(338, 424)
		Me.OKButton.Name = "OKButton"
		Me.OKButton.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OKButton.Size = New System.Drawing.Size(81, 25)
		Me.OKButton.TabIndex = 46
		Me.OKButton.Text = "OK"
		Me.OKButton.UseVisualStyleBackColor = False
		'
		'ObsalinNotActive
		'
		Me.ObsalinNotActive.BackColor = System.Drawing.SystemColors.Control
		Me.ObsalinNotActive.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObsalinNotActive.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObsalinNotActive.Location = New System.Drawing.Point(208, 426)
		Me.ObsalinNotActive.Name = "ObsalinNotActive"
		Me.ObsalinNotActive.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObsalinNotActive.Size = New System.Drawing.Size(177, 17)
		Me.ObsalinNotActive.TabIndex = 49
		Me.ObsalinNotActive.Text = "OBSALIN nicht aktiv"
		Me.ObsalinNotActive.Visible = False
		'
		'TabPage4
		'
		Me.TabPage4.Controls.Add(Me.ArchivedPrefix)
		Me.TabPage4.Controls.Add(Me.ObsalinAutoSaveMask)
		Me.TabPage4.Controls.Add(Me.ObsalinAutoSaveBmp)
		Me.TabPage4.Controls.Add(Me.CheckArchive)
		Me.TabPage4.Controls.Add(Me.OffConfigBmp)
		Me.TabPage4.Controls.Add(Me.GetArchiveName)
		Me.TabPage4.Controls.Add(Me.OffBmp)
		Me.TabPage4.Controls.Add(Me.cbSavedPrefix)
		Me.TabPage4.Controls.Add(Me.OffSearchBmp)
		Me.TabPage4.Controls.Add(Me.EmailArchive)
		Me.TabPage4.Controls.Add(Me.ConfigMask)
		Me.TabPage4.Controls.Add(Me.ObsalinNotActive)
		Me.TabPage4.Controls.Add(Me.BmpMask)
		Me.TabPage4.Controls.Add(Me.SearchMask)
		Me.TabPage4.Location = New System.Drawing.Point(4, 22)
		Me.TabPage4.Name = "TabPage4"
		Me.TabPage4.Size = New System.Drawing.Size(403, 380)
		Me.TabPage4.TabIndex = 3
		Me.TabPage4.Text = "TabPage4"
		Me.TabPage4.UseVisualStyleBackColor = True
		'
		'ArchivedPrefix
		'
		Me.ArchivedPrefix.AcceptsReturn = True
		Me.ArchivedPrefix.BackColor = System.Drawing.SystemColors.Window
		Me.ArchivedPrefix.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ArchivedPrefix.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ArchivedPrefix.Location = New System.Drawing.Point(312, 147)
		Me.ArchivedPrefix.MaxLength = 0
		Me.ArchivedPrefix.Name = "ArchivedPrefix"
		Me.ArchivedPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ArchivedPrefix.Size = New System.Drawing.Size(57, 20)
		Me.ArchivedPrefix.TabIndex = 65
		Me.ArchivedPrefix.Text = "[ELOA]"
		'
		'CheckArchive
		'
		Me.CheckArchive.BackColor = System.Drawing.SystemColors.Window
		Me.CheckArchive.Cursor = System.Windows.Forms.Cursors.Default
		Me.CheckArchive.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CheckArchive.Location = New System.Drawing.Point(16, 23)
		Me.CheckArchive.Name = "CheckArchive"
		Me.CheckArchive.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CheckArchive.Size = New System.Drawing.Size(317, 21)
		Me.CheckArchive.TabIndex = 63
		Me.CheckArchive.Text = "Archivname für Emailablage kontrollieren"
		Me.CheckArchive.UseVisualStyleBackColor = False
		'
		'GetArchiveName
		'
		Me.GetArchiveName.BackColor = System.Drawing.SystemColors.Control
		Me.GetArchiveName.Cursor = System.Windows.Forms.Cursors.Default
		Me.GetArchiveName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GetArchiveName.Location = New System.Drawing.Point(172, 77)
		Me.GetArchiveName.Name = "GetArchiveName"
		Me.GetArchiveName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GetArchiveName.Size = New System.Drawing.Size(197, 25)
		Me.GetArchiveName.TabIndex = 67
		Me.GetArchiveName.Text = "Aktuellen Archivnamen übernehmen"
		Me.GetArchiveName.UseVisualStyleBackColor = False
		'
		'cbSavedPrefix
		'
		Me.cbSavedPrefix.BackColor = System.Drawing.SystemColors.Window
		Me.cbSavedPrefix.Cursor = System.Windows.Forms.Cursors.Default
		Me.cbSavedPrefix.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cbSavedPrefix.Location = New System.Drawing.Point(16, 147)
		Me.cbSavedPrefix.Name = "cbSavedPrefix"
		Me.cbSavedPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cbSavedPrefix.Size = New System.Drawing.Size(289, 25)
		Me.cbSavedPrefix.TabIndex = 66
		Me.cbSavedPrefix.Text = "Präfix für mittels Archivbutton abgelegte Dokumente"
		Me.cbSavedPrefix.UseVisualStyleBackColor = False
		'
		'EmailArchive
		'
		Me.EmailArchive.AcceptsReturn = True
		Me.EmailArchive.BackColor = System.Drawing.SystemColors.Window
		Me.EmailArchive.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.EmailArchive.Enabled = False
		Me.EmailArchive.ForeColor = System.Drawing.SystemColors.WindowText
		Me.EmailArchive.Location = New System.Drawing.Point(40, 51)
		Me.EmailArchive.MaxLength = 0
		Me.EmailArchive.Name = "EmailArchive"
		Me.EmailArchive.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.EmailArchive.Size = New System.Drawing.Size(329, 20)
		Me.EmailArchive.TabIndex = 64
		'
		'TabPage3
		'
		Me.TabPage3.Controls.Add(Me.AutoSendShowDialog)
		Me.TabPage3.Controls.Add(Me.ShowEditObject)
		Me.TabPage3.Controls.Add(Me.cbAutoSavePrefix)
		Me.TabPage3.Controls.Add(Me.AutoSavePrefix)
		Me.TabPage3.Controls.Add(Me.MyNameIndex)
		Me.TabPage3.Controls.Add(Me.ColorSended)
		Me.TabPage3.Controls.Add(Me.ColorReceived)
		Me.TabPage3.Controls.Add(Me.AutoSaveBtnTargetSended)
		Me.TabPage3.Controls.Add(Me.Frame3)
		Me.TabPage3.Controls.Add(Me.RegAndOwnIndex)
		Me.TabPage3.Controls.Add(Me.Frame2)
		Me.TabPage3.Controls.Add(Me.AutoSaveBtnTarget)
		Me.TabPage3.Controls.Add(Me.OwnIndex)
		Me.TabPage3.Controls.Add(Me.AutoTransfer)
		Me.TabPage3.Controls.Add(Me.NotDocLevel)
		Me.TabPage3.Controls.Add(Me.AutoSendTarget)
		Me.TabPage3.Controls.Add(Me.Picture3)
		Me.TabPage3.Controls.Add(Me.AutoSendTargetTxt)
		Me.TabPage3.Controls.Add(Me.AutoSaveBtnTargetTxtSended)
		Me.TabPage3.Controls.Add(Me.AutoSaveBtnTargetTxt)
		Me.TabPage3.Location = New System.Drawing.Point(4, 22)
		Me.TabPage3.Name = "TabPage3"
		Me.TabPage3.Size = New System.Drawing.Size(403, 380)
		Me.TabPage3.TabIndex = 2
		Me.TabPage3.Text = "TabPage3"
		Me.TabPage3.UseVisualStyleBackColor = True
		'
		'AutoSendShowDialog
		'
		Me.AutoSendShowDialog.BackColor = System.Drawing.SystemColors.Window
		Me.AutoSendShowDialog.Cursor = System.Windows.Forms.Cursors.Default
		Me.AutoSendShowDialog.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AutoSendShowDialog.Location = New System.Drawing.Point(32, 46)
		Me.AutoSendShowDialog.Name = "AutoSendShowDialog"
		Me.AutoSendShowDialog.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoSendShowDialog.Size = New System.Drawing.Size(353, 17)
		Me.AutoSendShowDialog.TabIndex = 75
		Me.AutoSendShowDialog.Text = "Optionsdialog vor Emailablage anzeigen"
		Me.AutoSendShowDialog.UseVisualStyleBackColor = False
		'
		'ShowEditObject
		'
		Me.ShowEditObject.BackColor = System.Drawing.SystemColors.Window
		Me.ShowEditObject.Cursor = System.Windows.Forms.Cursors.Default
		Me.ShowEditObject.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ShowEditObject.Location = New System.Drawing.Point(32, 66)
		Me.ShowEditObject.Name = "ShowEditObject"
		Me.ShowEditObject.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowEditObject.Size = New System.Drawing.Size(361, 17)
		Me.ShowEditObject.TabIndex = 88
		Me.ShowEditObject.Text = "Verschlagwortungs-Dialog anzeigen"
		Me.ShowEditObject.UseVisualStyleBackColor = False
		'
		'cbAutoSavePrefix
		'
		Me.cbAutoSavePrefix.BackColor = System.Drawing.SystemColors.Window
		Me.cbAutoSavePrefix.Cursor = System.Windows.Forms.Cursors.Default
		Me.cbAutoSavePrefix.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cbAutoSavePrefix.Location = New System.Drawing.Point(16, 240)
		Me.cbAutoSavePrefix.Name = "cbAutoSavePrefix"
		Me.cbAutoSavePrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cbAutoSavePrefix.Size = New System.Drawing.Size(305, 50)
		Me.cbAutoSavePrefix.TabIndex = 87
		Me.cbAutoSavePrefix.Text = "Präfix für im Archiv abgelegte Dokumente"
		Me.cbAutoSavePrefix.UseVisualStyleBackColor = False
		'
		'AutoSavePrefix
		'
		Me.AutoSavePrefix.AcceptsReturn = True
		Me.AutoSavePrefix.BackColor = System.Drawing.SystemColors.Window
		Me.AutoSavePrefix.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.AutoSavePrefix.ForeColor = System.Drawing.SystemColors.WindowText
		Me.AutoSavePrefix.Location = New System.Drawing.Point(328, 254)
		Me.AutoSavePrefix.MaxLength = 0
		Me.AutoSavePrefix.Name = "AutoSavePrefix"
		Me.AutoSavePrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoSavePrefix.Size = New System.Drawing.Size(57, 20)
		Me.AutoSavePrefix.TabIndex = 86
		Me.AutoSavePrefix.Text = "[OBSALIN]"
		'
		'MyNameIndex
		'
		Me.MyNameIndex.BackColor = System.Drawing.SystemColors.Window
		Me.MyNameIndex.Checked = True
		Me.MyNameIndex.CheckState = System.Windows.Forms.CheckState.Checked
		Me.MyNameIndex.Cursor = System.Windows.Forms.Cursors.Default
		Me.MyNameIndex.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MyNameIndex.Location = New System.Drawing.Point(12, 307)
		Me.MyNameIndex.Name = "MyNameIndex"
		Me.MyNameIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MyNameIndex.Size = New System.Drawing.Size(369, 17)
		Me.MyNameIndex.TabIndex = 80
		Me.MyNameIndex.Text = "Eigenes Namens-Register verwenden"
		Me.MyNameIndex.UseVisualStyleBackColor = False
		'
		'ColorSended
		'
		Me.ColorSended.AcceptsReturn = True
		Me.ColorSended.BackColor = System.Drawing.SystemColors.Window
		Me.ColorSended.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ColorSended.Enabled = False
		Me.ColorSended.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ColorSended.Location = New System.Drawing.Point(328, 214)
		Me.ColorSended.MaxLength = 0
		Me.ColorSended.Name = "ColorSended"
		Me.ColorSended.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorSended.Size = New System.Drawing.Size(25, 20)
		Me.ColorSended.TabIndex = 77
		Me.ColorSended.TabStop = False
		Me.ColorSended.Text = "12"
		'
		'ColorReceived
		'
		Me.ColorReceived.AcceptsReturn = True
		Me.ColorReceived.BackColor = System.Drawing.SystemColors.Window
		Me.ColorReceived.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ColorReceived.Enabled = False
		Me.ColorReceived.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ColorReceived.Location = New System.Drawing.Point(328, 166)
		Me.ColorReceived.MaxLength = 0
		Me.ColorReceived.Name = "ColorReceived"
		Me.ColorReceived.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorReceived.Size = New System.Drawing.Size(25, 20)
		Me.ColorReceived.TabIndex = 76
		Me.ColorReceived.TabStop = False
		Me.ColorReceived.Text = "11"
		'
		'AutoSaveBtnTargetSended
		'
		Me.AutoSaveBtnTargetSended.AcceptsReturn = True
		Me.AutoSaveBtnTargetSended.BackColor = System.Drawing.SystemColors.Window
		Me.AutoSaveBtnTargetSended.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.AutoSaveBtnTargetSended.Enabled = False
		Me.AutoSaveBtnTargetSended.ForeColor = System.Drawing.SystemColors.WindowText
		Me.AutoSaveBtnTargetSended.Location = New System.Drawing.Point(16, 214)
		Me.AutoSaveBtnTargetSended.MaxLength = 0
		Me.AutoSaveBtnTargetSended.Name = "AutoSaveBtnTargetSended"
		Me.AutoSaveBtnTargetSended.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoSaveBtnTargetSended.Size = New System.Drawing.Size(273, 20)
		Me.AutoSaveBtnTargetSended.TabIndex = 85
		Me.AutoSaveBtnTargetSended.TabStop = False
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(12, 296)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(369, 2)
		Me.Frame3.TabIndex = 83
		Me.Frame3.TabStop = False
		'
		'RegAndOwnIndex
		'
		Me.RegAndOwnIndex.BackColor = System.Drawing.SystemColors.Window
		Me.RegAndOwnIndex.Cursor = System.Windows.Forms.Cursors.Default
		Me.RegAndOwnIndex.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RegAndOwnIndex.Location = New System.Drawing.Point(12, 327)
		Me.RegAndOwnIndex.Name = "RegAndOwnIndex"
		Me.RegAndOwnIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RegAndOwnIndex.Size = New System.Drawing.Size(313, 17)
		Me.RegAndOwnIndex.TabIndex = 78
		Me.RegAndOwnIndex.Text = "Alphabetisches Register und Empfänger-Register"
		Me.RegAndOwnIndex.UseVisualStyleBackColor = False
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(12, 133)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(369, 2)
		Me.Frame2.TabIndex = 82
		Me.Frame2.TabStop = False
		'
		'AutoSaveBtnTarget
		'
		Me.AutoSaveBtnTarget.AcceptsReturn = True
		Me.AutoSaveBtnTarget.BackColor = System.Drawing.SystemColors.Window
		Me.AutoSaveBtnTarget.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.AutoSaveBtnTarget.Enabled = False
		Me.AutoSaveBtnTarget.ForeColor = System.Drawing.SystemColors.WindowText
		Me.AutoSaveBtnTarget.Location = New System.Drawing.Point(16, 166)
		Me.AutoSaveBtnTarget.MaxLength = 0
		Me.AutoSaveBtnTarget.Name = "AutoSaveBtnTarget"
		Me.AutoSaveBtnTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoSaveBtnTarget.Size = New System.Drawing.Size(273, 20)
		Me.AutoSaveBtnTarget.TabIndex = 72
		Me.AutoSaveBtnTarget.TabStop = False
		'
		'OwnIndex
		'
		Me.OwnIndex.BackColor = System.Drawing.SystemColors.Window
		Me.OwnIndex.Cursor = System.Windows.Forms.Cursors.Default
		Me.OwnIndex.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OwnIndex.Location = New System.Drawing.Point(12, 343)
		Me.OwnIndex.Name = "OwnIndex"
		Me.OwnIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OwnIndex.Size = New System.Drawing.Size(313, 24)
		Me.OwnIndex.TabIndex = 79
		Me.OwnIndex.Text = "Eigenes Register für jeden Empfänger"
		Me.OwnIndex.UseVisualStyleBackColor = False
		'
		'AutoTransfer
		'
		Me.AutoTransfer.BackColor = System.Drawing.SystemColors.Window
		Me.AutoTransfer.Cursor = System.Windows.Forms.Cursors.Default
		Me.AutoTransfer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AutoTransfer.Location = New System.Drawing.Point(12, 15)
		Me.AutoTransfer.Name = "AutoTransfer"
		Me.AutoTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoTransfer.Size = New System.Drawing.Size(377, 24)
		Me.AutoTransfer.TabIndex = 74
		Me.AutoTransfer.Text = "Automatische OBSALIN-Archivablage von gesendeten Mails"
		Me.AutoTransfer.UseVisualStyleBackColor = False
		'
		'NotDocLevel
		'
		Me.NotDocLevel.BackColor = System.Drawing.SystemColors.Control
		Me.NotDocLevel.Checked = True
		Me.NotDocLevel.CheckState = System.Windows.Forms.CheckState.Checked
		Me.NotDocLevel.Cursor = System.Windows.Forms.Cursors.Default
		Me.NotDocLevel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.NotDocLevel.Location = New System.Drawing.Point(300, 314)
		Me.NotDocLevel.Name = "NotDocLevel"
		Me.NotDocLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NotDocLevel.Size = New System.Drawing.Size(93, 23)
		Me.NotDocLevel.TabIndex = 73
		Me.NotDocLevel.Text = "Ablage auf höherer Archivebene ermöglichen "
		Me.NotDocLevel.UseVisualStyleBackColor = False
		Me.NotDocLevel.Visible = False
		'
		'AutoSendTarget
		'
		Me.AutoSendTarget.AcceptsReturn = True
		Me.AutoSendTarget.BackColor = System.Drawing.SystemColors.Window
		Me.AutoSendTarget.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.AutoSendTarget.Enabled = False
		Me.AutoSendTarget.ForeColor = System.Drawing.SystemColors.WindowText
		Me.AutoSendTarget.Location = New System.Drawing.Point(32, 102)
		Me.AutoSendTarget.MaxLength = 0
		Me.AutoSendTarget.Name = "AutoSendTarget"
		Me.AutoSendTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoSendTarget.Size = New System.Drawing.Size(317, 20)
		Me.AutoSendTarget.TabIndex = 71
		'
		'Picture3
		'
		Me.Picture3.BackColor = System.Drawing.SystemColors.Window
		Me.Picture3.Controls.Add(Me.ShowTree)
		Me.Picture3.Controls.Add(Me.ColorInfo1)
		Me.Picture3.Controls.Add(Me.ColorInfo)
		Me.Picture3.Controls.Add(Me.ShowTree2)
		Me.Picture3.Controls.Add(Me.ShowTree1)
		Me.Picture3.Controls.Add(Me.ColorTxt)
		Me.Picture3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Picture3.Location = New System.Drawing.Point(280, 102)
		Me.Picture3.Name = "Picture3"
		Me.Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture3.Size = New System.Drawing.Size(113, 145)
		Me.Picture3.TabIndex = 89
		Me.Picture3.TabStop = True
		'
		'ShowTree
		'
		Me.ShowTree.BackColor = System.Drawing.SystemColors.Control
		Me.ShowTree.Cursor = System.Windows.Forms.Cursors.Default
		Me.ShowTree.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ShowTree.Location = New System.Drawing.Point(80, 0)
		Me.ShowTree.Name = "ShowTree"
		Me.ShowTree.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowTree.Size = New System.Drawing.Size(25, 25)
		Me.ShowTree.TabIndex = 69
		Me.ShowTree.Text = "..."
		Me.ShowTree.UseVisualStyleBackColor = False
		'
		'ColorInfo1
		'
		Me.ColorInfo1.BackColor = System.Drawing.SystemColors.Control
		Me.ColorInfo1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ColorInfo1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ColorInfo1.Location = New System.Drawing.Point(80, 112)
		Me.ColorInfo1.Name = "ColorInfo1"
		Me.ColorInfo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorInfo1.Size = New System.Drawing.Size(25, 25)
		Me.ColorInfo1.TabIndex = 67
		Me.ColorInfo1.Text = "..."
		Me.ColorInfo1.UseVisualStyleBackColor = False
		'
		'ColorInfo
		'
		Me.ColorInfo.BackColor = System.Drawing.SystemColors.Control
		Me.ColorInfo.Cursor = System.Windows.Forms.Cursors.Default
		Me.ColorInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ColorInfo.Location = New System.Drawing.Point(80, 64)
		Me.ColorInfo.Name = "ColorInfo"
		Me.ColorInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorInfo.Size = New System.Drawing.Size(25, 25)
		Me.ColorInfo.TabIndex = 66
		Me.ColorInfo.Text = "..."
		Me.ColorInfo.UseVisualStyleBackColor = False
		'
		'ShowTree2
		'
		Me.ShowTree2.BackColor = System.Drawing.SystemColors.Control
		Me.ShowTree2.Cursor = System.Windows.Forms.Cursors.Default
		Me.ShowTree2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ShowTree2.Location = New System.Drawing.Point(16, 112)
		Me.ShowTree2.Name = "ShowTree2"
		Me.ShowTree2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowTree2.Size = New System.Drawing.Size(25, 25)
		Me.ShowTree2.TabIndex = 65
		Me.ShowTree2.Text = "..."
		Me.ShowTree2.UseVisualStyleBackColor = False
		'
		'ShowTree1
		'
		Me.ShowTree1.BackColor = System.Drawing.SystemColors.Control
		Me.ShowTree1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ShowTree1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ShowTree1.Location = New System.Drawing.Point(16, 64)
		Me.ShowTree1.Name = "ShowTree1"
		Me.ShowTree1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowTree1.Size = New System.Drawing.Size(25, 25)
		Me.ShowTree1.TabIndex = 64
		Me.ShowTree1.Text = "..."
		Me.ShowTree1.UseVisualStyleBackColor = False
		'
		'ColorTxt
		'
		Me.ColorTxt.BackColor = System.Drawing.SystemColors.Window
		Me.ColorTxt.Cursor = System.Windows.Forms.Cursors.Default
		Me.ColorTxt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ColorTxt.Location = New System.Drawing.Point(40, 48)
		Me.ColorTxt.Name = "ColorTxt"
		Me.ColorTxt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ColorTxt.Size = New System.Drawing.Size(49, 17)
		Me.ColorTxt.TabIndex = 68
		Me.ColorTxt.Text = "Farbwert"
		'
		'AutoSendTargetTxt
		'
		Me.AutoSendTargetTxt.BackColor = System.Drawing.SystemColors.Window
		Me.AutoSendTargetTxt.Cursor = System.Windows.Forms.Cursors.Default
		Me.AutoSendTargetTxt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AutoSendTargetTxt.Location = New System.Drawing.Point(32, 86)
		Me.AutoSendTargetTxt.Name = "AutoSendTargetTxt"
		Me.AutoSendTargetTxt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoSendTargetTxt.Size = New System.Drawing.Size(353, 17)
		Me.AutoSendTargetTxt.TabIndex = 90
		Me.AutoSendTargetTxt.Text = "Ablageziel (mit "";"" getennt, z.B. Outlook Email;Postausgang)"
		'
		'AutoSaveBtnTargetTxtSended
		'
		Me.AutoSaveBtnTargetTxtSended.BackColor = System.Drawing.SystemColors.Window
		Me.AutoSaveBtnTargetTxtSended.Cursor = System.Windows.Forms.Cursors.Default
		Me.AutoSaveBtnTargetTxtSended.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AutoSaveBtnTargetTxtSended.Location = New System.Drawing.Point(16, 198)
		Me.AutoSaveBtnTargetTxtSended.Name = "AutoSaveBtnTargetTxtSended"
		Me.AutoSaveBtnTargetTxtSended.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoSaveBtnTargetTxtSended.Size = New System.Drawing.Size(305, 17)
		Me.AutoSaveBtnTargetTxtSended.TabIndex = 84
		Me.AutoSaveBtnTargetTxtSended.Text = "Ablageziel für Autosave-Button (gesendete Emails) "
		'
		'AutoSaveBtnTargetTxt
		'
		Me.AutoSaveBtnTargetTxt.BackColor = System.Drawing.SystemColors.Window
		Me.AutoSaveBtnTargetTxt.Cursor = System.Windows.Forms.Cursors.Default
		Me.AutoSaveBtnTargetTxt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AutoSaveBtnTargetTxt.Location = New System.Drawing.Point(16, 150)
		Me.AutoSaveBtnTargetTxt.Name = "AutoSaveBtnTargetTxt"
		Me.AutoSaveBtnTargetTxt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AutoSaveBtnTargetTxt.Size = New System.Drawing.Size(345, 17)
		Me.AutoSaveBtnTargetTxt.TabIndex = 81
		Me.AutoSaveBtnTargetTxt.Text = "Ablageziel für Autosave-Button (empfangene Emails)"
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.ObsalinObjTypeMail)
		Me.TabPage2.Controls.Add(Me.GotoId)
		Me.TabPage2.Controls.Add(Me.IgnoreAdditionalRecipients)
		Me.TabPage2.Controls.Add(Me.ObjShortWithA)
		Me.TabPage2.Controls.Add(Me.DebugMode)
		Me.TabPage2.Controls.Add(Me.ManualTarget)
		Me.TabPage2.Controls.Add(Me.DeleteSavedDocuments)
		Me.TabPage2.Controls.Add(Me.ShowIndexForm)
		Me.TabPage2.Controls.Add(Me.OnlyMailbox)
		Me.TabPage2.Controls.Add(Me.ShowSuccessMsg)
		Me.TabPage2.Controls.Add(Me.Note)
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage2.Size = New System.Drawing.Size(403, 380)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "TabPage2"
		Me.TabPage2.UseVisualStyleBackColor = True
		'
		'ObsalinObjTypeMail
		'
		Me.ObsalinObjTypeMail.BackColor = System.Drawing.SystemColors.Window
		Me.ObsalinObjTypeMail.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObsalinObjTypeMail.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObsalinObjTypeMail.Location = New System.Drawing.Point(16, 243)
		Me.ObsalinObjTypeMail.Name = "ObsalinObjTypeMail"
		Me.ObsalinObjTypeMail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObsalinObjTypeMail.Size = New System.Drawing.Size(341, 21)
		Me.ObsalinObjTypeMail.TabIndex = 65
		Me.ObsalinObjTypeMail.Text = "Outlook Emails in OBSALIN immer als Objekttyp E-mail ablegen"
		Me.ObsalinObjTypeMail.UseVisualStyleBackColor = False
		'
		'GotoId
		'
		Me.GotoId.BackColor = System.Drawing.SystemColors.Window
		Me.GotoId.Cursor = System.Windows.Forms.Cursors.Default
		Me.GotoId.ForeColor = System.Drawing.SystemColors.ControlText
		Me.GotoId.Location = New System.Drawing.Point(16, 131)
		Me.GotoId.Name = "GotoId"
		Me.GotoId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.GotoId.Size = New System.Drawing.Size(361, 25)
		Me.GotoId.TabIndex = 64
		Me.GotoId.Text = "Bei OBSALIN Archivbutton-Ablage abgelegtes Dokument in OBSALIN aktivieren"
		Me.GotoId.UseVisualStyleBackColor = False
		'
		'IgnoreAdditionalRecipients
		'
		Me.IgnoreAdditionalRecipients.BackColor = System.Drawing.SystemColors.Window
		Me.IgnoreAdditionalRecipients.Cursor = System.Windows.Forms.Cursors.Default
		Me.IgnoreAdditionalRecipients.ForeColor = System.Drawing.SystemColors.ControlText
		Me.IgnoreAdditionalRecipients.Location = New System.Drawing.Point(16, 183)
		Me.IgnoreAdditionalRecipients.Name = "IgnoreAdditionalRecipients"
		Me.IgnoreAdditionalRecipients.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.IgnoreAdditionalRecipients.Size = New System.Drawing.Size(345, 33)
		Me.IgnoreAdditionalRecipients.TabIndex = 60
		Me.IgnoreAdditionalRecipients.Text = "Bei versendeten Emails keine Referenzen im OBSALIN Archiv für zusätzliche Empfänger e" & _
			"intragen"
		Me.IgnoreAdditionalRecipients.UseVisualStyleBackColor = False
		'
		'ObjShortWithA
		'
		Me.ObjShortWithA.BackColor = System.Drawing.SystemColors.Window
		Me.ObjShortWithA.Cursor = System.Windows.Forms.Cursors.Default
		Me.ObjShortWithA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ObjShortWithA.Location = New System.Drawing.Point(16, 219)
		Me.ObjShortWithA.Name = "ObjShortWithA"
		Me.ObjShortWithA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ObjShortWithA.Size = New System.Drawing.Size(337, 17)
		Me.ObjShortWithA.TabIndex = 61
		Me.ObjShortWithA.Text = "[A] vor OBSALIN-Kurzbeichnung, wenn Attachment vorhanden"
		Me.ObjShortWithA.UseVisualStyleBackColor = False
		'
		'DebugMode
		'
		Me.DebugMode.BackColor = System.Drawing.SystemColors.Window
		Me.DebugMode.Cursor = System.Windows.Forms.Cursors.Default
		Me.DebugMode.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DebugMode.Location = New System.Drawing.Point(16, 271)
		Me.DebugMode.Name = "DebugMode"
		Me.DebugMode.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DebugMode.Size = New System.Drawing.Size(329, 17)
		Me.DebugMode.TabIndex = 62
		Me.DebugMode.Text = "Debug Modus aktivieren"
		Me.DebugMode.UseVisualStyleBackColor = False
		'
		'ManualTarget
		'
		Me.ManualTarget.BackColor = System.Drawing.SystemColors.Window
		Me.ManualTarget.Cursor = System.Windows.Forms.Cursors.Default
		Me.ManualTarget.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ManualTarget.Location = New System.Drawing.Point(16, 19)
		Me.ManualTarget.Name = "ManualTarget"
		Me.ManualTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ManualTarget.Size = New System.Drawing.Size(369, 25)
		Me.ManualTarget.TabIndex = 55
		Me.ManualTarget.Text = "Ablageziel manuell auswählen"
		Me.ManualTarget.UseVisualStyleBackColor = False
		'
		'DeleteSavedDocuments
		'
		Me.DeleteSavedDocuments.BackColor = System.Drawing.SystemColors.Window
		Me.DeleteSavedDocuments.Cursor = System.Windows.Forms.Cursors.Default
		Me.DeleteSavedDocuments.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DeleteSavedDocuments.Location = New System.Drawing.Point(16, 47)
		Me.DeleteSavedDocuments.Name = "DeleteSavedDocuments"
		Me.DeleteSavedDocuments.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DeleteSavedDocuments.Size = New System.Drawing.Size(345, 25)
		Me.DeleteSavedDocuments.TabIndex = 56
		Me.DeleteSavedDocuments.Text = "Per OBSALIN-Archivbutton übertragene Dokumente anschliessend in Outlook löschen"
		Me.DeleteSavedDocuments.UseVisualStyleBackColor = False
		'
		'ShowIndexForm
		'
		Me.ShowIndexForm.BackColor = System.Drawing.SystemColors.Window
		Me.ShowIndexForm.Cursor = System.Windows.Forms.Cursors.Default
		Me.ShowIndexForm.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ShowIndexForm.Location = New System.Drawing.Point(16, 103)
		Me.ShowIndexForm.Name = "ShowIndexForm"
		Me.ShowIndexForm.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowIndexForm.Size = New System.Drawing.Size(361, 25)
		Me.ShowIndexForm.TabIndex = 58
		Me.ShowIndexForm.Text = "Vor der OBSALIN-Archivablage den Verschlagwortungsdialog anzeigen"
		Me.ShowIndexForm.UseVisualStyleBackColor = False
		'
		'OnlyMailbox
		'
		Me.OnlyMailbox.BackColor = System.Drawing.SystemColors.Window
		Me.OnlyMailbox.Cursor = System.Windows.Forms.Cursors.Default
		Me.OnlyMailbox.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OnlyMailbox.Location = New System.Drawing.Point(16, 75)
		Me.OnlyMailbox.Name = "OnlyMailbox"
		Me.OnlyMailbox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OnlyMailbox.Size = New System.Drawing.Size(361, 25)
		Me.OnlyMailbox.TabIndex = 57
		Me.OnlyMailbox.Text = "Per OBSALIN-Archivbutton übertagene Dokumente in die Postbox ablegen"
		Me.OnlyMailbox.UseVisualStyleBackColor = False
		'
		'ShowSuccessMsg
		'
		Me.ShowSuccessMsg.BackColor = System.Drawing.SystemColors.Window
		Me.ShowSuccessMsg.Cursor = System.Windows.Forms.Cursors.Default
		Me.ShowSuccessMsg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ShowSuccessMsg.Location = New System.Drawing.Point(16, 163)
		Me.ShowSuccessMsg.Name = "ShowSuccessMsg"
		Me.ShowSuccessMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowSuccessMsg.Size = New System.Drawing.Size(361, 17)
		Me.ShowSuccessMsg.TabIndex = 59
		Me.ShowSuccessMsg.Text = "Meldung bei erfolgreicher Ablage"
		Me.ShowSuccessMsg.UseVisualStyleBackColor = False
		'
		'Note
		'
		Me.Note.BackColor = System.Drawing.SystemColors.Window
		Me.Note.Cursor = System.Windows.Forms.Cursors.Default
		Me.Note.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Note.Location = New System.Drawing.Point(16, 303)
		Me.Note.Name = "Note"
		Me.Note.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Note.Size = New System.Drawing.Size(365, 33)
		Me.Note.TabIndex = 63
		Me.Note.Text = "Hinweis: Bei Postbox-Ablage werden keine Attachments erzeugt."
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.DlgMsgAttasAtt)
		Me.TabPage1.Controls.Add(Me.MsgFormatAttAsDocs)
		Me.TabPage1.Controls.Add(Me.MsgFormat)
		Me.TabPage1.Controls.Add(Me.OnlyAtt)
		Me.TabPage1.Controls.Add(Me.AttAsSingle)
		Me.TabPage1.Controls.Add(Me.TxtFormat)
		Me.TabPage1.Controls.Add(Me.PrinterAndFileAtt)
		Me.TabPage1.Controls.Add(Me.PrinterAndAtt)
		Me.TabPage1.Controls.Add(Me.UsePrinter)
		Me.TabPage1.Controls.Add(Me.Label1)
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(403, 380)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "TabPage1"
		Me.TabPage1.UseVisualStyleBackColor = True
		'
		'DlgMsgAttasAtt
		'
		Me.DlgMsgAttasAtt.BackColor = System.Drawing.SystemColors.Window
		Me.DlgMsgAttasAtt.Cursor = System.Windows.Forms.Cursors.Default
		Me.DlgMsgAttasAtt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DlgMsgAttasAtt.Location = New System.Drawing.Point(15, 145)
		Me.DlgMsgAttasAtt.Name = "DlgMsgAttasAtt"
		Me.DlgMsgAttasAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DlgMsgAttasAtt.Size = New System.Drawing.Size(377, 24)
		Me.DlgMsgAttasAtt.TabIndex = 45
		Me.DlgMsgAttasAtt.Text = "Im MSG-Format, Attachments als Dateianbindung"
		Me.DlgMsgAttasAtt.UseVisualStyleBackColor = False
		'
		'MsgFormatAttAsDocs
		'
		Me.MsgFormatAttAsDocs.BackColor = System.Drawing.SystemColors.Window
		Me.MsgFormatAttAsDocs.Cursor = System.Windows.Forms.Cursors.Default
		Me.MsgFormatAttAsDocs.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MsgFormatAttAsDocs.Location = New System.Drawing.Point(15, 115)
		Me.MsgFormatAttAsDocs.Name = "MsgFormatAttAsDocs"
		Me.MsgFormatAttAsDocs.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MsgFormatAttAsDocs.Size = New System.Drawing.Size(377, 24)
		Me.MsgFormatAttAsDocs.TabIndex = 44
		Me.MsgFormatAttAsDocs.Text = "Im MSG-Format, Attachments zusätzlich als Einzeldokumente"
		Me.MsgFormatAttAsDocs.UseVisualStyleBackColor = False
		'
		'MsgFormat
		'
		Me.MsgFormat.BackColor = System.Drawing.SystemColors.Window
		Me.MsgFormat.Checked = True
		Me.MsgFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.MsgFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.MsgFormat.Location = New System.Drawing.Point(15, 85)
		Me.MsgFormat.Name = "MsgFormat"
		Me.MsgFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.MsgFormat.Size = New System.Drawing.Size(377, 24)
		Me.MsgFormat.TabIndex = 43
		Me.MsgFormat.TabStop = True
		Me.MsgFormat.Text = "Im Outlook MSG-Format speichern"
		Me.MsgFormat.UseVisualStyleBackColor = False
		'
		'OnlyAtt
		'
		Me.OnlyAtt.BackColor = System.Drawing.SystemColors.Window
		Me.OnlyAtt.Cursor = System.Windows.Forms.Cursors.Default
		Me.OnlyAtt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OnlyAtt.Location = New System.Drawing.Point(15, 235)
		Me.OnlyAtt.Name = "OnlyAtt"
		Me.OnlyAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OnlyAtt.Size = New System.Drawing.Size(377, 24)
		Me.OnlyAtt.TabIndex = 48
		Me.OnlyAtt.Text = "Nur Attachments als Einzeldokumente speichern"
		Me.OnlyAtt.UseVisualStyleBackColor = False
		'
		'AttAsSingle
		'
		Me.AttAsSingle.BackColor = System.Drawing.SystemColors.Window
		Me.AttAsSingle.Cursor = System.Windows.Forms.Cursors.Default
		Me.AttAsSingle.ForeColor = System.Drawing.SystemColors.ControlText
		Me.AttAsSingle.Location = New System.Drawing.Point(15, 205)
		Me.AttAsSingle.Name = "AttAsSingle"
		Me.AttAsSingle.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.AttAsSingle.Size = New System.Drawing.Size(377, 24)
		Me.AttAsSingle.TabIndex = 47
		Me.AttAsSingle.Text = "Attachments zusätzlich als Einzeldokumente speichern"
		Me.AttAsSingle.UseVisualStyleBackColor = False
		'
		'TxtFormat
		'
		Me.TxtFormat.BackColor = System.Drawing.SystemColors.Window
		Me.TxtFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.TxtFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.TxtFormat.Location = New System.Drawing.Point(15, 175)
		Me.TxtFormat.Name = "TxtFormat"
		Me.TxtFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtFormat.Size = New System.Drawing.Size(377, 24)
		Me.TxtFormat.TabIndex = 46
		Me.TxtFormat.Text = "Als Textdatei mit Dateianbindung speichern"
		Me.TxtFormat.UseVisualStyleBackColor = False
		'
		'PrinterAndFileAtt
		'
		Me.PrinterAndFileAtt.BackColor = System.Drawing.SystemColors.Window
		Me.PrinterAndFileAtt.Cursor = System.Windows.Forms.Cursors.Default
		Me.PrinterAndFileAtt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PrinterAndFileAtt.Location = New System.Drawing.Point(15, 313)
		Me.PrinterAndFileAtt.Name = "PrinterAndFileAtt"
		Me.PrinterAndFileAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PrinterAndFileAtt.Size = New System.Drawing.Size(377, 24)
		Me.PrinterAndFileAtt.TabIndex = 51
		Me.PrinterAndFileAtt.Text = "Im Grafikformat inclusive Attachments"
		Me.PrinterAndFileAtt.UseVisualStyleBackColor = False
		Me.PrinterAndFileAtt.Visible = False
		'
		'PrinterAndAtt
		'
		Me.PrinterAndAtt.BackColor = System.Drawing.SystemColors.Window
		Me.PrinterAndAtt.Cursor = System.Windows.Forms.Cursors.Default
		Me.PrinterAndAtt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.PrinterAndAtt.Location = New System.Drawing.Point(15, 286)
		Me.PrinterAndAtt.Name = "PrinterAndAtt"
		Me.PrinterAndAtt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PrinterAndAtt.Size = New System.Drawing.Size(377, 24)
		Me.PrinterAndAtt.TabIndex = 50
		Me.PrinterAndAtt.Text = "Im Grafikformat, Attachments als Einzeldokumente speichern "
		Me.PrinterAndAtt.UseVisualStyleBackColor = False
		Me.PrinterAndAtt.Visible = False
		'
		'UsePrinter
		'
		Me.UsePrinter.BackColor = System.Drawing.SystemColors.Window
		Me.UsePrinter.Cursor = System.Windows.Forms.Cursors.Default
		Me.UsePrinter.ForeColor = System.Drawing.SystemColors.ControlText
		Me.UsePrinter.Location = New System.Drawing.Point(15, 259)
		Me.UsePrinter.Name = "UsePrinter"
		Me.UsePrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UsePrinter.Size = New System.Drawing.Size(377, 24)
		Me.UsePrinter.TabIndex = 49
		Me.UsePrinter.Text = "Im Grafikformat speichern (Tiff-Printer)"
		Me.UsePrinter.UseVisualStyleBackColor = False
		Me.UsePrinter.Visible = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Window
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(12, 17)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(377, 73)
		Me.Label1.TabIndex = 42
		Me.Label1.Text = "Eine optimierte Archivablage erfolgt, wenn in OBSALIN eine Ablagemaske ""EMail"" existi" & _
			"ert. Feld 1 der Verschlagwortung enthält nach der Ablage den Absender- und Feld " & _
			"2 den Empfänger-Namen."
		'
		'TabStrip1
		'
		Me.TabStrip1.Controls.Add(Me.TabPage1)
		Me.TabStrip1.Controls.Add(Me.TabPage2)
		Me.TabStrip1.Controls.Add(Me.TabPage3)
		Me.TabStrip1.Controls.Add(Me.TabPage4)
		Me.TabStrip1.Location = New System.Drawing.Point(12, 12)
		Me.TabStrip1.Name = "TabStrip1"
		Me.TabStrip1.SelectedIndex = 0
		Me.TabStrip1.Size = New System.Drawing.Size(411, 406)
		Me.TabStrip1.TabIndex = 56
		'
		'ConfigFrm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.OKButton
		Me.ClientSize = New System.Drawing.Size(437, 461)
		Me.Controls.Add(Me.TabStrip1)
		Me.Controls.Add(Me.OKButton)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ConfigFrm"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "OBSALIN Konfiguration"
		CType(Me.ObsalinAutoSaveMask, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ObsalinAutoSaveBmp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OffConfigBmp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OffBmp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OffSearchBmp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ConfigMask, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BmpMask, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.SearchMask, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.f, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabPage4.ResumeLayout(False)
		Me.TabPage4.PerformLayout()
		Me.TabPage3.ResumeLayout(False)
		Me.TabPage3.PerformLayout()
		Me.Picture3.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.TabStrip1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents AutoSendShowDialog As System.Windows.Forms.CheckBox
	Public WithEvents ShowEditObject As System.Windows.Forms.CheckBox
  Public WithEvents cbAutoSavePrefix As System.Windows.Forms.CheckBox
  Public WithEvents AutoSavePrefix As System.Windows.Forms.TextBox
  Public WithEvents MyNameIndex As System.Windows.Forms.CheckBox
  Public WithEvents ColorSended As System.Windows.Forms.TextBox
  Public WithEvents ColorReceived As System.Windows.Forms.TextBox
  Public WithEvents AutoSaveBtnTargetSended As System.Windows.Forms.TextBox
  Public WithEvents Frame3 As System.Windows.Forms.GroupBox
  Public WithEvents RegAndOwnIndex As System.Windows.Forms.CheckBox
  Public WithEvents Frame2 As System.Windows.Forms.GroupBox
  Public WithEvents AutoSaveBtnTarget As System.Windows.Forms.TextBox
  Public WithEvents OwnIndex As System.Windows.Forms.CheckBox
  Public WithEvents AutoTransfer As System.Windows.Forms.CheckBox
  Public WithEvents NotDocLevel As System.Windows.Forms.CheckBox
  Public WithEvents AutoSendTarget As System.Windows.Forms.TextBox
  Public WithEvents Picture3 As System.Windows.Forms.Panel
  Public WithEvents ShowTree As System.Windows.Forms.Button
  Public WithEvents ColorInfo1 As System.Windows.Forms.Button
  Public WithEvents ColorInfo As System.Windows.Forms.Button
  Public WithEvents ShowTree2 As System.Windows.Forms.Button
  Public WithEvents ShowTree1 As System.Windows.Forms.Button
  Public WithEvents ColorTxt As System.Windows.Forms.Label
  Public WithEvents AutoSendTargetTxt As System.Windows.Forms.Label
  Public WithEvents AutoSaveBtnTargetTxtSended As System.Windows.Forms.Label
  Public WithEvents AutoSaveBtnTargetTxt As System.Windows.Forms.Label
  Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents ObsalinObjTypeMail As System.Windows.Forms.CheckBox
	Public WithEvents GotoId As System.Windows.Forms.CheckBox
	Public WithEvents IgnoreAdditionalRecipients As System.Windows.Forms.CheckBox
	Public WithEvents ObjShortWithA As System.Windows.Forms.CheckBox
	Public WithEvents DebugMode As System.Windows.Forms.CheckBox
	Public WithEvents ManualTarget As System.Windows.Forms.CheckBox
	Public WithEvents DeleteSavedDocuments As System.Windows.Forms.CheckBox
	Public WithEvents ShowIndexForm As System.Windows.Forms.CheckBox
	Public WithEvents OnlyMailbox As System.Windows.Forms.CheckBox
	Public WithEvents ShowSuccessMsg As System.Windows.Forms.CheckBox
	Public WithEvents Note As System.Windows.Forms.Label
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents DlgMsgAttasAtt As System.Windows.Forms.RadioButton
	Public WithEvents MsgFormatAttAsDocs As System.Windows.Forms.RadioButton
	Public WithEvents MsgFormat As System.Windows.Forms.RadioButton
	Public WithEvents OnlyAtt As System.Windows.Forms.RadioButton
	Public WithEvents AttAsSingle As System.Windows.Forms.RadioButton
	Public WithEvents TxtFormat As System.Windows.Forms.RadioButton
	Public WithEvents PrinterAndFileAtt As System.Windows.Forms.RadioButton
	Public WithEvents PrinterAndAtt As System.Windows.Forms.RadioButton
	Public WithEvents UsePrinter As System.Windows.Forms.RadioButton
	Public WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents TabStrip1 As System.Windows.Forms.TabControl
	Public WithEvents ArchivedPrefix As System.Windows.Forms.TextBox
	Public WithEvents CheckArchive As System.Windows.Forms.CheckBox
	Public WithEvents GetArchiveName As System.Windows.Forms.Button
	Public WithEvents cbSavedPrefix As System.Windows.Forms.CheckBox
	Public WithEvents EmailArchive As System.Windows.Forms.TextBox
#End Region 
End Class
