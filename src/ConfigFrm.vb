''' <summary>
''' Lets the user edit the add-in's settings, which are kept as string values in the registry.
''' ConfigFrm_Load fills the check boxes, text boxes and option buttons from the current-user key,
''' using the machine key under WoW6432Node as a default. OKButton_Click writes the controls back,
''' always to the current-user key, and then hides the form. Several buttons get a late-bound COM
''' object, chosen through GetActiveOBSALIN, and use it to pick an archive path, the archive name or
''' a colour number; the result goes into a text box that OK later saves. The CheckStateChanged
''' handlers enable dependent controls only while the box that owns them is checked.
''' </summary>
Friend Class ConfigFrm
	Inherits System.Windows.Forms.Form

	Private mintCurFrame As Short
	
	''' <summary>
	''' Enables the five dependent controls only in the Checked state, so Indeterminate disables
	''' them just as Unchecked does. OKButton_Click tests AutoTransfer with = Checked, so in that
	''' case it also saves AutoSend as "0", which keeps the two views consistent.
	''' </summary>
	Private Sub AutoTransfer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AutoTransfer.CheckStateChanged
    If AutoTransfer.CheckState = CheckState.Checked Then
      NotDocLevel.Enabled = True
      ShowTree.Enabled = True
      AutoSendShowDialog.Enabled = True
      ShowEditObject.Enabled = True
      AutoSendTargetTxt.Enabled = True
    Else
      NotDocLevel.Enabled = False
      ShowTree.Enabled = False
      AutoSendShowDialog.Enabled = False
      ShowEditObject.Enabled = False
      AutoSendTargetTxt.Enabled = False
    End If
	End Sub
	
	Private Sub Command1_Click()
	End Sub
	
	Private Sub cbAutoSavePrefix_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbAutoSavePrefix.CheckStateChanged
		' Indeterminate disables the prefix box here, although OK would still save the flag as "1".
		If cbAutoSavePrefix.CheckState = CheckState.Checked Then
			AutoSavePrefix.Enabled = True
		Else
			AutoSavePrefix.Enabled = False
		End If
	End Sub
	
	''' <summary>
	''' Works the same way as the prefix handler above, for ArchivedPrefix. OK tests cbSavedPrefix
	''' with &lt;&gt; Unchecked, so an Indeterminate box saves SetPrefixForArchivedDocuments as "1"
	''' while the text box is disabled.
	''' </summary>
	Private Sub cbSavedPrefix_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbSavedPrefix.CheckStateChanged
		If cbSavedPrefix.CheckState = CheckState.Checked Then
			ArchivedPrefix.Enabled = True
		Else
			ArchivedPrefix.Enabled = False
		End If
	End Sub
	
	''' <summary>
	''' The GetArchiveName button is usable only while CheckArchive is Checked. OK stores the box as
	''' CheckArchive, and stores the EmailArchive text whatever the box's state is.
	''' </summary>
	Private Sub CheckArchive_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		If CheckArchive.CheckState = CheckState.Checked Then
			GetArchiveName.Enabled = True
		Else
			GetArchiveName.Enabled = False
		End If
	End Sub
	
	Private Sub ColorInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub


  Private Sub ColorInfo1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
  End Sub

  ''' <summary>
  ''' Each setting is read from the per-user key first. Only when that returns an empty string is
  ''' the machine value read. Only the HKLM path uses the WoW6432Node subkey. For on/off flags, any
  ''' value other than 1 leaves the box unchecked. Init calls it once, before ReadIni fills the
  ''' targets that the registry leaves empty; showing the form does not run it again.
  ''' </summary>
  Public Sub ConfigFrm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    ' Holds the raw OutlMode string, first from the current-user key and then, if that is empty,
    ' from the machine key. It is then matched as text against "0" to "9".
    Dim outlMode As String
    ' Any non-empty per-user value wins, even one that is switched off. For example, AutoSend "0"
    ' for the user and "1" for the machine leaves the box unchecked, because the machine branch is
    ' never reached.
    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSend") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSend") = 1 Then
        ' When the state actually changes, assigning CheckState raises
        ' AutoTransfer_CheckStateChanged, which also toggles AutoSendTargetTxt. The explicit
        ' Enabled assignments here still apply when the state is unchanged, but they do not cover
        ' AutoSendTargetTxt.
        AutoTransfer.CheckState = System.Windows.Forms.CheckState.Checked
        NotDocLevel.Enabled = True
        ShowTree.Enabled = True
        AutoSendShowDialog.Enabled = True
        ShowEditObject.Enabled = True
      Else
        AutoTransfer.CheckState = System.Windows.Forms.CheckState.Unchecked
        NotDocLevel.Enabled = False
        ShowTree.Enabled = False
        AutoSendShowDialog.Enabled = False
        ShowEditObject.Enabled = False
      End If
    Else
      ' This branch is reached only when the per-user value is empty. A machine value that is
      ' missing or is anything other than 1 leaves the box unchecked and the dependent controls
      ' disabled.
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSend") = 1 Then
        AutoTransfer.CheckState = System.Windows.Forms.CheckState.Checked
        NotDocLevel.Enabled = True
        ShowTree.Enabled = True
        AutoSendShowDialog.Enabled = True
        ShowEditObject.Enabled = True
      Else
        AutoTransfer.CheckState = System.Windows.Forms.CheckState.Unchecked
        NotDocLevel.Enabled = False
        ShowTree.Enabled = False
        AutoSendShowDialog.Enabled = False
        ShowEditObject.Enabled = False
      End If
    End If


    ' Sets only the check state. Whether NotDocLevel can be clicked was already decided by the
    ' AutoSend block above.
    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "NotDocLevel") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "NotDocLevel") = 1 Then
        NotDocLevel.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        NotDocLevel.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "NotDocLevel") = 1 Then
        NotDocLevel.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        NotDocLevel.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    AutoSendTarget.Text = ""
    ' OK always writes this text to the current-user key, even when it is empty. An empty per-user
    ' target therefore never hides the machine default: the next load falls through to the machine
    ' value.
    AutoSendTarget.Text = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendTarget")
    If AutoSendTarget.Text = "" Then
      AutoSendTarget.Text = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSendTarget")
    End If

    AutoSaveBtnTarget.Text = ""
    AutoSaveBtnTarget.Text = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSaveBtnTarget")
    If AutoSaveBtnTarget.Text = "" Then
      AutoSaveBtnTarget.Text = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSaveBtnTarget")
    End If

    AutoSaveBtnTargetSended.Text = ""
    AutoSaveBtnTargetSended.Text = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSaveBtnTargetSended")
    If AutoSaveBtnTargetSended.Text = "" Then
      AutoSaveBtnTargetSended.Text = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSaveBtnTargetSended")
    End If

    ' Colour values are shown exactly as stored. When the colour handlers wrote them, they keep
    ' the leading space from Str, for example " 5".
    ColorReceived.Text = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ColorReceived")
    If ColorReceived.Text = "" Then
      ColorReceived.Text = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "ColorReceived")
    End If

    ColorSended.Text = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ColorSended")
    If ColorSended.Text = "" Then
      ColorSended.Text = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "ColorSended")
    End If

    ' The value name matches the control name here. Further down, several boxes use a value name
    ' that differs from the control name, and OK writes those back under the same names.
    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendShowDialog") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendShowDialog") = 1 Then
        AutoSendShowDialog.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        AutoSendShowDialog.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSendShowDialog") = 1 Then
        AutoSendShowDialog.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        AutoSendShowDialog.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    ' ShowEditObject is stored as AutoSendShowEditObject, both here and in OKButton_Click.
    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendShowEditObject") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendShowEditObject") = 1 Then
        ShowEditObject.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ShowEditObject.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSendShowEditObject") = 1 Then
        ShowEditObject.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ShowEditObject.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "IgnoreAdditionalRecipients") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "IgnoreAdditionalRecipients") = 1 Then
        IgnoreAdditionalRecipients.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        IgnoreAdditionalRecipients.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "IgnoreAdditionalRecipients") = 1 Then
        IgnoreAdditionalRecipients.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        IgnoreAdditionalRecipients.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    ' OwnIndex is stored as OwnReg, both here and in OKButton_Click.
    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OwnReg") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OwnReg") = 1 Then
        OwnIndex.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        OwnIndex.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "OwnReg") = 1 Then
        OwnIndex.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        OwnIndex.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "RegAndOwnIndex") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "RegAndOwnIndex") = 1 Then
        RegAndOwnIndex.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        RegAndOwnIndex.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "RegAndOwnIndex") = 1 Then
        RegAndOwnIndex.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        RegAndOwnIndex.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    ' This flag uses the opposite rule to the others: only the string "0" unchecks it. If neither
    ' key has a value, the machine read returns "", which is not "0", so the box starts checked.
    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "MyNameIndex") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "MyNameIndex") = "0" Then
        MyNameIndex.CheckState = System.Windows.Forms.CheckState.Unchecked
      Else
        MyNameIndex.CheckState = System.Windows.Forms.CheckState.Checked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "MyNameIndex") = "0" Then
        MyNameIndex.CheckState = System.Windows.Forms.CheckState.Unchecked
      Else
        MyNameIndex.CheckState = System.Windows.Forms.CheckState.Checked
      End If
    End If

    ' ManualTarget is stored as QueryDest.
    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "QueryDest") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "QueryDest") = 1 Then
        ManualTarget.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ManualTarget.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "QueryDest") = 1 Then
        ManualTarget.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ManualTarget.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "DeleteSavedDocuments") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "DeleteSavedDocuments") = 1 Then
        DeleteSavedDocuments.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        DeleteSavedDocuments.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "DeleteSavedDocuments") = 1 Then
        DeleteSavedDocuments.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        DeleteSavedDocuments.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ShowIndexForm") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ShowIndexForm") = 1 Then
        ShowIndexForm.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ShowIndexForm.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "ShowIndexForm") = 1 Then
        ShowIndexForm.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ShowIndexForm.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ShowSuccessMsg") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ShowSuccessMsg") = 1 Then
        ShowSuccessMsg.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ShowSuccessMsg.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "ShowSuccessMsg") = 1 Then
        ShowSuccessMsg.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ShowSuccessMsg.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ObjShortWithA") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ObjShortWithA") = 1 Then
        ObjShortWithA.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ObjShortWithA.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "ObjShortWithA") = 1 Then
        ObjShortWithA.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        ObjShortWithA.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    ' Debug has no machine-wide default. An absent per-user value, or any value other than 1,
    ' leaves DebugMode unchecked, and OK writes it back only to the current-user key.
    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "Debug") = 1 Then
      DebugMode.CheckState = System.Windows.Forms.CheckState.Checked
    Else
      DebugMode.CheckState = System.Windows.Forms.CheckState.Unchecked
    End If

    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OnlyMailbox") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OnlyMailbox") = 1 Then
        OnlyMailbox.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        OnlyMailbox.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "OnlyMailbox") = 1 Then
        OnlyMailbox.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        OnlyMailbox.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "GotoId") <> "" Then
      If GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "GotoId") = 1 Then
        GotoId.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        GotoId.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    Else
      If GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "GotoId") = 1 Then
        GotoId.CheckState = System.Windows.Forms.CheckState.Checked
      Else
        GotoId.CheckState = System.Windows.Forms.CheckState.Unchecked
      End If
    End If

    ' Only the per-user value is tried here; the machine value is read only when this returns "".
    outlMode = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode")
    If outlMode <> "" Then
      ' "0" and "1" both select MsgFormat, and OK saves MsgFormat as "1". A stored "0" therefore
      ' becomes "1" after the next OK. Any text outside "0" to "9" matches no case and leaves the
      ' option buttons as they were.
      Select Case outlMode
        Case "0"
          MsgFormat.Checked = True
        Case "1"
          MsgFormat.Checked = True
        Case "2"
          TxtFormat.Checked = True
        Case "3"
          AttAsSingle.Checked = True
        Case "4"
          OnlyAtt.Checked = True
        Case "5"
          UsePrinter.Checked = True
        Case "6"
          PrinterAndAtt.Checked = True
        Case "7"
          PrinterAndFileAtt.Checked = True
        Case "8"
          MsgFormatAttAsDocs.Checked = True
        Case "9"
          DlgMsgAttasAtt.Checked = True
      End Select
    Else
      ' If the machine value is also empty, the first case that lists "" is Case "0", so MsgFormat
      ' is selected. The later "" entries in cases 1 to 4 are never reached.
      outlMode = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "OutlMode")
      Select Case outlMode
        Case "0", ""
          MsgFormat.Checked = True
        Case "1", ""
          MsgFormat.Checked = True
        Case "2", ""
          TxtFormat.Checked = True
        Case "3", ""
          AttAsSingle.Checked = True
        Case "4", ""
          OnlyAtt.Checked = True
        Case "5"
          UsePrinter.Checked = True
        Case "6"
          PrinterAndAtt.Checked = True
        Case "7"
          PrinterAndFileAtt.Checked = True
        Case "8"
          MsgFormatAttAsDocs.Checked = True
        Case "9"
          DlgMsgAttasAtt.Checked = True
      End Select
    End If

	End Sub
  ''' <summary>
  ''' Asks the active client for its archive name and puts it into EmailArchive. OK saves that text
  ''' as the EmailArchive value.
  ''' </summary>
  Private Sub GetArchiveName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GetArchiveName.Click
    Dim ObsalinApp As Object
    Dim CurObsalinApp As Integer

    ' GetActiveOBSALIN returns 0 when no OBSALIN client is available, 1 for ELOprofessional and 2 for
    ' ELOoffice. The hidden ObsalinNotActive label only supplies the message text.
    CurObsalinApp = (GetActiveOBSALIN)
    If (CurObsalinApp = 0) Then
      MsgBox(ObsalinNotActive.Text)
      Exit Sub
    End If
    ' Only codes 1 and 2 create an object. Each ProgId comes from GetObsalinProgId, and ObsalinApp
    ' is declared As Object, so GetArcName is bound at run time.
    If (CurObsalinApp = 1) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOprofessional"), "")
    End If
    If (CurObsalinApp = 2) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOoffice"), "")
    End If
    EmailArchive.Text = ObsalinApp.GetArcName()
  End Sub

  Private Sub GetActArchiveName_Click()

  End Sub

	''' <summary>
	''' When this handler runs, checking ManualTarget clears OnlyMailbox. It acts only on Checked,
	''' so unchecking one box leaves the other alone. The reverse case is handled by
	''' OnlyMailbox_CheckStateChanged.
	''' </summary>
	Private Sub ManualTarget_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		If ManualTarget.CheckState = CheckState.Checked Then
			OnlyMailbox.CheckState = CheckState.Unchecked
		End If
	End Sub

  ''' <summary>
  ''' Saves every control to the current-user key only. After one OK, each flag written here has a
  ''' non-empty per-user value, so machine defaults no longer apply to it on later loads. The result
  ''' of each SetKeyValue goes into blnDummy and is never read, so the form hides the same way
  ''' whether or not a write succeeds.
  ''' </summary>
  Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
    Dim blnDummy As Boolean
    ' AutoTransfer, IgnoreAdditionalRecipients and CheckArchive are tested with = Checked, so
    ' Indeterminate saves "0". Most other boxes below are tested with <> Unchecked, so
    ' Indeterminate saves "1".
    If (AutoTransfer.CheckState = CheckState.Checked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSend", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSend", "0", REG_SZ)
    End If
    If (IgnoreAdditionalRecipients.CheckState = CheckState.Checked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "IgnoreAdditionalRecipients", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "IgnoreAdditionalRecipients", "0", REG_SZ)
    End If
    ' Both prefix texts are saved whatever the state of their enabling check boxes.
    blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSavePrefix", AutoSavePrefix.Text, REG_SZ)
    blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ArchivedPrefix", ArchivedPrefix.Text, REG_SZ)

    blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendTarget", AutoSendTarget.Text, REG_SZ)
    blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSaveBtnTarget", AutoSaveBtnTarget.Text, REG_SZ)
    blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSaveBtnTargetSended", AutoSaveBtnTargetSended.Text, REG_SZ)

    blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ColorSended", ColorSended.Text, REG_SZ)
    blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ColorReceived", ColorReceived.Text, REG_SZ)

    blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "EmailArchive", EmailArchive.Text, REG_SZ)

    If (CheckArchive.CheckState = CheckState.Checked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "CheckArchive", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "CheckArchive", "0", REG_SZ)
    End If

    ' Unlike the other boxes, ObsalinObjTypeMail and CheckArchive are only written here and are
    ' not read back in ConfigFrm_Load.
    If (ObsalinObjTypeMail.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ObsalinObjTypeMail", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ObsalinObjTypeMail", "0", REG_SZ)
    End If
    If (AutoSendShowDialog.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendShowDialog", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendShowDialog", "0", REG_SZ)
    End If

    If (ShowEditObject.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendShowEditObject", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendShowEditObject", "0", REG_SZ)
    End If

    If (NotDocLevel.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "NotDocLevel", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "NotDocLevel", "0", REG_SZ)
    End If
    If (OwnIndex.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OwnReg", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OwnReg", "0", REG_SZ)
    End If
    If (cbAutoSavePrefix.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "SetPrefixForAutosavedDocuments", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "SetPrefixForAutosavedDocuments", "0", REG_SZ)
    End If
    If (cbSavedPrefix.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "SetPrefixForArchivedDocuments", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "SetPrefixForArchivedDocuments", "0", REG_SZ)
    End If
    If (RegAndOwnIndex.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "RegAndOwnIndex", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "RegAndOwnIndex", "0", REG_SZ)
    End If
    If (MyNameIndex.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "MyNameIndex", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "MyNameIndex", "0", REG_SZ)
    End If
    If (ManualTarget.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "QueryDest", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "QueryDest", "0", REG_SZ)
    End If
    If (DeleteSavedDocuments.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "DeleteSavedDocuments", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "DeleteSavedDocuments", "0", REG_SZ)
    End If

    ' Each checked option writes its own code, and a later write overwrites an earlier one. If no
    ' option is checked, OutlMode keeps its previous per-user value.
    If MsgFormat.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "1", REG_SZ)
    End If
    If TxtFormat.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "2", REG_SZ)
    End If
    If AttAsSingle.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "3", REG_SZ)
    End If
    If OnlyAtt.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "4", REG_SZ)
    End If
    If UsePrinter.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "5", REG_SZ)
    End If
    If PrinterAndAtt.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "6", REG_SZ)
    End If
    If PrinterAndFileAtt.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "7", REG_SZ)
    End If
    If MsgFormatAttAsDocs.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "8", REG_SZ)
    End If
    If DlgMsgAttasAtt.Checked = True Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode", "9", REG_SZ)
    End If

    If (ShowIndexForm.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ShowIndexForm", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ShowIndexForm", "0", REG_SZ)
    End If
    If (ShowSuccessMsg.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ShowSuccessMsg", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ShowSuccessMsg", "0", REG_SZ)
    End If
    If (ObjShortWithA.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ObjShortWithA", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ObjShortWithA", "0", REG_SZ)
    End If
    ' Debug is written to the same current-user value that ConfigFrm_Load reads, which has no
    ' machine fallback.
    If (DebugMode.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "Debug", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "Debug", "0", REG_SZ)
    End If
    If (GotoId.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "GotoId", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "GotoId", "0", REG_SZ)
    End If
    If (OnlyMailbox.CheckState <> CheckState.Unchecked) Then
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OnlyMailbox", "1", REG_SZ)
    Else
      blnDummy = SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OnlyMailbox", "0", REG_SZ)
    End If
    ' Hide keeps this instance alive. ConfigFrm_Load runs once, from init, so showing this
    ' instance again reuses the current control values without reading the registry again.
    Me.Hide()
  End Sub

  ''' <summary>
  ''' The counterpart of ManualTarget_CheckStateChanged: checking OnlyMailbox clears ManualTarget.
  ''' </summary>
  Private Sub OnlyMailbox_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    If OnlyMailbox.CheckState = CheckState.Checked Then
      ManualTarget.CheckState = CheckState.Unchecked
    End If
  End Sub

  Private Sub MyNameIndex_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyNameIndex.CheckStateChanged
  End Sub

  Private Sub RegAndOwnIndex_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
  End Sub

  ''' <summary>
  ''' Lets the user pick an archive location through the client's tree dialog and stores the path in
  ''' AutoSendTarget, in ";" form.
  ''' </summary>
  Private Sub ShowTree_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ShowTree.Click
    Dim ObsalinApp As Object
    Dim strDelimiter As String
    Dim bArc As Integer

    Dim CurObsalinApp As Integer

    ' Same client selection as GetArchiveName_Click. A 0 result stops before any OBSALIN call.
    CurObsalinApp = (GetActiveOBSALIN)
    If (CurObsalinApp = 0) Then
      MsgBox(ObsalinNotActive.Text)
      Exit Sub
    End If
    If (CurObsalinApp = 1) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOprofessional"), "")
    End If
    If (CurObsalinApp = 2) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOoffice"), "")
    End If

    ' The result of DoSelArcTree controls what happens next. Below 1 returns and leaves the
    ' current target text unchanged. Exactly 1 clears the target. Anything larger is passed to
    ' GetObjRef to build the path.
    bArc = ObsalinApp.DoSelArcTree(0, "OBSALIN - Outlook", 0, 0)
    If bArc < 1 Then Exit Sub
    If (bArc > 1) Then
      strDelimiter = ObsalinApp.LookupDelimiter
      ' Mid(..., 2) drops the first character of the reference. Replace then converts the OBSALIN
      ' delimiter to ";", the format shown in AutoSendTargetTxt. For example, with a delimiter of
      ' "|", "|Outlook Email|Postausgang" becomes "Outlook Email;Postausgang".
      AutoSendTarget.Text = Mid(ObsalinApp.GetObjRef(bArc, 0), 2)
      AutoSendTarget.Text = Replace(AutoSendTarget.Text, strDelimiter, ";")
    Else
      AutoSendTarget.Text = ""
    End If
  End Sub

	''' <summary>
	''' Same flow as ShowTree_Click, but the chosen path goes into AutoSaveBtnTarget, which OK saves
	''' under the same name.
	''' </summary>
	Private Sub ShowTree1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ShowTree1.Click
    Dim ObsalinApp As Object
    Dim strDelimiter As String
    Dim bArc As Integer

    Dim CurObsalinApp As Integer

    CurObsalinApp = (GetActiveOBSALIN)
    If (CurObsalinApp = 0) Then
      MsgBox(ObsalinNotActive.Text)
      Exit Sub
    End If
    If (CurObsalinApp = 1) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOprofessional"), "")
    End If
    If (CurObsalinApp = 2) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOoffice"), "")
    End If

    ' Same result ranges as in ShowTree_Click: below 1 keeps the text, 1 clears it, and larger
    ' values build the path.
    bArc = ObsalinApp.DoSelArcTree(0, "OBSALIN - Outlook", 0, 0)
    If bArc < 1 Then Exit Sub
    If (bArc > 1) Then
      strDelimiter = ObsalinApp.LookupDelimiter
      ' As in ShowTree_Click, the first character is dropped and the client's delimiter is
      ' replaced by ";".
      AutoSaveBtnTarget.Text = Mid(ObsalinApp.GetObjRef(bArc, 0), 2)
      AutoSaveBtnTarget.Text = Replace(AutoSaveBtnTarget.Text, strDelimiter, ";")
    Else
      AutoSaveBtnTarget.Text = ""
    End If
	End Sub
	
  ''' <summary>
  ''' Same flow as ShowTree_Click, but the chosen path goes into AutoSaveBtnTargetSended.
  ''' </summary>
  Private Sub ShowTree2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ShowTree2.Click
    Dim ObsalinApp As Object
    Dim strDelimiter As String
    Dim bArc As Integer

    Dim CurObsalinApp As Integer

    CurObsalinApp = (GetActiveOBSALIN)
    If (CurObsalinApp = 0) Then
      MsgBox(ObsalinNotActive.Text)
      Exit Sub
    End If
    If (CurObsalinApp = 1) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOprofessional"), "")
    End If
    If (CurObsalinApp = 2) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOoffice"), "")
    End If

    bArc = ObsalinApp.DoSelArcTree(0, "OBSALIN - Outlook", 0, 0)
    If bArc < 1 Then Exit Sub
    If (bArc > 1) Then
      strDelimiter = ObsalinApp.LookupDelimiter
      AutoSaveBtnTargetSended.Text = Mid(ObsalinApp.GetObjRef(bArc, 0), 2)
      AutoSaveBtnTargetSended.Text = Replace(AutoSaveBtnTargetSended.Text, strDelimiter, ";")
    Else
      AutoSaveBtnTargetSended.Text = ""
    End If
  End Sub
	
	Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click
	
	End Sub
	
	Private Sub cbSavedPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		
	End Sub
	
	Private Sub ArchivedPrefix_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		
	End Sub
	
	Private Sub EmailArchive_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		
	End Sub
	
	Private Sub CheckArchive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		
	End Sub
	
  ''' <summary>
  ''' Fills ColorDlg.ColorList with the active client's colour entries, lets the user pick one, and
  ''' stores its number in ColorReceived.
  ''' </summary>
  Private Sub ColorInfo_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorInfo.Click
    Dim ObsalinApp As Object
    Dim CurObsalinApp As Integer
    CurObsalinApp = (GetActiveOBSALIN)
    If (CurObsalinApp = 0) Then
      MsgBox(ObsalinNotActive.Text)
      Exit Sub
    End If

    If (CurObsalinApp = 1) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOprofessional"), "")
    End If
    If (CurObsalinApp = 2) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOoffice"), "")
    End If


    Dim cName As String
    Dim iPos As Integer
    Dim vColorInfo As Object
    Dim x As Integer

    ' Farblisten-Infos holen
    iPos = 0
    x = 1
    ' Clearing first stops the list from collecting duplicate entries when the button is clicked
    ' more than once.
    ColorDlg.ColorList.Items.Clear()
    ' x starts at 1 so that the first request is always made. The loop stops at the first negative
    ' result from ReadColorInfo.
    Do While x >= 0
     ' Each request sets bit &H8000 on the position. The first call passes 0 Or &H8000 = 32768,
     ' and after colour 3 the next call passes 4 Or &H8000 = 32772.
     iPos = iPos Or &H8000
      vColorInfo = ObsalinApp.ReadColorInfo(iPos)
      x = vColorInfo
      If (x >= 0) Then
        ' The next request starts from the ColorNo reported by the client plus 1, not from a
        ' simple counter. If the client skips numbers, the list skips them too.
        iPos = ObsalinApp.ColorNo
        cName = ObsalinApp.ColorName
        ' Item text is Str(ColorNo), three spaces, then the name. For example, colour 3 named
        ' "Rot" becomes " 3   Rot".
        ColorDlg.ColorList.Items.Add(Str(iPos) + "   " + cName)
        iPos = iPos + 1
      End If
    Loop
    ' Selecting index 0 needs at least one entry in the list. If the dialog returns OK, the saved
    ' value is read back from the item text: " 3   Rot" is trimmed to "3   Rot", Split gives "3",
    ' Val gives 3, and Str gives " 3".
    ColorDlg.ColorList.SetSelected(0, True)
    ' Only OK takes the selection; closing the list otherwise keeps the configured colour.
    If ColorDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

    ' The saved value is the ColorNo at the start of the item text. Str adds a leading space for
    ' non-negative numbers, so colour 5 is stored as " 5".
    ColorReceived.Text = Str(Val(Split(Trim(ColorDlg.ColorList.Text))(0)))
  End Sub
	
  ''' <summary>
  ''' Same flow as ColorInfo_Click_1, but the chosen number is stored in ColorSended, which OK saves
  ''' under the same name.
  ''' </summary>
  Private Sub ColorInfo1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorInfo1.Click
    Dim ObsalinApp As Object
    Dim CurObsalinApp As Integer
    CurObsalinApp = (GetActiveOBSALIN)
    If (CurObsalinApp = 0) Then
      MsgBox(ObsalinNotActive.Text)
      Exit Sub
    End If

    If (CurObsalinApp = 1) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOprofessional"), "")
    End If
    If (CurObsalinApp = 2) Then
      ObsalinApp = CreateObject(GetObsalinProgId("ELOoffice"), "")
    End If


    Dim cName As String
    Dim iPos As Integer
    Dim vColorInfo As Object
    Dim x As Integer

    ' Farblisten-Infos holen
    iPos = 0
    x = 1
    ColorDlg.ColorList.Items.Clear()
    Do While x >= 0
      ' Same &H8000 request pattern as in ColorInfo_Click_1.
      iPos = iPos Or &H8000
      vColorInfo = ObsalinApp.ReadColorInfo(iPos)
      x = vColorInfo
      If (x >= 0) Then
        iPos = ObsalinApp.ColorNo
        cName = ObsalinApp.ColorName
        ColorDlg.ColorList.Items.Add(Str(iPos) + "   " + cName)
        iPos = iPos + 1
      End If
    Loop
    ' As above, index 0 must exist. If the dialog does not return OK, the sender colour is left
    ' unchanged.
    ColorDlg.ColorList.SetSelected(0, True)
    If ColorDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

    ' The ColorNo, with the leading space from Str, as in ColorInfo_Click_1.
    ColorSended.Text = Str(Val(Split(Trim(ColorDlg.ColorList.Text))(0)))
  End Sub
End Class
