' Files one Outlook item into the archive through the shared myObsalin object, producing a main
' document, separate attachment documents, or both. SaveItem picks a save format from OutlMode,
' writes the item to a file in TempFolder, and fills the object's short name, memo, date and index
' fields from the item. It then hands the file to the postbox with AddPostboxFile. The destination
' comes from a script-set ActionKey, from a ParentId kept from an earlier call, or from an index
' that is looked up or created with CreateDestParent, and the document is moved there. Further
' recipients can get references to the same entry, and attachments are either inserted into the
' main document or filed as linked documents of their own. The ByRef parameters and the shared
' bDelItem flag carry the outcome back to the caller.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop.Outlook

Partial Public Class Outladdin


    ''' <summary>
    ''' Files one Outlook item. Modes 1-3, 8 and 9 archive the item itself. Modes 2, 7 and 9 add its
    ''' attachments to that document. Modes 3, 4, 6 and 8 file each attachment as its own document.
    ''' TempFolder, ParentId, ObsalinName and myObsalinDest are ByRef, so changes to them reach the
    ''' caller.
    ''' </summary>
    Public Function SaveItem(ByRef OutlMode, ByRef OutlMask, ByRef TempFolder, ByRef OutlItem, ByRef ParentId, ByRef ObsalinName, ByRef myObsalinDest)

        ' Each trace line is written only when bDebugMode is set, and every one of them calls
        ' WriteLine on dfile, so dfile has to be open whenever debug mode is on.
        If bDebugMode Then dfile.WriteLine("In function SaveItem")
        If bDebugMode Then dfile.WriteLine("OutlMode = " & Str(OutlMode))
        If bDebugMode Then dfile.WriteLine("OutlItem = " & OutlItem.Subject)

        ' Attachments, recipients and the item are handled as Object, so calls such as attach.Type
        ' or myReci(n).Name are resolved late, at run time.
        Dim attach As Object
        Dim objAttachs As Object
        Dim myAttaIndex As Integer
        Dim myType As Integer
        Dim myDocId As Integer
        Dim myDocName As String
        Dim myIndexId As Integer
        Dim myExt As String
        Dim myTempFileName As String
        Dim myObsalinId As Integer
        Dim MyDeskTempFile As String
        Dim myReply As Integer
        Dim myReci As Object
        Dim myRecil As Integer
        Dim myRecip As String
        Dim myObjXDate As String
        Dim myTyName As String
        Dim myField As PropertyAccessor
        Dim IndexId As Integer
        Dim bodyfmt As Integer
        Dim MyGuid As String
        Dim myValue As String
        Dim myPropName As String
        Dim MyDestArchive1 As String
        Dim myFileName As String
        Dim myTime As Object
        Dim myItem As Object
        Dim myId As Integer
        Dim myAttachId As Integer
        Dim myStatus As Integer

        ' Modes 5, 6 and 7 match no case, so myType stays 0 (olTXT) and myExt stays empty.
        Select Case OutlMode
            ' Both MSG variants use the .msg extension. sUseUniCodeMsgFormat only chooses between
            ' the Unicode save type and the older MSG save type.
            Case 1, 8, 9
                If sUseUniCodeMsgFormat = "1" Then
                    myType = OlSaveAsType.olMSGUnicode
                Else
                    myType = OlSaveAsType.olMSG
                End If
                myExt = "msg"
            ' Modes 2, 3 and 4 start as plain text. The HTML setting below can still change the
            ' type and extension.
            Case 2
                myType = OlSaveAsType.olTXT
                myExt = "txt"
            Case 3
                myType = OlSaveAsType.olTXT
                myExt = "txt"
            Case 4
                myType = OlSaveAsType.olTXT
                myExt = "txt"
        End Select

        ' Appending the separator lets every later path be built by simple concatenation. For
        ' example, a TempFolder of C:\Temp becomes C:\Temp\ and the copy becomes
        ' C:\Temp\OutlookItem.msg. Because TempFolder is ByRef, the caller keeps the changed
        ' value.
        If Right(TempFolder, 1) <> "\" Then TempFolder = TempFolder + "\"

        ' Only a text save type is switched, so the MSG modes 1, 8 and 9 are never affected. Modes
        ' 5, 6 and 7 are affected too, because their myType is still 0, which equals olTXT.
        If sUseHtmlInsteadOfTxt = "1" Then
            If bDebugMode Then dfile.WriteLine("UseHtmlInsteadOfTxt")
            If myType = OlSaveAsType.olTXT Then
                ' When the Outlook version starts with "12.", the body is saved as MHT. Any other
                ' version saves it as HTML.
                If StrComp("12.", Left(OutlookApplication_definst.Version, 3)) = 0 Then
                    If bDebugMode Then dfile.WriteLine("Set to MHT")
                    myExt = "mht"
                    myType = OlSaveAsType.olMHTML
                Else
                    If bDebugMode Then dfile.WriteLine("Set to HTML")
                    myExt = "html"
                    myType = OlSaveAsType.olHTML
                End If
            End If
        End If

        If bDebugMode Then dfile.WriteLine("Get Attachments.Count")
        ' When the item has attachments and the mode is between 2 and 9, a full MSG copy is
        ' written first and its path is stored in the OfficeFileName cookie. This happens whatever
        ' format was chosen above.
        If OutlItem.Attachments.Count > 0 Then
            If bDebugMode Then dfile.WriteLine("Attachment.Count=" & Str(OutlItem.Attachments.Count))
            If OutlMode >= 2 And OutlMode <= 9 Then
                If bDebugMode Then dfile.WriteLine("TempFileName to get attachments=" + TempFolder & "OutlookItem.msg")
                myTempFileName = TempFolder & "OutlookItem.msg"
                ' Dir with the ReadOnly and Hidden flags also finds files that carry those
                ' attributes. Resetting the attributes first lets Kill remove the old copy. A
                ' failed delete is only reported.
                If Dir(myTempFileName, FileAttribute.ReadOnly Or FileAttribute.Hidden) <> "" Then
                    On Error Resume Next
                    SetAttr(myTempFileName, FileAttribute.Normal)
                    Kill(myTempFileName)
                    If Err.Number Then
                        MsgBox(sErrDelete & ": " & myTempFileName)
                    End If
                    Err.Clear()
                    On Error GoTo 0
                End If
                ' Post items and S/MIME notes are exempt from the recipient limit. Any other item
                ' with more than MaxRecipientsCount recipients shows a message and ends the
                ' function before anything is posted.
                If TypeName(OutlItem) <> "PostItem" Then
                    If UCase(OutlItem.MessageClass) <> "IPM.NOTE.SMIME" Then
                        If OutlItem.Recipients.Count > MaxRecipientsCount Then
                            MsgBox(OutlItem.Subject & vbCrLf & vbCrLf & sTooMuchRecipients & " " & sMaxRecipientsCount & ".", MsgBoxStyle.OkOnly, "OBSALIN")
                            Exit Function
                        End If
                    End If
                End If
                If sUseUniCodeMsgFormat = "1" Then
                    OutlItem.SaveAs(myTempFileName, OlSaveAsType.olMSGUnicode)
                Else
                    OutlItem.SaveAs(myTempFileName, OlSaveAsType.olMSG)
                End If
                ' The cookie hands the MSG copy's path to the archive side. Later steps here do
                ' not read it again.
                myObsalin.SetCookie("OfficeFileName", myTempFileName)
            End If
        End If

        If bDebugMode Then dfile.WriteLine("OutlMode= " & Str(OutlMode))

        ' This is the path the main document is saved to and posted from. For example, mode 2 with
        ' sUseHtmlInsteadOfTxt set and an Outlook version not starting with "12." gives
        ' OutlookItem.html. In modes 8 and 9 the path equals the attachment copy written above,
        ' which is why that file is deleted again before saving.
        myTempFileName = TempFolder & "OutlookItem." & myExt
        If bDebugMode Then dfile.WriteLine("TempFileName = " & myTempFileName)
        If bDebugMode Then dfile.WriteLine("SelectView")
        myId = myObsalin.SelectView(0)
        If bDebugMode Then dfile.WriteLine("PrepareObjectEx 0, 254, OutlMask")
        If bDebugMode Then dfile.WriteLine("OutlMask= " & Str(OutlMask))
        ' The fields set from here on (short name, memo, date, index fields, type) go onto the
        ' object this call prepares, so it must run before them.
        myObsalin.PrepareObjectEx(0, 254, OutlMask)
        ' An empty subject gets a fixed placeholder, so the short name is never empty.
        If OutlItem.Subject = "" Then
            If bDebugMode Then dfile.WriteLine("ObjShort = <no subject>")
            myObsalin.ObjShort = "<no subject>"
        Else
            If bDebugMode Then dfile.WriteLine("ObjShort = " & OutlItem.Subject.ToString)
            myObsalin.ObjShort = OutlItem.Subject
        End If

        ' CheckState is used as a number here. Checked (1) And True (-1) gives 1, and
        ' Indeterminate (2) And True gives 2, so either state adds the [A] marker when the item
        ' has at least one attachment.
        If ConfigFrm.ObjShortWithA.CheckState And OutlItem.Attachments.Count >= 1 Then
            myObsalin.ObjShort = "[A] " & myObsalin.ObjShort.ToString
        End If

        ' myDocName keeps the main short name, including any [A] marker. It is used for the info
        ' messages and as the start of each attachment's short name later.
        myDocName = myObsalin.ObjShort

        ' Only modes below 4 and modes 8 and 9 save a main document. Mode 4 files attachments
        ' only, and modes 5, 6 and 7 do neither here.
        If OutlMode < 4 Or OutlMode = 8 Or OutlMode = 9 Then

            ' Kill temporary file
            If bDebugMode Then dfile.WriteLine("Try to kill: " + myTempFileName)
            ' A copy left from an earlier run is removed the same way as the attachment copy
            ' above. SaveAs then writes into a clean path.
            If Dir(myTempFileName, FileAttribute.ReadOnly Or FileAttribute.Hidden) <> "" Then
                On Error Resume Next
                SetAttr(myTempFileName, FileAttribute.Normal)
                Kill(myTempFileName)
                If Err.Number Then
                    MsgBox(sErrDelete & ": " & myTempFileName)
                End If
                Err.Clear()
                On Error GoTo 0
            End If

            ' Save the current item to a temporary file

            If myType = OlSaveAsType.olMSG Or myType = OlSaveAsType.olMSGUnicode Then
                If TypeName(OutlItem) <> "PostItem" Then
                    If TypeName(OutlItem) <> "ReportItem" Then
                        If UCase(OutlItem.MessageClass) <> "IPM.NOTE.SMIME" Then
                            If OutlItem.Recipients.Count > MaxRecipientsCount Then
                                MsgBox(OutlItem.Subject & vbCrLf & vbCrLf & sTooMuchRecipients & " " & sMaxRecipientsCount & ".", MsgBoxStyle.OkOnly, "OBSALIN")
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If

            ' Saving as HTML needs an HTML body. An item in another format is switched to format 2
            ' (olFormatHTML), saved, and then switched back so its own format is kept.
            If myType = OlSaveAsType.olHTML Then
                bodyfmt = OutlItem.BodyFormat
                If bodyfmt <> 2 Then
                    OutlItem.BodyFormat = 2
                    OutlItem.SaveAs(myTempFileName, myType)
                    OutlItem.BodyFormat = bodyfmt
                Else
                    OutlItem.SaveAs(myTempFileName, myType)
                End If
            Else
                OutlItem.SaveAs(myTempFileName, myType)
            End If

        End If

        If bDebugMode Then dfile.WriteLine("ObjMemo=OutlItem.Body")
        myItem = OutlItem
        ' Errors while reading the body are caught instead of raised. When iMaxBodyCharacters is 0
        ' or less, no memo is set at all.
        On Error Resume Next
        Err.Clear()
        If iMaxBodyCharacters > 0 Then
            ' The memo is the text from CollectAttachments followed by at most iMaxBodyCharacters
            ' of the body. For example, a limit of 500 on a 2,000-character body keeps the first
            ' 500 characters.
            myObsalin.ObjMemo = CollectAttachments(myItem) & Left(OutlItem.Body, iMaxBodyCharacters)
        End If
        ' If that read failed, the body is read again with format 1 (olFormatPlain), and the
        ' original format is restored afterwards. The debug text ties such failures to signed or
        ' encrypted mail.
        If Err.Number Then
            If bDebugMode Then dfile.WriteLine("Error mail body object, maybe signated or crypted.")
            If iMaxBodyCharacters > 0 Then
                bodyfmt = OutlItem.BodyFormat
                OutlItem.BodyFormat = 1
                myObsalin.ObjMemo = CollectAttachments(myItem) & Left(OutlItem.Body, iMaxBodyCharacters)
                OutlItem.BodyFormat = bodyfmt
            End If
        End If
        On Error GoTo 0

        ' Report items use their creation time. All other items use their received time.
        If TypeName(OutlItem) = "ReportItem" Then
            If bDebugMode Then dfile.WriteLine("ReportItem -> CreationTime")
            myTime = OutlItem.CreationTime
        Else
            If bDebugMode Then dfile.WriteLine("ReportItem -> ReceivedTime")
            myTime = OutlItem.ReceivedTime
        End If
        ' A date with a year above 2100 is replaced by the creation time before it becomes
        ' ObjXDate.
        If Year(myTime) > 2100 Then
            myTime = OutlItem.CreationTime
        End If
        ' Errors stay suppressed from here until the next On Error statement, so failures in the
        ' index code below are passed over without a message.
        On Error Resume Next
        ' DateValue keeps only the date part. Assigning it to a String formats it with the current
        ' culture's short date pattern.
        myObjXDate = DateValue(myTime)
        If bDebugMode Then dfile.WriteLine("ObjXDate=OutlItem.CreationTime " & myObjXDate)
        myObsalin.ObjXDate = myObjXDate

        myTyName = TypeName(OutlItem)
        If bDebugMode Then dfile.WriteLine("myTyName=" & myTyName)
        ' Sender, recipient and entry-id fields are filled only for mail, meeting and post items.
        ' Other item types get only the short name, memo and date.
        If myTyName = "MailItem" Or myTyName = "MeetingItem" Or myTyName = "PostItem" Then
            If bDebugMode Then dfile.WriteLine("Type ok")

            ' When the version test passes, QueryOption(4) supplies the sender field number,
            ' counting from 1, with 0 meaning unset. For example, 3 selects field 2, and 0 falls
            ' back to field 0.
            If (myObsalin.Version >= 300350 And ELOproduct = "ELOprofessional") Or (ELOproduct = "ELOoffice" And myObsalin.Version > 500240) Then
                If myObsalin.QueryOption(4) > 0 Then
                    myIndexId = myObsalin.QueryOption(4) - 1
                Else
                    myIndexId = 0
                End If
            Else
                myIndexId = 0
            End If

            ' When there is no sender name, the sender field gets ObsalinName instead. The SMTP
            ' sender field is written only when MaskFieldSmtpSender holds a field number, which
            ' Val converts; for example, "5" writes field 5.
            If OutlItem.SenderName = "" Then
                If bDebugMode Then dfile.WriteLine("SetObjAttrib 1=ObsalinName=" + ObsalinName)
                myObsalin.SetObjAttrib(myIndexId, ObsalinName)
            Else
                If bDebugMode Then dfile.WriteLine("SetObjAttrib 1=Sendername=" + OutlItem.SenderName.ToString)
                myObsalin.SetObjAttrib(myIndexId, OutlItem.SenderName.ToString)

                If MaskFieldSmtpSender <> "" Then
                    myObsalin.SetObjAttrib(Val(MaskFieldSmtpSender), GetSmtpAddressForSender(OutlItem))
                End If
            End If

            ' Post items are not queried for recipients. The current user's name stands in for
            ' them, and myReci stays Nothing, which later skips the additional-recipient
            ' references.
            If TypeName(OutlItem) = "PostItem" Then
                If bDebugMode Then dfile.WriteLine("TypeName = PostItem -> Recipient = " & objNS.CurrentUser.Name.ToString)
                myRecip = objNS.CurrentUser.Name
            Else
                myReci = OutlItem.Recipients
                myRecip = ""
                ReciListSmtp = ""
                If bDebugMode Then dfile.WriteLine("MyReci.Count=" & Str(myReci.Count))
                ' Display names are joined with "; ". For example, recipients A and B give "A; B".
                ' Apostrophes are then removed from the whole list.
                For myRecil = 1 To myReci.Count
                    If myRecil > 1 Then myRecip = myRecip & "; "
                    myRecip = myRecip & myReci(myRecil).Name
                Next myRecil
                myRecip = Replace(myRecip, "'", "")

                ' ReciListSmtp is shared state, cleared above so it never holds another item's
                ' addresses. The SMTP list is cut to iMaskFieldLength, like the display list.
                If MaskFieldSmtpRecipient <> "" Then
                    ReciListSmtp = GetSmtpAddressForRecipients(OutlItem)
                    myObsalin.SetObjAttrib(Val(MaskFieldSmtpRecipient), Left(ReciListSmtp, iMaskFieldLength))
                End If

            End If

            ' The same version test applies here. QueryOption(5) and QueryOption(6) give the
            ' recipient and entry-id field numbers, counting from 1, with defaults 1 and 3 when
            ' unset.
            If (myObsalin.Version >= 300350 And ELOproduct = "ELOprofessional") Or (ELOproduct = "ELOoffice" And myObsalin.Version > 500240) Then

                If bDebugMode Then dfile.WriteLine("Get index field for sender")
                If myObsalin.QueryOption(5) > 0 Then
                    myIndexId = myObsalin.QueryOption(5) - 1
                Else
                    If bDebugMode Then dfile.WriteLine("Index field = 1")
                    myIndexId = 1
                End If

                If bDebugMode Then dfile.WriteLine("Get index field for recipients")

                ' The recipient list is cut to iMaskFieldLength characters. For example, a limit
                ' of 10 turns "Alpha; Beta" into "Alpha; Bet".
                myObsalin.SetObjAttrib(myIndexId, Left(myRecip, iMaskFieldLength))

                If myObsalin.QueryOption(6) > 0 Then
                    myIndexId = myObsalin.QueryOption(6) - 1
                Else
                    If bDebugMode Then dfile.WriteLine("Index field = 3")
                    myIndexId = 3
                End If

                ' The item's Outlook EntryId is stored in an index field, so the archived entry
                ' carries the identifier of its source item.
                myObsalin.SetObjAttrib(myIndexId, OutlItem.EntryId.ToString)

            Else
                ' If the version test fails, recipients always go to field 1 and no entry id is
                ' written.
                myObsalin.SetObjAttrib(1, Left(myRecip, iMaskFieldLength).ToString)
            End If

        End If

        ' This uses the same mode test as the save above, so only a main document that was
        ' actually saved is posted.
        If OutlMode < 4 Or OutlMode = 8 Or OutlMode = 9 Then

            ' With ObsalinObjTypeMail checked, the document type comes from a fixed .msg name,
            ' whatever extension the saved file has.
            If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 400034) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 600000) Then
                If ConfigFrm.ObsalinObjTypeMail.CheckState = CheckState.Checked Then
                    myObsalin.ObjTypeEx = myObsalin.LookupDocType("x.msg", 254)
                Else
                    ' Otherwise the type follows the saved file's extension, for example
                    ' OutlookItem.html or OutlookItem.msg.
                    myObsalin.ObjTypeEx = myObsalin.LookupDocType(myTempFileName, 254)
                End If
            End If

            ' For the auto-save button, the document kind comes from the sent or received colour
            ' setting. The choice depends on whether the first selected item's folder has the same
            ' name as the Sent Items folder; folders are compared by name only. Without the
            ' button, the edit dialog can be shown instead.
            If bAutoSaveBtnClicked Then
                If objNS.GetDefaultFolder(OlDefaultFolders.olFolderSentMail).Name = objExpl.Selection(1).Parent.Name Then
                    If ConfigFrm.ColorSended.Text <> "" Then
                        myObsalin.DocKind = Val(ConfigFrm.ColorSended.Text)
                    End If
                Else
                    If ConfigFrm.ColorReceived.Text <> "" Then
                        myObsalin.DocKind = Val(ConfigFrm.ColorReceived.Text)
                    End If
                End If
            Else
                If ConfigFrm.ShowEditObject.CheckState = CheckState.Checked Then
                    myObsalin.DoEditObject()
                End If
            End If

            ' Only a result of 1 counts as posted. Any other result clears bDelItem, and a
            ' negative one also skips all the archiving steps below.
            myStatus = myObsalin.AddPostboxFile(myTempFileName)
            If myStatus <> 1 Then
                bDelItem = False
                MsgBox(OL_ErrorMoveToMailbox & ": " & myTempFileName & ", " & MyDeskTempFile, MsgBoxStyle.OkOnly, "OBSALIN")
            End If
        Else
            If bDebugMode Then dfile.WriteLine("No main document")
            ' With no main document, the status is set to 1 so the checks below pass.
            myStatus = 1
        End If

        ' A negative status jumps straight to the end, past the destination and attachment steps.
        If myStatus < 0 Then
            MsgBox(OL_ErrorMoveToMailbox)
            bDelItem = False
            GoTo EndSaveItem
        End If

        ' Mode 4 skips destination handling for the main document. Its attachments get their
        ' destination one by one later.
        If OutlMode <> 4 Then
            ' For auto-save, the MailAutoSaveDest script may fill the cookie. The cookie text,
            ' LookupDelimiter and myObsalinName together form the lookup key. An empty cookie
            ' leaves ActionKey at 0.
            If bAutoSaveBtnClicked Then
                myObsalin.SetCookie("MailAutoSaveDest", "")
                If bDebugMode Then dfile.WriteLine("RunObsalinSript MailAutoSaveDest")
                myObsalin.RunObsalinScript("MailAutoSaveDest")
                If myObsalin.GetCookie("MailAutoSaveDest") = "" Then
                    If bDebugMode Then dfile.WriteLine("Cookie not changed")
                    myObsalin.ActionKey = 0
                Else
                    myObsalin.ActionKey = myObsalin.LookupIndex(myObsalin.GetCookie("MailAutoSaveDest") & myObsalin.LookupDelimiter & myObsalinName)
                End If
            Else
                ' Mode 1 or 2 tells OBSALIN_MAILDEST that this is the main document, with or
                ' without a manual target. Modes 3 and 4 are used for the additional recipients.
                ' ActionKey is reset so a value above 0 afterwards can only come from the script.
                If bManTarget Then
                    myObsalin.SetCookie("Mode", "1")
                Else
                    myObsalin.SetCookie("Mode", "2")
                End If
                myObsalin.ActionKey = 0
                If bDebugMode Then dfile.WriteLine("Run OBSALIN Script OBSALIN_MAILDEST")
                myObsalin.RunObsalinScript("OBSALIN_MAILDEST")
            End If

            ' A positive ActionKey is an entry id chosen by the script or the lookup. The document
            ' is moved there with a "#" prefix; for example, 120 gives "#120". The same id becomes
            ' ParentId for later calls and for the attachments.
            If myObsalin.ActionKey > 0 Then
                If bDebugMode Then dfile.WriteLine("ActionKey changed, move to archive, id=" & Str(myObsalin.ActionKey))
                myStatus = myObsalin.MoveToArchive("#" & myObsalin.ActionKey)
                If myStatus = 1 Then
                    ShowInfoMsg("OBSALIN", myDocName, "")
                    myObsalin.RunObsalinScript("OBSALIN_VBA_ARCHIVED")
                Else
                    bDelItem = False
                End If
                ParentId = myObsalin.ActionKey
            Else
                If myObsalin.ActionKey <= 0 Then
                    ' ParentId 0 means no folder has been chosen yet in this run, so the
                    ' destination is looked up or created here. A non-zero ParentId reuses the
                    ' folder from an earlier call and clears ObsalinName, which keeps the
                    ' additional-recipient block below from running for this item.
                    If ParentId = 0 Then
                        If bDebugMode Then dfile.WriteLine("ActionKey = 0, Save OBSALIN object")
                        ' SaveObject(1) here is paired with SaveObject(2) once the destination id
                        ' is known, so the lookups and any CreateDestParent call run between the
                        ' two. The recipient loop below uses the same pair.
                        myObsalin.SaveObject(1)
                        MyDestArchive1 = myObsalinDest
                        If bAutoSaveBtnClicked = False Then
                            If bDebugMode Then dfile.WriteLine("Lookup Index=OUTLELO=" & MyDestArchive1 & "!!" & myObsalinName)
                            ' The lookup key depends on the path taken. A manual run searches
                            ' OUTLELO=<dest>!!<myObsalinName>, and the auto-save button searches
                            ' ELOOUTL9=<dest>!!<current user>. For example, dest Sales and name
                            ' Mail give OUTLELO=Sales!!Mail.
                            IndexId = myObsalin.LookupIndex("OUTLELO=" & MyDestArchive1 & "!!" & myObsalinName)
                        Else
                            If bDebugMode Then dfile.WriteLine("Lookup Index=ELOOUTL9=" & MyDestArchive1 & "!!" & objNS.CurrentUser.Name)
                            IndexId = myObsalin.LookupIndex("ELOOUTL9=" & MyDestArchive1 & "!!" & objNS.CurrentUser.Name)
                        End If

                        ' If the lookup finds nothing (an id below 1), CreateDestParent creates
                        ' the destination. If that also gives an id below 1, the user is told and
                        ' the function ends with the document posted but not moved, and ParentId
                        ' unchanged.
                        If IndexId < 1 Then
                            If bDebugMode Then dfile.WriteLine("Index not found -> call function CreateDestParent")
                            IndexId = CreateDestParent(myObsalin, MyDestArchive1, myObsalinName)
                        End If

                        If IndexId < 1 Then
                            myReply = MsgBox(OL_ErrorCreateIndex, MsgBoxStyle.OkOnly, "OBSALIN")
                            Exit Function
                        End If

                        If bDebugMode Then dfile.WriteLine("ReLoad OBSALIN Object")
                        myObsalin.SaveObject(2)
                        If bDebugMode Then dfile.WriteLine("MoveToArchive, Id=" & Str(IndexId))
                        ' MoveToArchive returns 1 on success. Only then do the archived script,
                        ' the subject prefix and the info message run; any other value clears
                        ' bDelItem.
                        myStatus = myObsalin.MoveToArchive("#" & IndexId)
                        If myStatus = 1 Then
                            If bDebugMode Then dfile.WriteLine("Transfer ok, try to run script OBSALIN_VBA_ARCHIVED")
                            myObsalin.RunObsalinScript("OBSALIN_VBA_ARCHIVED")
                            If bAutoSaveBtnClicked Then
                                If bDebugMode Then dfile.WriteLine("Transfer ok, try to run script OBSALIN_VBA_ARCHIVED")

                                ' The prefix marks the Outlook item. A subject that already starts
                                ' with it (InStr returns 1) ends the function here, before the
                                ' info message, the ParentId update and the attachment steps.
                                ' Otherwise the prefix and a space are put in front and the item
                                ' is saved; for example, prefix ARCH on subject Offer gives "ARCH
                                ' Offer".
                                If ConfigFrm.cbAutoSavePrefix.CheckState Then
                                    If bDebugMode Then dfile.WriteLine("Check Prefix")
                                    If ConfigFrm.AutoSavePrefix.Text <> "" Then
                                        If bDebugMode Then dfile.WriteLine("Prefix text exists")
                                        If InStr(OutlItem.Subject, ConfigFrm.AutoSavePrefix.Text) = 1 Then
                                            If bDebugMode Then dfile.WriteLine("Prefix is the same -> exit function")
                                            Exit Function
                                        Else
                                            OutlItem.Subject = ConfigFrm.AutoSavePrefix.Text & " " & OutlItem.Subject
                                            OutlItem.Save()

                                            ' When WriteFieldObsalinArchived is "1", a named
                                            ' string property is written to the item through
                                            ' PropertyAccessor. Its value has the form
                                            ' 0~<time>~<guid>, built from GetTimeStr and the guid
                                            ' of the current archive entry.
                                            If WriteFieldObsalinArchived = "1" Then
                                                If bDebugMode Then dfile.WriteLine("Try to write ELOarchived field for save button")
                                                On Error Resume Next
                                                If bDebugMode Then dfile.WriteLine("Write field ObsalinArchived")

                                                ' A failing GetGuidFromObj, SetProperty or Save
                                                ' is skipped; the mail stays filed.

                                                ID = myObsalin.GetEntryId(-2)
                                                MyGuid = myObsalin.GetGuidFromObj(ID)
                                                If bDebugMode Then dfile.WriteLine("Obsalin guid=" & MyGuid)

                                                myPropName = "http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/ObsalinArchived"
                                                myValue = "0~" & GetTimeStr() & "~" & MyGuid

                                                myField = OutlItem.PropertyAccessor
                                                myField.SetProperty(myPropName, myValue)

                                                If bDebugMode Then dfile.WriteLine("Written: " & myValue)

                                                OutlItem.Save()
                                                If bDebugMode Then dfile.WriteLine("Data updated")

                                            End If

                                        End If
                                    End If
                                End If
                            End If
                            ShowInfoMsg("OBSALIN", myDocName, "")
                        Else
                            bDelItem = False
                        End If
                        ' ParentId is set even when the move failed, so later calls reuse this
                        ' destination id.
                        ParentId = IndexId
                    Else
                        ' The id from the earlier call is reused directly, without a lookup or the
                        ' SaveObject pair. On success, the same script, prefix and guid steps
                        ' follow as in the first branch, and the prefix runs only when both the
                        ' checkbox and the auto-save button apply.
                        IndexId = ParentId
                        myStatus = myObsalin.MoveToArchive("#" & IndexId)
                        If myStatus = 1 Then
                            myObsalin.RunObsalinScript("OBSALIN_VBA_ARCHIVED")
                            If ConfigFrm.cbAutoSavePrefix.CheckState Then
                                If bAutoSaveBtnClicked Then
                                    If ConfigFrm.AutoSavePrefix.Text <> "" Then
                                        If InStr(OutlItem.Subject, ConfigFrm.AutoSavePrefix.Text) = 1 Then
                                            Exit Function
                                        Else

                                            OutlItem.Subject = ConfigFrm.AutoSavePrefix.Text & " " & OutlItem.Subject.ToString
                                            OutlItem.Save()

                                            If WriteFieldObsalinArchived = "1" Then

                                                If bDebugMode Then dfile.WriteLine("Try to write ELOarchived field for save button")
                                                On Error Resume Next
                                                If bDebugMode Then dfile.WriteLine("Write field ObsalinArchived")

                                                ID = myObsalin.GetEntryId(-2)
                                                MyGuid = myObsalin.GetGuidFromObj(ID)
                                                If bDebugMode Then dfile.WriteLine("Obsalin guid=" & MyGuid)

                                                myPropName = "http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/ObsalinArchived"
                                                myValue = "0~" & GetTimeStr() & "~" & MyGuid

                                                myField = OutlItem.PropertyAccessor
                                                myField.SetProperty(myPropName, myValue)
                                                If bDebugMode Then dfile.WriteLine("Written: " & myValue)

                                                OutlItem.Save()
                                                If bDebugMode Then dfile.WriteLine("Data updated")

                                            End If

                                        End If
                                    End If
                                End If
                            End If
                            ShowInfoMsg("OBSALIN", myDocName, "")
                        Else
                            bDelItem = False
                        End If
                        ObsalinName = ""
                    End If
                End If
            End If

            ' myObsalinId holds the current entry's id and is the source of each AddLink for
            ' separately filed attachments.
            myObsalinId = myObsalin.GetEntryId(-2)

            ' Modes 5, 6 and 7 remove their temporary files here. Errors are passed over under the
            ' Resume Next that is still in force.
            If OutlMode = 5 Or OutlMode = 6 Or OutlMode = 7 Then
                If bDebugMode Then dfile.WriteLine("Kill temporary print files")
                Kill(myTempFileName)
                Kill(MyDeskTempFile)
            End If


            ' For auto-save from a folder with the Inbox's name, the recipient references are
            ' skipped. The jump also passes the status check and lands directly at the attachment
            ' steps.
            If bAutoSaveBtnClicked Then
                If objNS.GetDefaultFolder(OlDefaultFolders.olFolderInbox).Name = objExpl.Selection(1).Parent.Name Then
                    GoTo SkipAdditionalParents
                End If
            End If

            ' References for further recipients need a recipients collection, more than one
            ' recipient and a non-empty ObsalinName; a reused ParentId has already cleared
            ' ObsalinName. AndAlso keeps Count from being read when myReci is Nothing.
            If myReci IsNot Nothing AndAlso myReci.Count > 1 And ObsalinName <> "" Then
                If bDebugMode Then dfile.WriteLine("Get IgnoreAdditionalRecipients")
                If ConfigFrm.IgnoreAdditionalRecipients.CheckState <> CheckState.Checked Then
                    If bDebugMode Then dfile.WriteLine("IgnoreAdditionalRecipients <> 1")

                    If bDebugMode Then dfile.WriteLine("myReci.Count > 1, save OBSALIN object")
                    myObsalin.SaveObject(1)

                    If bDebugMode Then dfile.WriteLine("GetEntryId(-2)")
                    ' myDocId is the main document's id. Each further recipient gets a reference
                    ' to this entry rather than a new document.
                    myDocId = myObsalin.GetEntryId(-2)
                    If bDebugMode Then dfile.WriteLine("DocID=" & Str(myDocId))

                    For myRecil = 2 To myReci.Count
                        ' myObsalinDest is ByRef, so after the loop the caller sees the last
                        ' recipient's name. The same is true of the loop in the Else branch, which
                        ' does nothing else.
                        myObsalinDest = myReci(myRecil).Name
                        myObsalinDest = Replace(myObsalinDest, "'", "")
                        If bDebugMode Then dfile.WriteLine("OBSALIN Destination=" + myObsalinDest)

                        If bAutoSaveBtnClicked Then
                            myObsalin.SetCookie("MailAutoSaveDest", "")
                            If bDebugMode Then dfile.WriteLine("RunObsalinSript MailAutoSaveDest")
                            myObsalin.RunObsalinScript("MailAutoSaveDest")
                            If myObsalin.GetCookie("MailAutoSaveDest") = "" Then
                                If bDebugMode Then dfile.WriteLine("Cookie not changed")
                                myObsalin.ActionKey = 0
                            Else
                                myObsalin.ActionKey = myObsalin.LookupIndex(myObsalin.GetCookie("MailAutoSaveDest") & myObsalin.LookupDelimiter & myObsalinName)
                            End If
                        Else
                            If bManTarget Then
                                myObsalin.SetCookie("Mode", "3")
                            Else
                                myObsalin.SetCookie("Mode", "4")
                            End If
                            myObsalin.ActionKey = 0
                            If bDebugMode Then dfile.WriteLine("Run Script OBSALIN_MAILDEST")
                            myObsalin.RunObsalinScript("OBSALIN_MAILDEST")

                        End If

                        ' A positive ActionKey gets a reference under that id. Otherwise
                        ' CreateDestParent is called directly with the recipient's name, with no
                        ' LookupIndex first as on the main path, and an id of 0 or below adds no
                        ' reference. For example, recipients A; B; C give references for B and C
                        ' only.
                        If myObsalin.ActionKey > 0 Then
                            If bDebugMode Then dfile.WriteLine("ActionKey > 0")
                            If bDebugMode Then dfile.WriteLine("InsertRef, ID=" & Str(myDocId) & ", Parent=" & Str(myObsalin.ActionKey))
                            myObsalin.InsertRef(myDocId, -1, myObsalin.ActionKey, 0)
                        ElseIf myObsalin.ActionKey <= 0 Then
                            If bDebugMode Then dfile.WriteLine("ActionKey=0")
                            MyDestArchive1 = myObsalinDest

                            If bDebugMode Then dfile.WriteLine("CreateRegister")

                            IndexId = CreateDestParent(myObsalin, MyDestArchive1, myObsalinName)

                            If IndexId > 0 Then

                                If bDebugMode Then dfile.WriteLine("InsertRef, ID=" & Str(myDocId) & ", Parent=" & Str(IndexId))
                                myObsalin.InsertRef(myDocId, -1, IndexId, 0)
                            End If
                        End If
                    Next myRecil

                    If bDebugMode Then dfile.WriteLine("Reload OBSALIN object")
                    ' This closes the SaveObject pair opened before the loop, after all references
                    ' are inserted.
                    myObsalin.SaveObject(2)
                Else

                    For myRecil = 2 To myReci.Count
                        myObsalinDest = myReci(myRecil).Name
                        myObsalinDest = Replace(myObsalinDest, "'", "")
                    Next myRecil
                End If
            End If

        End If

        ' myStatus now holds the last postbox or move result, or 1 when no main document was made.
        ' A negative value reports the failure and skips both attachment steps.
        If myStatus < 0 Then
            MsgBox(OL_TransferToArchive)
            GoTo EndSaveItem
        End If

