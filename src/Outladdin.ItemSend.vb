' Handles Outlook's ItemSend event and, when automatic archiving is on, hands the outgoing item to
' the archive client in myObsalin before Outlook sends it. Control passes through a chain of
' checks: the AutoSend registry flag, an active archive user, an optional archive-name match, a
' selectable view, an optional target dialog and a target lookup. A failing check returns early
' and either lets the send go ahead or sets Cancel. An item that passes gets a destination and a
' name based on its type and folder, and these go with the temp path and mask id to SaveItem. When
' bAutoSaveBtnClicked is set, the registry and dialog checks are skipped, targets come from the
' save-button settings, and the item may be deleted after saving.
Imports System.Runtime.InteropServices
Imports Outlook = Microsoft.Office.Interop.Outlook


Partial Public Class Outladdin

	'objects
	#Region "Outlook-Object Event Handlers"
	'Outlook_ItemSend
   Private Sub objOutlook_ItemSend(ByVal Item As Object, ByRef Cancel As Boolean) Handles objOutlook.ItemSend
      ' Explorer and namespace are refreshed on every send because later steps compare the
      ' selected item's folder with Sent Mail and read the current user's name.
      objExpl = objOutlook.ActiveExplorer()
      objNS = objOutlook.GetNamespace("MAPI")
		
      If (bDebugMode) Then dfile.WriteLine("In function objOutlook_ItemSend")
		
      If (bDebugMode) Then dfile.WriteLine("Item.Subject=" & Item.Subject)
		
      'Errorhandling to avoid that the attempt to access Item.Recepients stops execution of the Outlookplugin.
      'this error occured most probably on Windows98. Now the variable bDelItem is used to determine if the
      'Mail has to be deleted or not.
      bDelItem = True
		
      ' The registry check applies only to automatic sending. A non-empty AutoSend value for the
      ' current user decides the outcome, and only when it is empty is the machine-wide
      ' WoW6432Node key read. For example, a user value of "0" returns at once even if the machine
      ' value is "1".
      If (Not bAutoSaveBtnClicked) Then
         If (bDebugMode) Then dfile.WriteLine("bAutoSaveBtnClicked = False")
         If Not GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSend") = "" Then
            If Not GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSend") = "1" Then
               If (bDebugMode) Then dfile.WriteLine("Autosend not activated")
					
               Return
            End If
         Else
            If Not GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSend") = "1" Then
               If (bDebugMode) Then dfile.WriteLine("Autosend not activated")
               Return
            End If
         End If
      End If
		
      Dim ActUser As String = CStr(GetActiveUser())
		
      If (bDebugMode) Then dfile.WriteLine("Active User =" & ActUser)
		
      ' An empty user name means no archive session. OK lets the mail go out unarchived, and
      ' Cancel stops the send.
      If (ActUser = "") Then
         Dim msgboxResult As Integer
         If (bDebugMode) Then dfile.WriteLine("No active user")
         msgboxResult = MsgBox(OL_ObsalinNotActivate & vbNewLine & OL_QuestionMsg, MsgBoxStyle.OkCancel Or CType(&H40000, MsgBoxStyle), OL_TransferDlgTitle)
         If msgboxResult = Microsoft.VisualBasic.MsgBoxResult.Ok Then
            Exit Sub
         Else
            Cancel = True
            Exit Sub
         End If
      End If
		
      ' When archive checking is on and the client's archive name differs from the configured one,
      ' the user is warned and the mail is sent unarchived, because Cancel stays False.
      If ConfigFrm.CheckArchive.CheckState = System.Windows.Forms.CheckState.Checked Then
         If myObsalin.GetArcName <> ConfigFrm.EmailArchive.Text Then
            MsgBox(OL_WrongArchive)
            Exit Sub
         End If
      End If
		
      Dim ObsalinView As Integer
      ObsalinView = myObsalin.SelectView(0)
      ' A negative view from SelectView(0) is treated like a missing login and offers the same
      ' OK/Cancel choice.
      If ObsalinView < 0 Then
         Dim msgboxResult As Integer
         If (bDebugMode) Then dfile.WriteLine("No view select")
         msgboxResult = MsgBox(OL_ObsalinNotActivate & vbNewLine & OL_QuestionMsg, MsgBoxStyle.OkCancel Or CType(&H40000, MsgBoxStyle), OL_TransferDlgTitle)
         If msgboxResult = Microsoft.VisualBasic.MsgBoxResult.Ok Then
            Exit Sub
         Else
            Cancel = True
            Exit Sub
         End If
      End If
		
      Dim AutoSendRet As Integer
      AutoSendRet = 0
      ' AutoSendRet stays 0 unless a manual target is picked, and SaveItem receives it later.
      ' bManTarget is reset on each call so that an earlier manual choice does not carry over.
      bManTarget = False
		
      If ConfigFrm.AutoSendShowDialog.CheckState = System.Windows.Forms.CheckState.Checked And bAutoSaveBtnClicked = False Then
			
			
         Dim AutoSendDlg As New AutoSendDialog()
         AutoSendDlg.Text = AutoSendDlgTitle
         AutoSendDlg.AutoTarget.Text = AutoSendDlgAutoTarget
         AutoSendDlg.ManualTarget.Text = AutoSendDlgManualTarget
         AutoSendDlg.NoTransfer.Text = AutoSendDlgNoTransfer
         AutoSendDlg.CancelBtn.Text = AutoSendDlgCanceled
			
         AutoSendDlg.ShowDialog()
			
         ' If neither target is chosen and Cancel was not pressed, the mail is sent unarchived. If
         ' only Cancel was pressed, the send stops. Choosing the automatic target matches no
         ' branch and falls through to the target lookup below.
         If AutoSendDlg.bAutoTarget = False And AutoSendDlg.bManualTarget = False And AutoSendDlg.bCancelBtnPressed = False Then
            AutoSendDlg.Close()
            Cancel = False
            Exit Sub
         ElseIf AutoSendDlg.bAutoTarget = False And AutoSendDlg.bManualTarget = False And AutoSendDlg.bCancelBtnPressed = True Then
            AutoSendDlg.Close()
            Cancel = True
            Exit Sub
         ElseIf AutoSendDlg.bManualTarget = True Then
            bManTarget = True
            If (bDebugMode) Then dfile.WriteLine("Start DoSelArcTree")
            myObsalin.BringToFront()
            Dim ObjId As Integer
            Dim UseSetLinkBack = False
            ' This applies only to this product, client version 400243 or later, a tree start of
            ' "*" and views 1, 2 or 4. The tree dialog then opens at the current entry. A folder
            ' or workflow entry (type 254 or above) is replaced by its main parent, and
            ' SaveObject(1) and SaveObject(2) bracket the PrepareObjectEx call.
            If (ELOproduct = "ELOprofessional") And (myObsalin.Version >= 400243) And (sTreeViewStart = "*") Then
               ObsalinView = myObsalin.SelectView(0)
               If (ObsalinView = 1 Or ObsalinView = 2 Or ObsalinView = 4) Then
                  ObjId = myObsalin.GetEntryId(-1)
                  If (ObjId > 0) Then
                     myObsalin.SaveObject(1)
                     Dim ObjTypeEx As Short
                     ObjTypeEx = myObsalin.PrepareObjectEx(ObjId, 0, 0)
                     ObjTypeEx = myObsalin.ObjTypeEx
                     If ((ObjTypeEx >= 254)) Then 'Folder oder Workflow
                        ObjId = myObsalin.ObjMainParent
                     End If
                     myObsalin.SaveObject(2)
                     UseSetLinkBack = True
                  End If
               End If
            End If
            If UseSetLinkBack Then
               AutoSendRet = myObsalin.DoSelArcTreeEx(0, OL_MailSave, 1, 1, ObjId)
            Else
               AutoSendRet = myObsalin.DoSelArcTree(0, OL_MailSave, 1, 1)
            End If
            ' A zero return from the tree dialog means no target was picked. The handler exits
            ' without setting Cancel, so the mail is still sent.
            If AutoSendRet = 0 Then
               AutoSendDlg.Close()
               If (bDebugMode) Then dfile.WriteLine("Return from DoSelArcTree = 0")
               Exit Sub
            End If
         End If
      End If
		
      Dim TargetFound As String
        Dim targetIndex As Integer
        ' The configured target is checked only for this product at client version 400176 or
        ' later. A button save uses the sent-mail target when the selection lies in Sent Mail and
        ' the normal target otherwise.
        If (myObsalin.Version >= 400176) And (ELOproduct = "ELOprofessional") Then
            If Not bAutoSaveBtnClicked Then
                TargetFound = ConfigFrm.AutoSendTarget.Text
            Else
                If objNS.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail).Name = objExpl.Selection.Item(1).Parent.Name Then
                    TargetFound = ConfigFrm.AutoSaveBtnTargetSended.Text
                Else
                    TargetFound = ConfigFrm.AutoSaveBtnTarget.Text
                End If
            End If

            If bDebugMode Then dfile.WriteLine("Check target and rights")

            ' Semicolons become the client's lookup delimiter D and a leading D is added, so
            ' "Mail;Out" becomes D & "Mail" & D & "Out".
            TargetFound = Replace(TargetFound, ";", myObsalin.LookupDelimiter)
            TargetFound = myObsalin.LookupDelimiter & TargetFound
            If bDebugMode Then dfile.WriteLine("Check target: " & TargetFound)
            targetIndex = myObsalin.LookupIndex(TargetFound)
            ' An index below 1 means the target path is unknown. The user is told, and the mail is
            ' sent unarchived.
            If targetIndex < 1 Then
                If bDebugMode Then dfile.WriteLine("Target index not found")
                MsgBox(TargetFound & ControlChars.NewLine & ControlChars.NewLine & NoObsalinTarget, , "OBSALIN")
                Return
            End If
        End If
		
      Dim ItemType As String
      Dim myObsalinDest As String
		
      If (bDebugMode) Then dfile.WriteLine("Lookup TypeName")
      ItemType = TypeName(Item)
      If (bDebugMode) Then dfile.WriteLine("TypeName=" & ItemType)
		
      ' Only mail, meeting, post and report items are archived. Any other item type leaves the
      ' handler unsaved.
      If ItemType = "MailItem" Or _
          ItemType = "MeetingItem" Or _
          ItemType = "PostItem" Or _
          ItemType = "ReportItem" Then
			
         If (bDebugMode) Then dfile.WriteLine("TypeName ok")
			
         Err.Clear()
			
         ' Reports get a fixed destination, and the current user's name as the name.
         If ItemType = "ReportItem" Then
            myObsalinDest = "Outlook Report"
            If (bDebugMode) Then dfile.WriteLine("myObsalinDest=Outlook Report")
				
            myObsalinName = objNS.CurrentUser.Name
            If (bDebugMode) Then dfile.WriteLine("myObsalinName=" & myObsalinName)
         ElseIf Not (ItemType = "ReportItem") Then
            If (bDebugMode) Then dfile.WriteLine("TypeName not ReportItem")
            If (bAutoSaveBtnClicked) Then
               If (bDebugMode) Then dfile.WriteLine("AutoSaveBtnClicked = true")
					
               ' A saved item from Sent Mail is filed under its first recipient, with its sender
               ' as the name. An item from any other folder is treated as received mail and filed
               ' under its sender, with the receiving name. Names fall back to the current user
               ' and destinations to UnKnown.
               If objNS.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail).Name = objExpl.Selection.Item(1).Parent.Name Then
                  If (bDebugMode) Then dfile.WriteLine("GetDefaultFolder(5) = objExpl.Selection.Parent.CurrentFolder")
						
                  ' 24.04.2002
                  If ConfigFrm.ColorSended.Text <> "" Then
                     If (bDebugMode) Then dfile.WriteLine("Set color for sended mails")
                     ' Val reads the leading number of the text, so "12abc" gives 12 and
                     ' non-numeric text gives 0.
                     myObsalin.DocKind = Val(ConfigFrm.ColorSended.Text)
                  End If
						
                  If Item.Recipients.Count > 0 Then
                     myObsalinDest = Item.Recipients(1).Name

                     ' remove all "'" from name
                     myObsalinDest = Replace(myObsalinDest, "'", "")
                  Else
                     myObsalinDest = UnKnown
                  End If

                  myObsalinName = CStr(Item.SenderName)
                  If myObsalinName = "" Then
                     myObsalinName = objNS.CurrentUser.Name
                  End If
                  If (bDebugMode) Then dfile.WriteLine("myObsalinName=" & myObsalinName)
               Else
                  If (bDebugMode) Then dfile.WriteLine("GetDefaultFolder(5) <> objExpl.Selection.Parent.CurrentFolder")
						
                  ' 21.05.2002
                  If ConfigFrm.ColorReceived.Text <> "" Then
                     If (bDebugMode) Then dfile.WriteLine("Set color for received mails")
                     myObsalin.DocKind = Val(ConfigFrm.ColorReceived.Text)

                     If (bDebugMode) Then dfile.WriteLine("Color = " & ConfigFrm.ColorReceived.Text)
                  End If
						
                  If (bDebugMode) Then dfile.WriteLine("Get SenderName")
						
                  ' Resume Next keeps a failed property read from aborting the handler.
                  ' myObsalinDest is cleared first, so a failed SenderName read leaves "" and then
                  ' becomes UnKnown.
                  On Error Resume Next
						
                  myObsalinDest = ""
                  myObsalinDest = Item.SenderName

                  If myObsalinDest = "" Then
                     myObsalinDest = UnKnown
                  End If
						
                  If (bDebugMode) Then dfile.WriteLine("MyObsalinDest = " & myObsalinDest)
						
                  myObsalinName = CStr(Item.ReceivedByName)
                  If myObsalinName = "" Then
                     myObsalinName = objNS.CurrentUser.Name
                  End If
                  If (bDebugMode) Then dfile.WriteLine("myObsalinName=" & myObsalinName)
						
                  On Error GoTo 0
               End If
            Else
               Dim objRecipients As Object
               ' Outlook's guard may refuse the recipients; the mail is then sent without archiving.
               On Error Resume Next
               objRecipients = Item.Recipients
               ' If reading Recipients failed, objRecipients stays Nothing and the handler exits,
               ' so the send goes ahead unarchived.
               If objRecipients Is Nothing Then Exit Sub
               If (bDebugMode) Then dfile.WriteLine("Access to Recipients allowed")
                On Error GoTo 0
               ' Only the first recipient names the destination, and apostrophes are stripped from
               ' it as in the Sent Mail branch.
               myObsalinDest = objRecipients(1).Name
               myObsalinDest = Replace(myObsalinDest, "'", "")
               myObsalinName = objNS.CurrentUser.Name
               If (bDebugMode) Then dfile.WriteLine("myObsalinDest=" & myObsalinDest)
            End If
         End If
      Else
         If (bDebugMode) Then dfile.WriteLine("Nothing to transfer -> Exit")
         Exit Sub
      End If
		
      Dim lRet As Integer
      lRet = 0
		
		
      If (bDebugMode) Then dfile.WriteLine("GetTempPathA")
      Dim tFolder As String
      ' The buffer holds 255 NUL characters and the call is allowed 250, so the returned path is
      ' cut at the first NUL. For example, "C:\Temp\" followed by padding becomes "C:\Temp\".
      tFolder = StrDup(255, Chr(0))
      lRet = GetTempPathA(250, tFolder)
      tFolder = Microsoft.VisualBasic.Left(tFolder, InStr(tFolder, Chr(0)) - 1)
		
      If (bDebugMode) Then dfile.WriteLine("tFolder=" & tFolder)
		
      Dim maskName As String
      Dim obsalinMaskId As Integer
      ' QueryOption(3) gives the mask name. An empty name maps to mask id 0; any other name is
      ' resolved to an id by the client.
      maskName = myObsalin.QueryOption(3)
      If (maskName = "") Then
         obsalinMaskId = 0
      Else
         obsalinMaskId = CInt(myObsalin.LookupMaskName(maskName))
      End If
		
      If (bDebugMode) Then dfile.WriteLine("obsalinMaskId=" & Str(obsalinMaskId))
		
      Dim os As OSVERSIONINFO
      ' dwOSVersionInfoSize must hold the structure size before GetVersionEx fills the structure.
      os.dwOSVersionInfoSize = Len(os)

      If (bDebugMode) Then dfile.WriteLine("GetVersionEx")
      GetVersionEx(os)
      If (bDebugMode) Then dfile.WriteLine("Return from GetVersionEx")

      ' Platform ids below 2 are not NT-based. Modes 5, 6 and 7 are refused there with a message,
      ' so the item is not saved but is still sent.
      If os.dwPlatformID < 2 And (OutlMode = 5 Or OutlMode = 6 Or OutlMode = 7) Then
         MsgBox(OL_OnlyForWinNT, , "OBSALIN")
      Else
         If (bDebugMode) Then dfile.WriteLine("Call function SaveItem")
         SaveItem(OutlMode, obsalinMaskId, tFolder, Item, AutoSendRet, myObsalinName, myObsalinDest)
         If (bDebugMode) Then dfile.WriteLine("Return from SaveItem")
      End If
		
      If (bDebugMode) Then dfile.WriteLine("Goto End")

      ' Deletion follows only a button save with the delete option set. CheckState is combined
      ' numerically with the Boolean, so both Checked and Indeterminate count.
      If ConfigFrm.DeleteSavedDocuments.CheckState And bAutoSaveBtnClicked Then
         If (bDebugMode) Then dfile.WriteLine("Delete Document")
			
         If bDelItem Then
           
            If (bDebugMode) Then dfile.WriteLine("bDelItem = True")
				
            ' Mode 4 asks for confirmation with the item's subject shown; every other mode deletes
            ' without asking.
            If OutlMode = 4 Then
               If (bDebugMode) Then dfile.WriteLine("Only attachment, ask for deleting")
               If MsgBox(Item.Subject & vbNewLine & vbNewLine & OL_AskToDelete, MsgBoxStyle.YesNo Or CType(&H40000, MsgBoxStyle), OL_ObsalinArchiveTransfer) = MsgBoxResult.Yes Then
                  Item.Delete()
               End If
            Else
               If (bDebugMode) Then dfile.WriteLine("Delete item")
               Item.Delete()
            End If
         End If
      End If
		
      If (bDebugMode) Then dfile.WriteLine("End function objOutlook_ItemSend")
   End Sub
	#End Region 'Outlook-Object Event Handlers
End Class