SkipAdditionalParents:
        ' Modes 2, 7 and 9 insert each attachment into the main document, whose id is read again
        ' through GetEntryId(-2).
        If OutlMode = 2 Or OutlMode = 7 Or OutlMode = 9 Then

            If bDebugMode Then dfile.WriteLine("Insert Doc Attachments, Outlook Mode = 2 or 7 or 9")
            If bDebugMode Then dfile.WriteLine("GetEntryId (-2)")
            myDocId = myObsalin.GetEntryId(-2)

            objAttachs = OutlItem.Attachments
            ' myAttaIndex counts only the attachments actually inserted, starting at 1, and is
            ' passed to InsertDocAttachmentEx as the position.
            myAttaIndex = 1

            ' With this handler, an attachment that fails at any step jumps to NextAttach and the
            ' loop goes on with the next attachment.
            For Each attach In objAttachs
                On Error GoTo NextAttach
                If bDebugMode Then dfile.WriteLine("Attachment type = " & attach.Type)
                ' Type 6 is olOLE in Outlook's OlAttachmentType, and such attachments are not
                ' saved.
                If attach.Type <> 6 Then

                    If bDebugMode Then dfile.WriteLine("Looking for attachment extension " & attach.filename)

                    ' A name with no dot, or with more than seven characters after the last dot,
                    ' gets .ukn appended. For example, report.pdf has its dot at 7 of 10 with 3
                    ' characters after it, so it is kept. "notes" becomes notes.ukn, and
                    ' a.verylongext, with 11 characters after the dot, becomes a.verylongext.ukn.
                    If InStrRev(attach.filename, ".") = 0 Then
                        myFileName = attach.filename & ".ukn"
                    ElseIf Len(attach.filename) - InStrRev(attach.filename, ".") > 7 Then
                        myFileName = attach.filename & ".ukn"
                    Else
                        myFileName = attach.filename
                    End If

                    ' The result of MakeFileName, with the OBSALIN_ prefix, names the copy in
                    ' TempFolder for all the file steps below.
                    myFileName = MakeFileName(myFileName)
                    If bDebugMode Then dfile.WriteLine("SaveAsFile " + TempFolder & "OBSALIN_" & myFileName)

                    ' An old copy with the same name is unlocked and deleted first. The handler
                    ' then points back to NextAttach.
                    If Dir(TempFolder & "OBSALIN_" & myFileName, FileAttribute.ReadOnly Or FileAttribute.Hidden) <> "" Then
                        If bDebugMode Then dfile.WriteLine("File: " + TempFolder & "OBSALIN_" & myFileName & " is readonly -> set to normal")
                        On Error Resume Next
                        SetAttr(TempFolder & "OBSALIN_" & myFileName, FileAttribute.Normal)
                        Kill(TempFolder & "OBSALIN_" & myFileName)
                        If Err.Number Then
                            MsgBox(sErrDelete & ": " & TempFolder & "OBSALIN_" & myFileName)
                        End If
                        On Error GoTo NextAttach
                    End If

                    attach.SaveAsFile(TempFolder & "OBSALIN_" & myFileName)

                    ' If the saved copy has a read-only or hidden attribute, it is reset to normal
                    ' before the copy is inserted and deleted.
                    If Dir(TempFolder & "OBSALIN_" & myFileName, FileAttribute.ReadOnly Or FileAttribute.Hidden) <> "" Then
                        If bDebugMode Then dfile.WriteLine("File: " + TempFolder & "OBSALIN_" & myFileName & " is readonly -> set to normal")
                        On Error Resume Next
                        SetAttr(TempFolder & "OBSALIN_" & myFileName, FileAttribute.Normal)
                        If Err.Number Then
                            MsgBox(sErrSetAttrib & ": " & TempFolder & "OBSALIN_" & myFileName)
                        End If
                        On Error GoTo NextAttach
                    End If

                    ' Below the version limits, the plain InsertDocAttachment is used. Otherwise
                    ' InsertDocAttachmentEx also passes the display name and the running index.
                    If (myObsalin.Version < 300175 And ELOproduct = "ELOprofessional") Or (ELOproduct = "ELOoffice" And myObsalin.Version < 500000) Then
                        If bDebugMode Then dfile.WriteLine("InsertDocAttachment, ELOproduct=" & ELOproduct)
                        myObsalin.InsertDocAttachment(myDocId, TempFolder & "OBSALIN_" & myFileName)
                    Else
                        If bDebugMode Then dfile.WriteLine("InsertDocAttachmentEx, ELOproduct=" & ELOproduct)
                        myObsalin.InsertDocAttachmentEx(myDocId, TempFolder & "OBSALIN_" & myFileName, attach.DisplayName, myAttaIndex)
                    End If

                    myAttaIndex = myAttaIndex + 1

                    ' The copy is deleted right after insertion, so each attachment's temp file
                    ' exists only during its own pass.
                    Kill(TempFolder & "OBSALIN_" & myFileName)
                End If
NextAttach:
                On Error GoTo -1 ' ends the trapped error, so the next one is trapped too
            Next attach

            ' After the loop, errors are passed over again until the function ends.
            On Error Resume Next

        End If

        ' Modes 3, 4, 6 and 8 file each attachment as a separate document and link it to the main
        ' entry.
        If OutlMode = 3 Or OutlMode = 4 Or OutlMode = 6 Or OutlMode = 8 Then

            If bDebugMode Then dfile.WriteLine("OutlMode 3,4,6 or 8, Get Attachments")
            objAttachs = OutlItem.Attachments
            For Each attach In objAttachs
                On Error GoTo NextAttach2

                If bDebugMode Then dfile.WriteLine("Attachment type = " & attach.Type)
                If attach.Type <> 6 Then

                    If bDebugMode Then dfile.WriteLine("Looking for attachment extension " & attach.filename)

                    If InStrRev(attach.filename, ".") = 0 Then
                        myFileName = attach.filename & ".ukn"
                    ElseIf Len(attach.filename) - InStrRev(attach.filename, ".") > 7 Then
                        myFileName = attach.filename & ".ukn"
                    Else
                        myFileName = attach.filename
                    End If

                    myFileName = MakeFileName(myFileName)

                    If bDebugMode Then dfile.WriteLine("SaveAsFile, file name= " + TempFolder & "OBSALIN_" & myFileName)

                    If Dir(TempFolder & "OBSALIN_" & myFileName, FileAttribute.ReadOnly Or FileAttribute.Hidden) <> "" Then
                        If bDebugMode Then dfile.WriteLine("File: " + TempFolder & "OBSALIN_" & myFileName & " is readonly -> set to normal")
                        On Error Resume Next
                        SetAttr(TempFolder & "OBSALIN_" & myFileName, FileAttribute.Normal)
                        Kill(TempFolder & "OBSALIN_" & myFileName)
                        If Err.Number Then
                            MsgBox(sErrDelete & ": " & TempFolder & "OBSALIN_" & myFileName)
                        End If
                        On Error GoTo NextAttach2
                    End If

                    attach.SaveAsFile(TempFolder & "OBSALIN_" & myFileName)

                    If Dir(TempFolder & "OBSALIN_" & myFileName, FileAttribute.ReadOnly Or FileAttribute.Hidden) <> "" Then
                        If bDebugMode Then dfile.WriteLine("File: " + TempFolder & "OBSALIN_" & myFileName & " is readonly -> set to normal")
                        On Error Resume Next

                        SetAttr(TempFolder & "OBSALIN_" & myFileName, FileAttribute.Normal)
                        If Err.Number Then
                            MsgBox(sErrSetAttrib & ": " & TempFolder & "OBSALIN_" & myFileName)
                        End If
                        On Error GoTo NextAttach2
                    End If

                    ' Each attachment starts a new object with PrepareObjectEx(-2, ...) and the
                    ' same mask. When the version allows, GetDocExtMask can replace the mask with
                    ' one for the file's extension, where -1 means none was found.
                    myObsalin.PrepareObjectEx(-2, 254, OutlMask)

                    If ELOproduct = "ELOprofessional" And myObsalin.Version >= 600178 Or ELOproduct = "ELOoffice" And myObsalin.Version >= 800026000 Then
                        If bDebugMode Then dfile.WriteLine("Try to get DocExtMask")
                        If myObsalin.GetDocExtMask(myFileName) <> -1 Then
                            If bDebugMode Then dfile.WriteLine("DocExtMask found")
                            myObsalin.ObjMaskNo = myObsalin.GetDocExtMask(myFileName)
                        End If
                    End If

                    If bDebugMode Then dfile.WriteLine("ObjShort=" + myDocName.ToString + " ( " + attach.DisplayName.ToString + " )")
                    ' The short name combines the main name and the attachment's display name. For
                    ' example, Offer and price.pdf give "Offer ( price.pdf )".
                    myObsalin.ObjShort = myDocName.ToString + " ( " + attach.DisplayName.ToString + " )"

                    If ELOproduct = "ELOprofessional" And myObsalin.Version >= 400034 Or ELOproduct = "ELOoffice" And myObsalin.Version >= 600000 Then
                        If bDebugMode Then dfile.WriteLine("Set ObjTypeEx")
                        ' The document type follows the attachment's own extension, unlike the
                        ' main document, whose type can be fixed to .msg.
                        myObsalin.ObjTypeEx = myObsalin.LookupDocType(myFileName, 254)
                    End If

                    ' The same colour rule as for the main document applies. Here, though, the
                    ' edit dialog is offered for every attachment when the checkbox is set,
                    ' including during auto-save.
                    If bAutoSaveBtnClicked Then
                        If objNS.GetDefaultFolder(OlDefaultFolders.olFolderSentMail).Name = objExpl.Selection(1).Parent.Name Then
                            If ConfigFrm.ColorSended.Text <> "" Then
                                myObsalin.DocKind = Val(ConfigFrm.ColorSended.Text)
                            End If
                        Else
                            If ConfigFrm.ColorReceived.Text <> "" Then
                                myObsalin.DocKind = Val(ConfigFrm.ColorReceived.Text)
                            End If
                        End If
                    End If

                    If ConfigFrm.ShowEditObject.CheckState = CheckState.Checked Then
                        myObsalin.DoEditObject()
                    End If

                    If bDebugMode Then dfile.WriteLine("AddPostboxFile: " & TempFolder & "OBSALIN_" & myFileName)
                    ' A failed postbox add clears bDelItem, but the loop still goes on to the move
                    ' for this attachment.
                    If myObsalin.AddPostboxFile(TempFolder & "OBSALIN_" & myFileName) <> 1 Then
                        bDelItem = False
                        MsgBox(OL_ErrorMoveToMailbox & ": " & myTempFileName & ", " & MyDeskTempFile, MsgBoxStyle.OkOnly, "OBSALIN")
                    End If

                    ' The temp copy is deleted right after AddPostboxFile, before the move to the
                    ' archive.
                    Kill(TempFolder & "OBSALIN_" & myFileName)

                    ' In mode 4 no main document was filed, so each attachment's folder comes from
                    ' myObsalinDest. The other modes reuse ParentId.
                    If OutlMode = 4 Then
                        If bDebugMode Then dfile.WriteLine("OutlMode = 4 -> Call function CreateDestParent")
                        ' ParentId is ByRef, so in mode 4 the caller sees the id created for the
                        ' last attachment.
                        ParentId = CreateDestParent(myObsalin, myObsalinDest, myObsalinName)
                    End If

                    If bDebugMode Then dfile.WriteLine("MoveToArchive, id=" & Str(ParentId))
                    If myObsalin.MoveToArchive("#" & ParentId) = 1 Then
                        ShowInfoMsg("OBSALIN", myDocName, "")
                    Else
                        bDelItem = False
                        ' If the move fails, the file is removed from the postbox and nothing is linked.
                        Kill(myObsalin.ActivePostFile)
                        GoTo NextAttach2
                    End If

                    ' AddLink joins the main entry id, read before the attachment loop, with the
                    ' id of the attachment just archived.
                    myAttachId = myObsalin.GetEntryId(-2)
                    myStatus = myObsalin.AddLink(myObsalinId, myAttachId)

                End If
NextAttach2:
                On Error GoTo -1 ' ends the trapped error, so the next one is trapped too
            Next attach

            ' After the loop, errors are passed over again until the function ends.
            On Error Resume Next

        End If

EndSaveItem:
        ' Every GoTo EndSaveItem lands here. The function assigns no return value on any path.
        If bDebugMode Then dfile.WriteLine("End function SaveItem")

    End Function

End Class
