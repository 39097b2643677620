' Files the mail items selected in Outlook into the archive client: it reads settings from the
' registry and the configuration form, starts the client that GetActiveOBSALIN reports, and finds
' a destination either through a tree dialog or from the client's current view. It then walks each
' selected item, writes it to a temp file in the format OutlMode chooses, and fills the client
' object's short name, memo, date and index fields. Each file goes to the postbox and may then be
' moved into the archive, with attachments inserted or linked. Scripts run at fixed points and
' steer the flow through ActionKey and ObjInfo. Shared state includes objExpl, myObsalin,
' ELOproduct, OutlMode and bDelItem, and the lock time set to 0 before the item loop is restored
' at EXIT_SUB.
Imports System.Runtime.InteropServices
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports System.Windows.Forms.Control
Imports System.IO
Partial Public Class Outladdin

    ''' <summary>
    ''' Runs the whole archive action for one click: configuration, destination choice, then one
    ''' pass over the Outlook selection. Paths that run past the client check end at EXIT_SUB, which
    ''' restores the lock time. END_FUNCTION is reached directly only when there is no active
    ''' explorer.
    ''' </summary>
    Sub objCBButton_Click(ByRef CancelDefault As Boolean)
        Dim NewObjId As Integer
        Dim ObjId As Integer
        ' Filled by GetVersionEx only to read dwPlatformID, which decides whether the print modes
        ' are allowed.
        Dim OsInfo As OSVERSIONINFO
        Dim FileExt As String
        ' Holds an OlSaveAsType value as Object; the later comparisons with the enum members and
        ' the SaveAs calls use it as it is.
        Dim OutlType As Object
        Dim PostBoxDir As String
        Dim GrpFile As String
        Dim ActiveObsalin As Short
        Dim AttFileName As String
        Dim bMoveToArchive As Boolean
        Dim bSelArcTreeEx As Boolean
        Dim AttNo As Short
        ' Declared as Object so it can hold whatever ReceivedTime or CreationTime returns; it
        ' feeds Year, DateValue and the OutlookReceivedTime cookie.
        Dim RecTime As Object
        Dim MainDocId As Integer
        Dim AttDocId As Integer
        Dim PropName As String
        Dim ObsalinView As Integer
        Dim Ret As Integer
        Dim iObjInfo As Short
        Dim ObjShortName As String
        Dim iWait As Integer
        ' Receives the value ChangeLockTime returns; the restore at EXIT_SUB passes the LockTime
        ' field, not this variable.
        Dim OldLockTime As Integer
        Dim MinDocLevelParent As Integer
        Dim MyAtt As Object
        Dim MyAtts As Object
        Dim MyItem As Object
        Dim MySel As Object
        Dim MyReci As Object
        Dim ItemType As String
        Dim sDate As String
        Dim objType As Integer
        Dim oPA As Outlook.PropertyAccessor
        ' Mask number for every new client object in the run; 0 means no mask was found, and then
        ' no index fields are filled.
        Dim OutlMask As Integer
        Dim PrintMode As String
        Dim PrintModeGrp As String
        Dim PropValue As String
        Dim QueryReg As Boolean
        Dim iReci As Integer
        Dim ReciList As String
        Dim res As Integer
        Dim SelCount As Integer
        Dim sDevice As String
        ' Scratch value reused for registry text, the mask name and later the archive GUID, so
        ' each use assigns it first.
        Dim sValue As String = ""
        Dim TempFileName As String
        Dim TempPath As String
        Dim OldBodyFormat As Integer
        Dim SelIndex As Integer

        ' Set the Microsoft Outlook Explorer object and event 
        ' variable WithEvents.  You can add code to the subs for the events selected from 
        ' the System object to provide handling for the user-defined actions. 
        ' The global variable objExpl must be set with 
        ' a valid Outlook Explorer object. 

        objExpl = objOutlook.activeexplorer()


        'Mode 1-Save msg file in temp dir 
        'Mode 2-Save text file with mail-body"
        'Mode 3-Save attachments only
        'Mode 4-Save mail like mode 1 , but with ToTempDir
        '   Mode 5-Print to archive (last page mode)
        '   Mode 6-Print to archive (page cut mode)
        '   Mode 7-Print form font
        'Mode 8-Transfer main document without indexform
        If bDebugMode = True Then dfile.WriteLine("objCBButton_Click")
        ' The default mode. It survives when the OutlMode registry value is missing or cannot be
        ' converted, because conversion errors are skipped below.
        OutlMode = 1
        If bDebugMode = True Then dfile.WriteLine("bDelTempFile = True")
        ' bDelItem is the per-item delete flag read at the end of the loop; any failed transfer
        ' step sets it False so the Outlook item is kept.
        bDelItem = True
        ' From here on a failing statement is skipped and execution goes on with the next one.
        ' Later code reads Err.Number at chosen points and switches to labelled handlers around
        ' the selection count, the recipients and the attachments.
        On Error Resume Next

        ' QueryReg decides whether the user picks the destination in a tree dialog. The
        ' current-user value wins when it is not empty; otherwise the machine value under
        ' WoW6432Node is read.
        sValue = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "QueryDest").ToString()
        If sValue <> "" Then
            If sValue = "0" Or sValue = "n" Or sValue = "N" Then
                If bDebugMode = True Then dfile.WriteLine("CU QueryReg=FALSE")
                QueryReg = False
            Else
                QueryReg = True
            End If
        Else
            ' At machine level an empty value also gives True, since only "0", "n" and "N" turn
            ' the query off. Example: no user value and a machine value of "N" gives False; both
            ' values empty gives True.
            sValue = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "QueryDest").ToString()
            If sValue = "0" Or sValue = "n" Or sValue = "N" Then
                If bDebugMode = True Then dfile.WriteLine("LM QueryReg=FALSE")
                QueryReg = False
            Else
                QueryReg = True
            End If
        End If

        If bDebugMode = True Then dfile.WriteLine("Call function GetActiveOBSALIN")
        ' ActiveObsalin is 0 when no client is found and 1 or 2 otherwise; it selects the ProgId,
        ' the ELOproduct string and the registry branch for PostBoxDir.
        ActiveObsalin = GetActiveOBSALIN()
        If bDebugMode = True Then dfile.WriteLine("Call function CreateObsalinObject")
        ' 1 selects the professional client and 2 the office client. The Syslog value of the
        ' matching key becomes PostBoxDir, under which the OBSALINScripts folder is looked up later.
        If ActiveObsalin = 1 Then
            ' GetObsalinProgId supplies the ProgId passed to CreateObject; a failure in
            ' CreateObject is skipped because errors are ignored at this point.
            myObsalin = CreateObject(GetObsalinProgId("ELOprofessional"))
            ELOproduct = "ELOprofessional"
            PostBoxDir = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\Obsalin32.1\Options", "Syslog").ToString()
        End If
        If ActiveObsalin = 2 Then
            myObsalin = CreateObject(GetObsalinProgId("ELOoffice"))
            ELOproduct = "ELOoffice"
            PostBoxDir = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\Obsalin32.2\Options", "Syslog").ToString()
        End If

        ' With CheckArchive set, the run stops early unless a client object exists and the name of
        ' its open archive equals the EmailArchive text on the configuration form, compared as
        ' exact text.
        If My.Forms.ConfigFrm.CheckArchive.CheckState = CheckState.Checked Then
            If myObsalin Is Nothing Then
                MsgBox(OL_ObsalinNotActivate, MsgBoxStyle.MsgBoxSetForeground, OL_TransferDlgTitle)
                GoTo EXIT_SUB
            End If
            If myObsalin.GetArcName.ToString() <> My.Forms.ConfigFrm.EmailArchive.Text Then
                MsgBox(OL_WrongArchive)
                GoTo EXIT_SUB
            End If
        End If

        ' Ensures a trailing backslash, for example "C:\Post" becomes "C:\Post\", because the
        ' script path is built as PostBoxDir & "OBSALINScripts\...". An empty PostBoxDir stays empty,
        ' since InStrRev and Len both return 0.
        If InStrRev(PostBoxDir, "\") <> Len(PostBoxDir) Then PostBoxDir = PostBoxDir & "\"
        If bDebugMode = True Then dfile.WriteLine("PostBoxDir = " & PostBoxDir)
        If bDebugMode = True Then dfile.WriteLine("ELOproduct = " & ELOproduct)

        ' With no active client the user is only told to start it; control then drops through to
        ' EXIT_SUB.
        If ActiveObsalin = 0 Then
            Ret = MsgBox(OL_StartOBSALIN, MsgBoxStyle.OkOnly, OL_TransferDlgTitle)
        Else
            ' OBSALIN_MAILBTNCLICK runs once per click, before OutlMode is read and before any
            ' item is touched.
            myObsalin.RunObsalinScript("OBSALIN_MAILBTNCLICK")
            sValue = ""
            ' OutlMode uses the same user-then-machine lookup as QueryDest. A stored "0" maps to
            ' mode 1; any other text goes through CShort.
            sValue = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode").ToString()
            If sValue <> "" Then
                If sValue = "0" Then
                    If bDebugMode = True Then dfile.WriteLine("OutlMode from Registry -> No entry -> OutlMode=1")
                    OutlMode = 1
                Else
                    OutlMode = CShort(sValue)
                    If bDebugMode = True Then dfile.WriteLine("OutlMode from Registry=" & CStr(OutlMode))
                End If
            Else
                ' If the machine value is empty as well, CShort("") raises a conversion error that
                ' On Error Resume Next skips, so OutlMode keeps the 1 set above. Text such as "x"
                ' ends the same way.
                sValue = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "OutlMode").ToString()
                If sValue = "0" Then
                    If bDebugMode = True Then dfile.WriteLine("OutlMode from Registry -> No entry -> OutlMode=1")
                    OutlMode = 1
                Else
                    OutlMode = CShort(sValue)
                    If bDebugMode = True Then dfile.WriteLine("OutlMode from Registry=" & CStr(OutlMode))
                End If
            End If
            If bDebugMode = True Then dfile.WriteLine("ELOproduct = " & ELOproduct)

            ' The size field must hold the structure's length before GetVersionEx is called, which
            ' reads it to know which structure it is filling.
            OsInfo.dwOSVersionInfoSize = Len(OsInfo)
            GetVersionEx(OsInfo)
            ' dwPlatformID 2 is the NT platform. Below that the print modes 5, 6 and 7 are refused
            ' with a message and nothing is transferred.
            If OsInfo.dwPlatformID < 2 And (OutlMode = 5 Or OutlMode = 6 Or OutlMode = 7) Then
                MsgBox(OL_OnlyForWinNT)
            Else
                ' SelectView(0) supplies ObsalinView, which later chooses between the two transfer
                ' branches (1 against above 1) and triggers a reload for 3. A negative value stops
                ' the run with a message.
                ObsalinView = myObsalin.SelectView(0)
                If ObsalinView < 0 Then
                    Ret = MsgBox(OL_StartOBSALIN, MsgBoxStyle.OkOnly, "OBSALIN")
                Else
                    If bDebugMode = True Then dfile.WriteLine("OutlMode " & CStr(OutlMode))
                    ' For modes 5, 6 and 7 no case matches, so OutlType and FileExt stay unset and
                    ' the temp name ends in a bare dot; in those modes the print step later
                    ' replaces TempFileName with the file named in the group file.
                    Select Case OutlMode
                        Case 1, 8, 9
                            ' Modes 1, 8 and 9 all save the mail as a .msg file.
                            If sUseUniCodeMsgFormat = "1" Then
                                OutlType = Outlook.OlSaveAsType.olMSGUnicode
                            Else
                                OutlType = Outlook.OlSaveAsType.olMSG
                            End If
                            FileExt = "msg"
                            If bDebugMode = True Then dfile.WriteLine("Save as msg")
                        Case 2
                            OutlType = Outlook.OlSaveAsType.olTXT
                            FileExt = "txt"
                            If bDebugMode = True Then dfile.WriteLine("Save as txt")
                        Case 3
                            OutlType = Outlook.OlSaveAsType.olTXT
                            FileExt = "txt"
                            If bDebugMode = True Then dfile.WriteLine("Save as txt")
                        Case 4
                            OutlType = Outlook.OlSaveAsType.olTXT
                            FileExt = "txt"
                            If bDebugMode = True Then dfile.WriteLine("Save as txt")
                    End Select

                    ' Only text saves are switched. A version string starting with "12." saves as
                    ' MHTML, others as HTML. Msg saves are never changed.
                    If sUseHtmlInsteadOfTxt = "1" Then
                        If bDebugMode = True Then dfile.WriteLine("UseHtmlInsteadOfTxt")
                        If OutlType = Outlook.OlSaveAsType.olTXT Then
                            ' VB.Left takes the first three characters, so a version of "12.0"
                            ' gives "12." and matches, while "16.0" gives "16." and falls to HTML.
                            If StrComp("12.", VB.Left(OutlookApplication_definst.Version, 3)) = 0 Then
                                If bDebugMode = True Then dfile.WriteLine("Set to MHT")
                                FileExt = "mht"
                                OutlType = Outlook.OlSaveAsType.olMHTML
                            Else
                                If bDebugMode = True Then dfile.WriteLine("Set to HTML")
                                FileExt = "html"
                                OutlType = Outlook.OlSaveAsType.olHTML
                            End If
                        End If
                    End If

                    ' Newer client versions let QueryOption(3) name the mask; older ones, and an
                    ' empty option, fall back to a mask called "Email". LookupMaskName returns -1
                    ' when there is no such mask, and that is mapped to OutlMask 0. This version
                    ' gate recurs below: thresholds are compared as plain integers against
                    ' myObsalin.Version and differ per ELOproduct.
                    If (myObsalin.Version >= 300350 And ELOproduct = "ELOprofessional") Or (ELOproduct = "ELOoffice" And myObsalin.Version > 500240) Then
                        sValue = myObsalin.QueryOption(3)
                        If sValue = "" Then
                            If bDebugMode = True Then dfile.WriteLine("No mask entry -> Looking for Email mask")
                            sValue = "Email"
                            If myObsalin.LookupMaskName(sValue) = -1 Then
                                OutlMask = 0
                                If bDebugMode = True Then dfile.WriteLine("No Mask Email found, OutlMask = 0")
                            Else
                                OutlMask = myObsalin.LookupMaskName(sValue)
                                If bDebugMode = True Then dfile.WriteLine("Email Mask found")
                            End If
                        Else
                            If bDebugMode = True Then dfile.WriteLine("OutlMask = " & sValue)
                            OutlMask = myObsalin.LookupMaskName(sValue)
                        End If
                    Else
                        sValue = "Email"
                        If myObsalin.LookupMaskName(sValue) = -1 Then
                            OutlMask = 0
                        Else
                            OutlMask = myObsalin.LookupMaskName(sValue)
                        End If
                    End If
                    If bDebugMode = True Then dfile.WriteLine("OutlMask " & CStr(OutlMask))

                    If bDebugMode = True Then dfile.WriteLine("GetTempPathA")
                    ' GetTempPathA writes into a preallocated buffer: 255 null characters are
                    ' allocated and at most 250 are offered. The path ends at the first null, so a
                    ' result of "C:\Temp\" followed by nulls gives TempPath "C:\Temp\".
                    TempFileName = New String(Chr(0), 255)
                    Ret = GetTempPathA(250, TempFileName)
                    TempPath = VB.Left(TempFileName, InStr(TempFileName, vbNullChar) - 1)
                    ' Every main item in the run reuses this one name, for example
                    ' "C:\Temp\OutlookItem.msg"; any existing copy is removed before each save.
                    TempFileName = TempPath & "OutlookItem." & FileExt
                    If bDebugMode = True Then dfile.WriteLine("Temp file name=" & TempFileName)

                    If bDebugMode = True Then dfile.WriteLine("Get MyExplorer")
                    ' TypeName returns "Nothing" for an unset reference; in that case the
                    ' selection checks and the whole transfer are skipped through END_FUNCTION.
                    If TypeName(objExpl) <> "Nothing" Then
                        MySel = objExpl.Selection
                        If MySel Is Nothing Then
                            If bDebugMode = True Then dfile.WriteLine("No selection object")
                            MsgBox(sTooMuchSelected, MsgBoxStyle.OkOnly, "OBSALIN")
                        ElseIf MySel.Count > 200 Then
                            If bDebugMode = True Then dfile.WriteLine("Selection count > 200, actual = " & Str(MySel.Count))
                            MsgBox(sTooMuchSelected & vbCrLf & vbCrLf & sSelectedEntries & " " & Str(MySel.Count), MsgBoxStyle.OkOnly, "OBSALIN")
                        Else
                            If bDebugMode = True Then dfile.WriteLine("TypeName(objExpl) <> Nothing")
                            ' The lock time is set to 0 while the run lasts, and EXIT_SUB and
                            ' ErrorSelCount set it back to LockTime. Any new early exit added
                            ' after this point has to go through EXIT_SUB so the value is
                            ' restored.
                            OldLockTime = ChangeLockTime(0, 0)

                            ' The tree dialog is used only when QueryReg is on and the client is
                            ' 1, or is 2 at version 500000 or later; otherwise the destination
                            ' comes from the client's current view.
                            If QueryReg And (ActiveObsalin = 1 Or (ActiveObsalin = 2 And myObsalin.Version >= 500000)) Then
                                If bDebugMode = True Then dfile.WriteLine("Start DoSelArcTree")
                                myObsalin.BringToFront()
                                bSelArcTreeEx = False
                                If bDebugMode = True Then dfile.WriteLine("Check for DoSelArcTreeEx function")
                                If bDebugMode = True Then dfile.WriteLine("OBSALINVersion = " & myObsalin.Version)
                                ' The extended dialog can open at the entry currently selected in
                                ' the client. It needs client 1 at version 400243 or later,
                                ' sTreeViewStart "*", a view of 1, 2 or 4, and a positive entry
                                ' id.
                                If ActiveObsalin = 1 And myObsalin.Version >= 400243 And sTreeViewStart = "*" Then
                                    If bDebugMode = True Then dfile.WriteLine("DoSelArcTreeEx ok")
                                    ObsalinView = myObsalin.SelectView(0)
                                    If ObsalinView = 1 Or ObsalinView = 2 Or ObsalinView = 4 Then
                                        If bDebugMode = True Then dfile.WriteLine("ObsalinView ok")
                                        ObjId = myObsalin.GetEntryId(-1)
                                        If ObjId > 0 Then
                                            If bDebugMode = True Then dfile.WriteLine("ObjId > 0")
                                            ' PrepareObjectEx loads the selected entry so that
                                            ' ObjTypeEx can be read. An entry of type 254 or above
                                            ' is replaced by ObjMainParent, so the dialog starts
                                            ' at that parent. SaveObject(1) before and
                                            ' SaveObject(2) after wrap this lookup.
                                            myObsalin.SaveObject(1)
                                            If bDebugMode = True Then dfile.WriteLine("Call PrepareObjectEx with ObjId")
                                            objType = myObsalin.PrepareObjectEx(ObjId, 0, 0)
                                            objType = myObsalin.ObjTypeEx
                                            If objType >= 254 Then
                                                ObjId = myObsalin.ObjMainParent
                                            End If
                                            myObsalin.SaveObject(2)
                                            If bDebugMode = True Then dfile.WriteLine("Enable possibility for DoSelArcTreeEx")
                                            bSelArcTreeEx = True
                                        End If
                                    End If
                                End If
                                If bSelArcTreeEx Then
                                    If bDebugMode = True Then dfile.WriteLine("Call function DoSelArcTreeEx")
                                    If bDebugMode = True Then dfile.WriteLine("ObjId = " & Str(ObjId))
                                    ' Both dialogs return the chosen entry id, or 0 when nothing
                                    ' was chosen; 0 ends the run through EXIT_SUB before any item
                                    ' is saved.
                                    ObjId = myObsalin.DoSelArcTreeEx(0, OL_MailSave, 1, 1, ObjId)
                                Else
                                    If bDebugMode = True Then dfile.WriteLine("Call function DoSelArcTree")
                                    ObjId = myObsalin.DoSelArcTree(0, OL_MailSave, 1, 1)
                                End If
                                If ObjId = 0 Then
                                    If bDebugMode = True Then dfile.WriteLine("Return from DoSelArcTree = 0, exit sub")
                                    GoTo EXIT_SUB
                                End If
                            Else
                                ' Without the dialog only view 1 offers a destination: the
                                ' selected entry, or id 1 when none is selected. An entry of type
                                ' 254 or above is replaced by its main parent, the same rule the
                                ' extended dialog uses.
                                If ObsalinView = 1 Then
                                    If bDebugMode = True Then dfile.WriteLine("ObsalinView = 1")
                                    ObjId = myObsalin.GetEntryId(-1)
                                    If ObjId = 0 Then
                                        If bDebugMode = True Then dfile.WriteLine("No selection -> ObjId = 1")
                                        ObjId = 1
                                    End If
                                    objType = myObsalin.PrepareObjectEx(ObjId, 0, 0)
                                    objType = myObsalin.ObjTypeEx
                                    If objType >= 254 Then
                                        If bDebugMode = True Then dfile.WriteLine("objType >= 254 -> get parent")
                                        ObjId = myObsalin.ObjMainParent
                                    End If
                                Else
                                    If bDebugMode = True Then dfile.WriteLine("ArchiveNotSelected")
                                    ' Other views skip the level check entirely and go straight to
                                    ' the item loop with ObjId still 0; the later moves turn an
                                    ' ObjId of 0 into 1.
                                    GoTo ArchiveNotSelected
                                End If
                            End If

                            If bDebugMode = True Then dfile.WriteLine("PrepareObject, ID = " & Str(ObjId))
                            ' The destination is loaded again so that its ObjTypeEx can be
                            ' compared with the lowest level allowed for filing.
                            objType = myObsalin.PrepareObjectEx(ObjId, 0, 0)
                            objType = myObsalin.ObjTypeEx
                            ' MinDocLevelParent is the bound for the type check below. With
                            ' MinDocLevel 253 it is ArchiveDepth - 2, so a depth of 6 gives 4;
                            ' otherwise it is MinDocLevel - 1, so 5 gives 4.
                            If CInt(myObsalin.MinDocLevel) = 253 Then
                                MinDocLevelParent = CInt(myObsalin.ArchiveDepth) - 2
                                If bDebugMode = True Then dfile.WriteLine("MinDocLevel = 254, MinDocLevelParent = " & CStr(MinDocLevelParent))
                            Else
                                MinDocLevelParent = myObsalin.MinDocLevel - 1
                                If bDebugMode = True Then dfile.WriteLine("MinDocLevelParent = " & CStr(MinDocLevelParent))
                            End If

                            ' Dir returns "" when the file is absent, so the level check below
                            ' runs only when that script does not exist.
                            If Dir(PostBoxDir & "OBSALINScripts\OBSALIN_MAILBTNDEST.vbs", FileAttribute.Normal) = "" Then
                                If bDebugMode = True Then dfile.WriteLine("No Script OBSALIN_MAILBTNDEST.vbs")
                                ' And binds tighter than Or, so this reads objType <
                                ' MinDocLevelParent Or (objType >= 254 And objType < 9999). With
                                ' MinDocLevelParent = 4, types 3 and 254 are refused while 5 and
                                ' 9999 pass. The check runs only when no OBSALIN_MAILBTNDEST.vbs
                                ' exists under PostBoxDir, and a checked OnlyMailbox bypasses it.
                                If objType < MinDocLevelParent Or objType >= 254 And objType < 9999 Then
                                    If My.Forms.ConfigFrm.OnlyMailbox.CheckState = CheckState.Unchecked Then
                                        If bDebugMode = True Then dfile.WriteLine("Only Mailbox is not selected")
                                        ' The client window is minimized, the user is asked to
                                        ' select an index entry, and the run ends without filing
                                        ' anything.
                                        myObsalin.ObsalinWindow("MINIMIZE")
                                        Ret = MsgBox(OL_SelectIndex2, MsgBoxStyle.OkOnly, "OBSALIN")
                                        GoTo EXIT_SUB
                                    End If
                                End If
                            End If

' All destination paths meet here. From this point ObjId, ObsalinView, OutlType, TempFileName and
' OutlMask are fixed for every item in the selection, apart from targets that scripts return.
ArchiveNotSelected:
                            If bDebugMode = True Then dfile.WriteLine("Outlook Sel.Count=" & Str(MySel.Count))
                            ' Only a failure while reading the selection count jumps to
                            ' ErrorSelCount. The handler is dropped right after, so later errors
                            ' are skipped as before.
                            On Error GoTo ErrorSelCount
                            SelCount = MySel.Count
                            On Error Resume Next

                            If OutlMode = 5 Or OutlMode = 6 Or OutlMode = 7 Then
                                If bDebugMode = True Then dfile.WriteLine("OutlMode = 5, 6 or 7, -> Printing")
                                If ELOproduct = "ELOprofessional" Or ELOproduct = "ELOoffice" And CInt(myObsalin.Version) >= 600000 Then
                                    If bDebugMode = True Then dfile.WriteLine("StartSetDefaultPrinter: " & myObsalin.QueryOption(2).ToString())
                                End If
                            End If

                            ' Items are processed one at a time by 1-based index. Continue For
                            ' skips the rest of an item, including the delete step; GoTo EXIT_SUB
                            ' abandons all remaining items.
                            For SelIndex = 1 To SelCount
                                ' Reset for each item, so a failure on an earlier item does not
                                ' keep later ones.
                                bDelItem = True
                                If bDebugMode = True Then dfile.WriteLine("SelCount = " & CStr(SelCount))
                                MyItem = MySel.Item(SelIndex)

                                ' Items already marked as archived are skipped when the prefix
                                ' option is on. InStr = 1 means the subject starts with the
                                ' prefix: with the prefix "[DONE]", the subject "[DONE] Offer" is
                                ' skipped, but "Re: [DONE] Offer" is processed.
                                If My.Forms.ConfigFrm.cbSavedPrefix.CheckState = CheckState.Checked Then
                                    If bDebugMode = True Then dfile.WriteLine("Check prefix for archive button")
                                    If My.Forms.ConfigFrm.ArchivedPrefix.Text <> "" Then
                                        If bDebugMode = True Then dfile.WriteLine("Prefix text found")
                                        If InStr(MyItem.Subject.ToString(), My.Forms.ConfigFrm.ArchivedPrefix.Text) = 1 Then
                                            If bDebugMode = True Then dfile.WriteLine("Show info message: Prefix found")
                                            ShowInfoMsg1("OBSALIN", MyItem.Subject.ToString(), AutoSendDlgNoTransfer, OL_PrefixCheckOn)
                                            If bDebugMode = True Then dfile.WriteLine("Prefix text found, goto next selection")
                                            Continue For
                                        End If
                                    End If
                                End If

                                ' The main item is written to TempFileName when the mode is below
                                ' 4, is 8 or 9, or the view is not 1. In view 1, modes 4 to 7 skip
                                ' this save: mode 4 files only attachments, and the print modes
                                ' take their file from the group file.
                                If OutlMode < 4 Or OutlMode = 8 Or OutlMode = 9 Or Not (ObsalinView = 1) Then
                                    If bDebugMode = True Then dfile.WriteLine("OutlMode <> 4 Or OutlMode= 8 or OBSALINView <> 1")
                                    If bDebugMode = True Then dfile.WriteLine("Save as, file = " & TempFileName)
                                    ' Dir with vbReadOnly Or vbHidden also finds read-only and
                                    ' hidden files. They are set to normal before Kill, because
                                    ' Kill cannot remove a read-only file. A failed delete is
                                    ' reported, but the save is still attempted.
                                    If Dir(TempFileName, vbReadOnly Or vbHidden) <> "" Then
                                        If bDebugMode = True Then dfile.WriteLine("not vbReadOnly Or vbHidden")
                                        On Error Resume Next
                                        If bDebugMode = True Then dfile.WriteLine("Try to set attrib")
                                        SetAttr(TempFileName, FileAttribute.Normal)
                                        If bDebugMode = True Then dfile.WriteLine("Try to kill temp file")
                                        Kill(TempFileName)
                                        If Err.Number <> 0 Then
                                            MsgBox(sErrDelete & ": " & TempFileName)
                                        End If
                                        Err.Clear()
                                        On Error Resume Next
                                    End If
                                    Err.Clear()

                                    ' The recipient limit applies only to msg saves of ordinary
                                    ' items; post items, S/MIME notes, contacts and reports are
                                    ' not counted.
                                    If OutlType = Outlook.OlSaveAsType.olMSG Or OutlType = Outlook.OlSaveAsType.olMSGUnicode Then
                                        If bDebugMode = True Then dfile.WriteLine("TypeName = " & TypeName(MyItem))
                                        If TypeName(MyItem) <> "PostItem" Then
                                            If UCase(MyItem.MessageClass) <> "IPM.NOTE.SMIME" Then
                                                If UCase(TypeName(MyItem)) <> "CONTACTITEM" Then
                                                    If bDebugMode = True Then dfile.WriteLine("OutlType = 3 or 9, check recipients count")
                                                    If bDebugMode = True Then dfile.WriteLine("Max Count from Inifile=" & Str(MaxRecipientsCount))
                                                    If TypeName(MyItem) <> "ReportItem" Then
                                                        If bDebugMode = True Then dfile.WriteLine("Actual recipient count=" & Str(MyItem.Recipients.Count))
                                                        ' Going over MaxRecipientsCount stops the whole run
                                                        ' at this item. Earlier items have already been
                                                        ' filed, and later ones are left untouched.
                                                        If MyItem.Recipients.Count > MaxRecipientsCount Then
                                                            If bDebugMode = True Then dfile.WriteLine("Max recipients count > " & Str(MaxRecipientsCount))
                                                            MsgBox(MyItem.Subject & vbCrLf & vbCrLf & sTooMuchRecipients & " " & sMaxRecipientsCount & ".", MsgBoxStyle.OkOnly, "OBSALIN")
                                                            GoTo EXIT_SUB
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                    If bDebugMode = True Then dfile.WriteLine("Try to save file")
                                    ' An HTML save needs an HTML body. A body format other than 2
                                    ' (HTML) is switched to 2 for SaveAs and restored afterwards,
                                    ' so the item keeps its own format.
                                    If OutlType = Outlook.OlSaveAsType.olHTML Then
                                        OldBodyFormat = MyItem.BodyFormat
                                        If OldBodyFormat <> 2 Then
                                            MyItem.BodyFormat = 2
                                            MyItem.SaveAs(TempFileName, OutlType)
                                            MyItem.BodyFormat = OldBodyFormat
                                        Else
                                            MyItem.SaveAs(TempFileName, OutlType)
                                        End If
                                    Else
                                        MyItem.SaveAs(TempFileName, OutlType)
                                        ' This branch publishes the file name through the
                                        ' OfficeFileName cookie right at save time; the script
                                        ' paths below set the cookie again before they run.
                                        myObsalin.SetCookie("OfficeFileName", TempFileName)
                                    End If
                                    ' A SaveAs failure is only reported; processing of the item
                                    ' continues.
                                    If Err.Number <> 0 Then
                                        MsgBox(sErrSaveAs & " " & TempFileName & ".")
                                    End If
                                End If

                                ' Each item starts a new client object with id 0 and OutlMask. The
                                ' ObjShort, ObjMemo, ObjXDate and SetObjAttrib calls that follow
                                ' fill this object.
                                myObsalin.PrepareObjectEx(0, 254, OutlMask)
                                If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 600178) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 800026000) Then
                                    If bDebugMode = True Then dfile.WriteLine("Try to get DocExtMask")
                                    ' GetDocExtMask returns -1 when it has no mask for the file;
                                    ' otherwise its result replaces OutlMask as ObjMaskNo. It is
                                    ' called twice, once to test and once to assign.
                                    If myObsalin.GetDocExtMask(TempFileName) <> -1 Then
                                        If bDebugMode = True Then dfile.WriteLine("DocExtMask found")
                                        myObsalin.ObjMaskNo = myObsalin.GetDocExtMask(TempFileName)
                                    End If
                                End If

                                ' An empty subject gets OL_WithoutName. The short name is copied
                                ' into ObjShortName for the info messages, because ObjShort itself
                                ' is overwritten for each attachment later.
                                If MyItem.Subject = "" Then
                                    If bDebugMode = True Then dfile.WriteLine("ObjShort = <Without Name>")
                                    myObsalin.ObjShort = OL_WithoutName
                                Else
                                    myObsalin.ObjShort = MyItem.Subject
                                End If
                                ' With ObjShortWithA checked and at least one attachment present,
                                ' "Offer" becomes "[A] Offer".
                                If My.Forms.ConfigFrm.ObjShortWithA.CheckState And MyItem.Attachments.Count >= 1 Then
                                    myObsalin.ObjShort = "[A] " & myObsalin.ObjShort
                                End If
                                ObjShortName = myObsalin.ObjShort

                                If bDebugMode = True Then dfile.WriteLine("MyItem.Body")
                                Err.Clear()
                                ' The memo is the text from CollectAttachments followed by at most
                                ' iMaxBodyCharacters of the body; a limit of 0 or less leaves
                                ' ObjMemo unset. For example, a limit of 500 on a 2000-character
                                ' body keeps the first 500.
                                If iMaxBodyCharacters > 0 Then
                                    myObsalin.ObjMemo = CollectAttachments(MyItem) & VB.Left(MyItem.Body, iMaxBodyCharacters)
                                End If
                                ' If reading Body raised an error, the read is retried with the
                                ' body format set to 1 (plain text), and the old format is put
                                ' back afterwards.
                                If Err.Number <> 0 Then
                                    If bDebugMode = True Then dfile.WriteLine("Error mail body object, maybe signated or crypted.")
                                    If iMaxBodyCharacters > 0 Then
                                        OldBodyFormat = MyItem.BodyFormat
                                        MyItem.BodyFormat = 1
                                        myObsalin.ObjMemo = CollectAttachments(MyItem) & VB.Left(MyItem.Body, iMaxBodyCharacters)
                                        MyItem.BodyFormat = OldBodyFormat
                                    End If
                                End If

                                ' Reports use CreationTime; all other items use ReceivedTime.
                                If TypeName(MyItem) = "ReportItem" Then
                                    If bDebugMode = True Then dfile.WriteLine("ReportItem -> CreationTime")
                                    RecTime = MyItem.CreationTime
                                Else
                                    If bDebugMode = True Then dfile.WriteLine("ReportItem -> ReceivedTime")
                                    RecTime = MyItem.ReceivedTime
                                End If
                                ' A year above 2100 is not taken as a real date and is replaced by
                                ' CreationTime; Outlook reports an unset date with a far-future
                                ' year.
                                If Year(RecTime) > 2100 Then
                                    RecTime = MyItem.CreationTime
                                End If
                                On Error Resume Next
                                ' DateValue drops the time of day, so only the date goes into
                                ' ObjXDate; the full value reaches scripts separately through the
                                ' OutlookReceivedTime cookie.
                                sDate = DateValue(RecTime)
                                myObsalin.ObjXDate = sDate

                                ' Index fields are filled only when a mask was found, that is
                                ' OutlMask above 0. Mail, meeting and post items get sender and
                                ' recipients, reports get fixed values below, and other item types
                                ' get none.
                                If OutlMask > 0 Then
                                    If bDebugMode = True Then dfile.WriteLine("OutlMask > 0")
                                    ItemType = TypeName(MyItem)
                                    If bDebugMode = True Then dfile.WriteLine("TypeName=" & ItemType)
                                    If ItemType = "MailItem" Or ItemType = "MeetingItem" Or ItemType = "PostItem" Then
                                        If (myObsalin.Version >= 300350 And ELOproduct = "ELOprofessional") Or (ELOproduct = "ELOoffice" And myObsalin.Version > 500240) Then
                                            ' The option value minus one is the field index, so a
                                            ' value of 1 writes field 0, and 0 turns the sender
                                            ' field off. Older clients always write the sender to
                                            ' field 0.
                                            If myObsalin.QueryOption(4) > 0 Then
                                                myObsalin.SetObjAttrib(myObsalin.QueryOption(4) - 1, MyItem.SenderName)
                                            End If
                                        Else
                                            myObsalin.SetObjAttrib(0, MyItem.SenderName)
                                        End If
                                        If bDebugMode = True Then dfile.WriteLine("MaskFileSmtpSender=" & MaskFieldSmtpSender)
                                        ' MaskFieldSmtpSender holds a field number as text, which
                                        ' Val converts, so "3" writes the SMTP sender to field 3.
                                        ' An empty setting skips this step.
                                        If MaskFieldSmtpSender <> "" Then
                                            If bDebugMode = True Then dfile.WriteLine("SetObjAttrib MaskFieldSmtpSender")
                                            myObsalin.SetObjAttrib(Val(MaskFieldSmtpSender), GetSmtpAddressForSender(MyItem))
                                        End If

                                        ' Post items skip the recipient read and fall through into
                                        ' NoRecipients, so their recipient list becomes "No
                                        ' Recipients".
                                        If ItemType = "PostItem" Then
                                            ' Post items have no recipients
                                        Else
                                            If bDebugMode = True Then dfile.WriteLine("MyReci = MyItem.Recipients")
                                            ' A failure while reading Recipients jumps to
                                            ' NoRecipients; after a successful read, errors are
                                            ' skipped again.
                                            On Error GoTo NoRecipients
                                            MyReci = MyItem.Recipients
                                            If bDebugMode = True Then dfile.WriteLine("Recipients Object received")
                                            On Error Resume Next
                                            ReciList = ""
                                            ' Names are joined with "; ", so three recipients give
                                            ' "Ann; Bob; Carl". With zero recipients the list
                                            ' stays empty.
                                            For iReci = 1 To MyReci.Count
                                                If bDebugMode = True Then dfile.WriteLine("Recipients.Count=" & CStr(MyReci.Count))
                                                If iReci > 1 Then ReciList &= "; "
                                                ReciList = ReciList & MyReci(iReci).Name
                                            Next
                                            ' Apostrophes are removed from the joined names, so
                                            ' "O'Neil" is stored as "ONeil".
                                            ReciList = Replace(ReciList, "'", "")
                                            If MaskFieldSmtpRecipient <> "" Then
                                                If bDebugMode = True Then dfile.WriteLine("Get MaskFieldSmtpRecipient")
                                                ReciListSmtp = ""
                                                ReciListSmtp = GetSmtpAddressForRecipients(MyItem)
                                                If bDebugMode = True Then dfile.WriteLine("ReciListSmtp=" & ReciListSmtp)
                                                ' The SMTP addresses go to the field numbered by
                                                ' MaskFieldSmtpRecipient, cut to iMaskFieldLength
                                                ' characters like the name list.
                                                myObsalin.SetObjAttrib(Val(MaskFieldSmtpRecipient), VB.Left(ReciListSmtp, iMaskFieldLength))
                                            End If
                                            GoTo RecipientsDone
                                        End If
NoRecipients:
                                        If bDebugMode = True Then dfile.WriteLine("No Recipients received")
                                        ReciList = "No Recipients"
                                        On Error GoTo -1 ' ends the trapped error, so the next one is trapped too
                                        On Error Resume Next
RecipientsDone:
                                        ' Options 5 and 6 follow the same value-minus-one rule as
                                        ' option 4: option 5 places the recipient names, cut to
                                        ' iMaskFieldLength, and option 6 places the Outlook
                                        ' EntryId. Older clients write the names to field 1 and no
                                        ' EntryId.
                                        If (myObsalin.Version >= 300350 And ELOproduct = "ELOprofessional") Or (ELOproduct = "ELOoffice" And myObsalin.Version > 500240) Then
                                            If myObsalin.QueryOption(5) > 0 Then
                                                myObsalin.SetObjAttrib(myObsalin.QueryOption(5) - 1, VB.Left(ReciList, iMaskFieldLength))
                                                If bDebugMode = True Then dfile.WriteLine("Index string 1 = " & ReciList)
                                            End If
                                            If myObsalin.QueryOption(6) > 0 Then
                                                If bDebugMode = True Then dfile.WriteLine("Index string 2 = " & MyItem.EntryId)
                                                myObsalin.SetObjAttrib(myObsalin.QueryOption(6) - 1, MyItem.EntryId)
                                            End If
                                        Else
                                            If bDebugMode = True Then dfile.WriteLine("Old version, SetObjAttrib 1: " & ReciList)
                                            myObsalin.SetObjAttrib(1, VB.Left(ReciList, iMaskFieldLength))
                                        End If
                                    End If

                                    ' Reports have no sender, so field 0 gets the fixed text
                                    ' "Outlook Report", and the recipient field gets the current
                                    ' Outlook user's name. For a report this block is the only
                                    ' source of attributes.
                                    If ItemType = "ReportItem" Then
                                        If bDebugMode = True Then dfile.WriteLine("Sender=Outlook Report")
                                        myObsalin.SetObjAttrib(0, "Outlook Report")
                                        If (myObsalin.Version >= 300350 And ELOproduct = "ELOprofessional") Or (ELOproduct = "ELOoffice" And myObsalin.Version > 500240) Then
                                            If myObsalin.QueryOption(5) > 0 Then
                                                If bDebugMode = True Then dfile.WriteLine("Recipient=" & objNS.CurrentUser.Name)
                                                myObsalin.SetObjAttrib(myObsalin.QueryOption(5) - 1, objNS.CurrentUser.Name)
                                            End If
                                            If myObsalin.QueryOption(6) > 0 Then
                                                If bDebugMode = True Then dfile.WriteLine("Set Outlook EntryID")
                                                myObsalin.SetObjAttrib(myObsalin.QueryOption(6) - 1, MyItem.EntryId)
                                            End If
                                        End If
                                    End If
                                    If bDebugMode = True Then dfile.WriteLine("End set OBSALIN attribut")
                                End If

                                ' Print modes take the archived file from a group file in
                                ' sDruckTempPath instead of from SaveAs. Two TiffPrinter registry
                                ' values are switched, the code waits for the group file, and then
                                ' the values are restored.
                                If OutlMode = 5 Or OutlMode = 6 Or OutlMode = 7 Then
                                    If bDebugMode = True Then dfile.WriteLine("Print main document")
                                    sDevice = Space(400)
                                    ' GetProfileString reads the device entry of the [windows]
                                    ' section into a 400-character buffer; res is the number of
                                    ' characters copied.
                                    res = GetProfileString("windows", "device", vbNullString, sDevice, Len(sDevice))
                                    If bDebugMode = True Then dfile.WriteLine("Looking for grp file in " & sDruckTempPath)
                                    ' The current PrintGrpfile and PrintToArchive values are kept
                                    ' so they can be put back after the wait.
                                    PrintModeGrp = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\TiffPrinter", "PrintGrpfile")
                                    If bDebugMode = True Then dfile.WriteLine("GetKeyValue PrintModeGrp=" & PrintModeGrp)
                                    PrintMode = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\TiffPrinter", "PrintToArchive")
                                    If bDebugMode = True Then dfile.WriteLine("GetKeyValue PrintMode=" & PrintMode)
                                    If bDebugMode = True Then dfile.WriteLine("SetKeyValue PrintToArchive = 0")
                                    ' During the wait, PrintToArchive is forced to "0" and
                                    ' PrintGrpFile to "1".
                                    SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\TiffPrinter", "PrintToArchive", "0", REG_SZ)
                                    If bDebugMode = True Then dfile.WriteLine("SetKeyValue PrintGrpFile = 1")
                                    SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\TiffPrinter", "PrintGrpFile", "1", REG_SZ)
                                    ' Polls sDruckTempPath for the first *.grp file and passes it
                                    ' to GetPPS with the "Print Page Appended" section and the
                                    ' "Image File Name" key, which fills TempFileName. The loop
                                    ' leaves only once a group file exists and TempFileName is not
                                    ' empty. Between polls DoEvents is called 10001 times so the
                                    ' UI keeps responding.
                                    Do
                                        GrpFile = Dir(sDruckTempPath & "*.grp", FileAttribute.Normal)
                                        If GrpFile <> "" Then
                                            GrpFile = sDruckTempPath & GrpFile
                                            GetPPS(GrpFile, "Print Page Appended", "Image File Name", TempFileName)
                                        End If
                                        If TempFileName <> "" And GrpFile <> "" Then Exit Do
                                        For iWait = 0 To 10000
                                            System.Windows.Forms.Application.DoEvents()
                                        Next
                                    Loop
                                    ' Only a saved "1" turns PrintToArchive back on, and only a
                                    ' saved "0" resets PrintGrpFile; other saved values leave the
                                    ' forced settings in place.
                                    If PrintMode = "1" Then
                                        If bDebugMode = True Then dfile.WriteLine("SetKeyValue PrintToArchive = 1")
                                        SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\TiffPrinter", "PrintToArchive", "1", REG_SZ)
                                    End If
                                    If PrintModeGrp = "0" Then
                                        If bDebugMode = True Then dfile.WriteLine("SetKeyValue PrintGrpFile = 0")
                                        SetKeyValue(HKEY_CURRENT_USER, "Software\OBSALIN Digital\TiffPrinter", "PrintGrpFile", "0", REG_SZ)
                                    End If
                                End If

                                ' Branch for views above 1 without the destination dialog: each
                                ' file goes into the postbox, and a script may move it. Views of 1
                                ' or lower, and any run with QueryReg on, take the Else branch
                                ' further down.
                                If ObsalinView > 1 And Not QueryReg Then
                                    If bDebugMode = True Then dfile.WriteLine("OBSALINView > 3, QueryReg = false")
                                    If OutlMode <> 4 Then
                                        If bDebugMode = True Then dfile.WriteLine("OutlMode <> 4, try to start OBSALIN_OfficeMacro_Dest")
                                        If My.Forms.ConfigFrm.ObsalinObjTypeMail.CheckState = CheckState.Checked Then
                                            ' With ObsalinObjTypeMail checked, the document type is
                                            ' looked up as for a .msg file whatever the temp
                                            ' file's actual extension.
                                            myObsalin.ObjTypeEx = myObsalin.LookupDocType("x.msg", 254)
                                        Else
                                            ' The document type comes from the temp file's
                                            ' extension, as in "OutlookItem.msg" or
                                            ' "OutlookItem.txt".
                                            myObsalin.ObjTypeEx = myObsalin.LookupDocType(TempFileName, 254)
                                        End If
                                        If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 600178) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 800026000) Then
                                            If bDebugMode = True Then dfile.WriteLine("Try to get DocExtMask")
                                            If myObsalin.GetDocExtMask(TempFileName) <> -1 Then
                                                If bDebugMode = True Then dfile.WriteLine("DocExtMask found")
                                                myObsalin.ObjMaskNo = myObsalin.GetDocExtMask(TempFileName)
                                            End If
                                        End If
                                        ' The cookies are set before RunObsalinScript, so the script
                                        ' can read the mail's received time and the temp file
                                        ' path.
                                        myObsalin.SetCookie("OutlookReceivedTime", RecTime)
                                        myObsalin.SetCookie("OfficeFileName", TempFileName)
                                        ' ActionKey is cleared before every script run so a value
                                        ' left by an earlier run is not read as this script's
                                        ' answer. The same pattern is used before every
                                        ' RunObsalinScript call below.
                                        myObsalin.ActionKey = 0
                                        ' ObjInfo tells OBSALIN_OfficeMacro_Dest which stage is
                                        ' calling: 20 for the main item, 21 for an attachment
                                        ' going to the postbox, and 4 and 5 for the archive moves
                                        ' of the main item and of an attachment.
                                        myObsalin.ObjInfo = 20
                                        myObsalin.RunObsalinScript("OBSALIN_OfficeMacro_Dest")
                                        If bDebugMode = True Then dfile.WriteLine("Eloview > 1, Return from Script, ActionKey is " & Str(myObsalin.ActionKey))
                                        ' An ActionKey of -2 from the script skips this item:
                                        ' nothing is filed, and the item is not deleted.
                                        If myObsalin.ActionKey = -2 Then
                                            If bDebugMode = True Then dfile.WriteLine("ActionKey -2 -> goto next selection")
                                            Continue For
                                        End If
                                        bMoveToArchive = False
                                        ' A positive ActionKey is a target entry id. The item is
                                        ' moved there after it reaches the postbox; without it, no
                                        ' move happens in this branch.
                                        If myObsalin.ActionKey > 0 Then
                                            bMoveToArchive = True
                                            ObjId = myObsalin.ActionKey
                                        End If
                                        ' With ShowIndexForm checked, DoEditObject must return 1;
                                        ' otherwise the item is skipped without filing or
                                        ' deletion.
                                        If My.Forms.ConfigFrm.ShowIndexForm.CheckState Then
                                            If bDebugMode = True Then dfile.WriteLine("ShowIndexForm")
                                            If myObsalin.DoEditObject <> 1 Then
                                                If bDebugMode = True Then dfile.WriteLine("DoEditObject <> 1, goto next x")
                                                Continue For
                                            End If
                                        End If
                                        If bDebugMode = True Then dfile.WriteLine("AddPostboxFile " & TempFileName)
                                        ' AddPostboxFile returns 1 on success. Only then is the
                                        ' info message shown and, with the prefix option on, the
                                        ' subject prefixed and saved, so a later click skips this
                                        ' item.
                                        If myObsalin.AddPostboxFile(TempFileName) = 1 Then
                                            ShowInfoMsg("OBSALIN", ObjShortName, "")
                                            If My.Forms.ConfigFrm.cbSavedPrefix.CheckState Then
                                                With gobjCDO
                                                    MyItem.Subject = My.Forms.ConfigFrm.ArchivedPrefix.Text & " " & MyItem.Subject.ToString()
                                                    MyItem.Save()
                                                End With
                                            End If
                                        Else
                                            ' On failure the item is kept, and the message names
                                            ' both the temp file and GrpFile.
                                            bDelItem = False
                                            MsgBox(OL_ErrorMoveToMailbox & ": " & TempFileName & ", " & GrpFile, MsgBoxStyle.OkOnly, "OBSALIN")
                                        End If
                                        ' The move uses "#" followed by the id, so an ActionKey of
                                        ' 1234 gives "#1234"; an id of 0 is replaced by 1.
                                        If bMoveToArchive Then
                                            If ObjId = 0 Then ObjId = 1
                                            myObsalin.MoveToArchive("#" & CStr(ObjId))
                                        End If
                                        ' In print modes the image file and its group file are
                                        ' deleted after filing, so the next poll does not pick up
                                        ' the same group file again.
                                        If OutlMode = 5 Or OutlMode = 6 Or OutlMode = 7 Then
                                            If bDebugMode = True Then dfile.WriteLine("Print mode -> kill temp files")
                                            Kill(TempFileName)
                                            Kill(GrpFile)
                                        End If
                                    End If

                                    ' Modes 3, 4, 6 and 8 also file each attachment as its own
                                    ' postbox document; mode 4 files only these, because the
                                    ' main-item block above is skipped for it.
                                    If OutlMode = 3 Or OutlMode = 4 Or OutlMode = 6 Or OutlMode = 8 Then
                                        If bDebugMode = True Then dfile.WriteLine("OutlMode = 3,4,6,8 -> get attachments")
                                        MyAtts = MyItem.Attachments
                                        ' Attachments are walked with For Each. Inside the loop
                                        ' any error goes to NextAttachment1, and the handler is
                                        ' set again at the start of each pass.
                                        For Each MyAtt In MyAtts
                                            On Error GoTo NextAttachment1
                                            If bDebugMode = True Then dfile.WriteLine("Attachment type = " & MyAtt.Type)
                                            If MyAtt.Type = 6 Then
                                                ' OLE attachments are skipped
                                            Else
                                                If bDebugMode = True Then dfile.WriteLine("Looking for attachment extension " & MyAtt.filename)
                                                ' A name gets the fallback extension ".ukn" when it
                                                ' has no dot, or when more than 7 characters follow
                                                ' the last dot. For example, "report.pdf" has 3
                                                ' characters after the dot and is kept, while
                                                ' "notes" and "data.archivecopy" become "notes.ukn"
                                                ' and "data.archivecopy.ukn".
                                                If InStrRev(MyAtt.filename, ".") = 0 Then
                                                    AttFileName = MyAtt.filename & ".ukn"
                                                ElseIf Len(MyAtt.filename) - InStrRev(MyAtt.filename, ".") > 7 Then
                                                    AttFileName = MyAtt.filename & ".ukn"
                                                Else
                                                    AttFileName = MyAtt.filename
                                                End If
                                                ' The result of MakeFileName, prefixed with
                                                ' "OBSALIN_" inside TempPath, is the single path
                                                ' used to save, file and delete this attachment.
                                                AttFileName = MakeFileName(AttFileName)
                                                If bDebugMode = True Then dfile.WriteLine("SaveAsFile " & TempPath & "OBSALIN_" & AttFileName)
                                                If Dir(TempPath & "OBSALIN_" & AttFileName, vbReadOnly Or vbHidden) <> "" Then
                                                    If bDebugMode = True Then dfile.WriteLine("File: " & TempPath & "OBSALIN_" & AttFileName & " is readonly -> set to normal")
                                                    On Error Resume Next
                                                    If bDebugMode = True Then dfile.WriteLine("Try to reset attribut to normal")
                                                    SetAttr(TempPath & "OBSALIN_" & AttFileName, FileAttribute.Normal)
                                                    If bDebugMode = True Then dfile.WriteLine("Try to kill the file")
                                                    Kill(TempPath & "OBSALIN_" & AttFileName)
                                                    If bDebugMode = True Then dfile.WriteLine("File killed")
                                                    If Err.Number <> 0 Then
                                                        MsgBox(sErrDelete & ": " & TempPath & "OBSALIN_" & AttFileName)
                                                    End If
                                                    If bDebugMode = True Then dfile.WriteLine("No Error on killing -> goto next Attachment")
                                                    On Error GoTo NextAttachment1
                                                End If
                                                ' Saved as "OBSALIN_" plus the name in the temp folder.
                                                ' A read-only or hidden copy is set to normal so it
                                                ' can be deleted after filing.
                                                MyAtt.SaveAsFile(TempPath & "OBSALIN_" & AttFileName)
                                                If Dir(TempPath & "OBSALIN_" & AttFileName, vbReadOnly Or vbHidden) <> "" Then
                                                    If bDebugMode = True Then dfile.WriteLine("File: " & TempPath & "OBSALIN_" & AttFileName & " is readonly -> set to normal")
                                                    On Error Resume Next
                                                    If bDebugMode = True Then dfile.WriteLine("Try to reset attribut to normal")
                                                    SetAttr(TempPath & "OBSALIN_" & AttFileName, FileAttribute.Normal)
                                                    If bDebugMode = True Then dfile.WriteLine("Try to kill the file")
                                                    If bDebugMode = True Then dfile.WriteLine("File killed")
                                                    If Err.Number <> 0 Then
                                                        MsgBox(sErrSetAttrib & ": " & TempPath & "OBSALIN_" & AttFileName)
                                                    End If
                                                    If bDebugMode = True Then dfile.WriteLine("No Error on killing -> goto next Attachment")
                                                    On Error GoTo NextAttachment1
                                                End If
                                                ' Attachment documents are titled with the subject
                                                ' and the display name, as in "Offer ( price.xlsx
                                                ' )", optionally with "[A] " in front.
                                                myObsalin.ObjShort = MyItem.Subject.ToString() & " ( " & MyAtt.DisplayName.ToString() & " )"
                                                If My.Forms.ConfigFrm.ObjShortWithA.CheckState Then
                                                    myObsalin.ObjShort = "[A] " & myObsalin.ObjShort
                                                End If
                                                ' With the index form, the attachment is filed only
                                                ' if DoEditObject returns 1. Without it, filing is
                                                ' attempted without asking, and the type lookup
                                                ' needs client 1 at 400034 or client 2 at 600000.
                                                If My.Forms.ConfigFrm.ShowIndexForm.CheckState Then
                                                    myObsalin.ObjTypeEx = myObsalin.LookupDocType(AttFileName, 254)
                                                    If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 600178) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 800026000) Then
                                                        If bDebugMode = True Then dfile.WriteLine("Try to get DocExtMask")
                                                        If myObsalin.GetDocExtMask(AttFileName) <> -1 Then
                                                            If bDebugMode = True Then dfile.WriteLine("DocExtMask found")
                                                            myObsalin.ObjMaskNo = myObsalin.GetDocExtMask(AttFileName)
                                                        End If
                                                    End If
                                                    myObsalin.ActionKey = 0
                                                    myObsalin.ObjInfo = 21
                                                    myObsalin.RunObsalinScript("OBSALIN_OfficeMacro_Dest")
                                                    If myObsalin.DoEditObject = 1 Then
                                                        If myObsalin.AddPostboxFile(TempPath & "OBSALIN_" & AttFileName) <> 1 Then
                                                            bDelItem = False
                                                            MsgBox(OL_ErrorMoveToMailbox & ": " & TempFileName & ", " & GrpFile, MsgBoxStyle.OkOnly, "OBSALIN")
                                                        End If
                                                    End If
                                                Else
                                                    If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 400034) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 600000) Then
                                                        myObsalin.ObjTypeEx = myObsalin.LookupDocType(AttFileName, 254)
                                                    End If
                                                    If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 600178) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 800026000) Then
                                                        If bDebugMode = True Then dfile.WriteLine("Try to get DocExtMask")
                                                        If myObsalin.GetDocExtMask(AttFileName) <> -1 Then
                                                            If bDebugMode = True Then dfile.WriteLine("DocExtMask found")
                                                            myObsalin.ObjMaskNo = myObsalin.GetDocExtMask(AttFileName)
                                                        End If
                                                    End If
                                                    myObsalin.ActionKey = 0
                                                    myObsalin.ObjInfo = 21
                                                    myObsalin.RunObsalinScript("OBSALIN_OfficeMacro_Dest")
                                                    If myObsalin.AddPostboxFile(TempPath & "OBSALIN_" & AttFileName) = 1 Then
                                                        ShowInfoMsg("OBSALIN", MyItem.Subject, "Att: " & MyAtt.DisplayName)
                                                    Else
                                                        bDelItem = False
                                                        MsgBox(OL_ErrorMoveToMailbox & ": " & TempFileName & ", " & GrpFile, MsgBoxStyle.OkOnly, "OBSALIN")
                                                    End If
                                                End If
                                                ' The temp copy is deleted whatever the outcome; a
                                                ' Kill failure goes to NextAttachment1 like any
                                                ' other error in this loop.
                                                Kill(TempPath & "OBSALIN_" & AttFileName)
                                            End If
NextAttachment1:
                                            On Error GoTo -1 ' ends the trapped error, so the next one is trapped too
                                        Next
                                        On Error Resume Next
                                    End If
                                Else
                                    ' Reached with ObsalinView 1 or lower, or with QueryReg on.
                                    ' Here the main file goes to the postbox and is then moved to
                                    ' ObjId, the destination found above, unless OnlyMailbox is
                                    ' checked.
                                    If bDebugMode = True Then dfile.WriteLine("OBSALINView = 1")
                                    If OutlMode <> 4 Then
                                        If bDebugMode = True Then dfile.WriteLine("Mode <> 4, transfer main document")
                                        If My.Forms.ConfigFrm.ObsalinObjTypeMail.CheckState = CheckState.Checked Then
                                            myObsalin.ObjTypeEx = myObsalin.LookupDocType("x.msg", 254)
                                        Else
                                            myObsalin.ObjTypeEx = myObsalin.LookupDocType(TempFileName, 254)
                                        End If
                                        myObsalin.ActionKey = 0
                                        myObsalin.ObjInfo = 20
                                        If bDebugMode = True Then dfile.WriteLine("Try to run OfficeMacroDest")
                                        ' The script runs with ObjInfo 20, and as in the other
                                        ' branch an ActionKey of -2 skips the item; other
                                        ' ActionKey values are read only in the archive stage.
                                        myObsalin.RunObsalinScript("OBSALIN_OfficeMacro_Dest")
                                        If bDebugMode = True Then dfile.WriteLine("Return from Script, ActionKey is " & Str(myObsalin.ActionKey))
                                        If myObsalin.ActionKey = -2 Then
                                            If bDebugMode = True Then dfile.WriteLine("ActionKey -2 -> goto next selection")
                                            Continue For
                                        End If
                                        If bDebugMode = True Then dfile.WriteLine("OutlMode <> 4 ")
                                        If My.Forms.ConfigFrm.ShowIndexForm.CheckState Then
                                            If bDebugMode = True Then dfile.WriteLine("ShowIndexForm")
                                            If myObsalin.DoEditObject <> 1 Then
                                                If bDebugMode = True Then dfile.WriteLine("DoEditObject <> 1, next x")
                                                Continue For
                                            End If
                                        End If
                                        If bDebugMode = True Then dfile.WriteLine("AddPostbox File = " & TempFileName)
                                        ' res carries the postbox result into the checks below.
                                        ' With OnlyMailbox checked the info message appears now;
                                        ' otherwise it appears after the archive move.
                                        res = myObsalin.AddPostboxFile(TempFileName)
                                        If res = 1 And My.Forms.ConfigFrm.OnlyMailbox.CheckState = CheckState.Checked Then
                                            ShowInfoMsg("OBSALIN", ObjShortName, "")
                                        End If
                                        If res = 1 Then
                                            If My.Forms.ConfigFrm.cbSavedPrefix.CheckState Then
                                                If My.Forms.ConfigFrm.ArchivedPrefix.Text <> "" Then
                                                    With gobjCDO
                                                        MyItem.Subject = My.Forms.ConfigFrm.ArchivedPrefix.Text & " " & MyItem.Subject.ToString()
                                                        MyItem.Save()
                                                    End With
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' Mode 4 files no main document, so res is forced to 1 and
                                        ' only the attachment block further down runs.
                                        If bDebugMode = True Then dfile.WriteLine("No transfer main document, res = 1")
                                        res = 1
                                    End If

                                    ' A result below 1 keeps the mail; only a file in the postbox
                                    ' goes on to the transfer step.
                                    If res < 1 Then
                                        bDelItem = False
                                        Ret = MsgBox(OL_ErrorMoveToMailbox & ": " & TempFileName & ", " & GrpFile, MsgBoxStyle.OkOnly, "OBSALIN")
                                    Else
                                        If bDebugMode = True Then dfile.WriteLine("res > 0")
                                        ' The archive stage runs for every mode except 4 and needs
                                        ' OnlyMailbox unchecked; with OnlyMailbox checked, the
                                        ' file stays in the postbox.
                                        If OutlMode <> 4 Then
                                            If bDebugMode = True Then dfile.WriteLine("Start transfer to archive")
                                            If My.Forms.ConfigFrm.OnlyMailbox.CheckState = CheckState.Unchecked Then
                                                If bDebugMode = True Then dfile.WriteLine("OnlyMailbox = false -> MoveToArchive")
                                                myObsalin.SetCookie("OutlookReceivedTime", RecTime)
                                                myObsalin.SetCookie("OfficeFileName", TempFileName)
                                                myObsalin.ActionKey = 0
                                                iObjInfo = 4
                                                myObsalin.ObjInfo = iObjInfo
                                                ' With ObjInfo 4 the script can decide the target:
                                                ' -1 deletes the client's ActivePostFile and ends
                                                ' the whole run, a positive value becomes the target
                                                ' id, and 0 leaves the choice to
                                                ' OBSALIN_MAILBTNDEST.
                                                myObsalin.RunObsalinScript("OBSALIN_OfficeMacro_Dest")
                                                If myObsalin.ActionKey = -1 Then
                                                    If bDebugMode = True Then dfile.WriteLine("Actionkey from script = -1 -> Kill Postfile, Exit sub")
                                                    Kill(myObsalin.ActivePostFile)
                                                    GoTo EXIT_SUB
                                                End If
                                                If myObsalin.ActionKey > 0 Then
                                                    If bDebugMode = True Then dfile.WriteLine("Actionkey > 0")
                                                    ' A positive ActionKey is accepted only if the
                                                    ' script left ObjInfo at the value passed in;
                                                    ' otherwise the run stops with an error message.
                                                    If myObsalin.ObjInfo <> iObjInfo Then
                                                        MsgBox("Error in script OBSALIN_OfficeMacro_Dest")
                                                        GoTo EXIT_SUB
                                                    End If
                                                    ObjId = myObsalin.ActionKey
                                                End If
                                                If myObsalin.ActionKey = 0 Then
                                                    ' ScriptActionKey passes the current target id into
                                                    ' OBSALIN_MAILBTNDEST and is reset to 0 afterwards, so
                                                    ' later script runs do not see a stale target.
                                                    myObsalin.ScriptActionKey = ObjId
                                                    myObsalin.RunObsalinScript("OBSALIN_MAILBTNDEST")
                                                    myObsalin.ScriptActionKey = 0
                                                    If myObsalin.ActionKey > 0 Then
                                                        ObjId = myObsalin.ActionKey
                                                        If bDebugMode = True Then dfile.WriteLine("Script OBSALIN_MAILBTNDEST found, ObjId = " & Str(ObjId))
                                                    End If
                                                End If
                                                ' -1 from OBSALIN_MAILBTNDEST drops the postbox file and
                                                ' sets res to 0, so the mail is kept, and no move,
                                                ' prefix or archived property follows.
                                                If myObsalin.ActionKey = -1 Then
                                                    Kill(myObsalin.ActivePostFile)
                                                    res = 0
                                                Else
                                                    If bDebugMode = True Then dfile.WriteLine("Add empty Postfile ")
                                                    ' In both archive-stage paths an empty
                                                    ' AddPostboxFile call comes right before
                                                    ' MoveToArchive.
                                                    myObsalin.AddPostboxFile("")
                                                    If bDebugMode = True Then dfile.WriteLine("Move to archive, id = " & CStr(ObjId))
                                                    If ObjId = 0 Then ObjId = 1
                                                    ' The result of MoveToArchive replaces res, so a
                                                    ' value below 1 reaches the failure message further
                                                    ' down and keeps the item.
                                                    res = myObsalin.MoveToArchive("#" & CStr(ObjId))
                                                End If
                                                ' The ObsalinArchived named property is written in the
                                                ' PS_PUBLIC_STRINGS set as "0~" & GetTimeStr() & "~"
                                                ' & the entry's GUID. It is written only when the
                                                ' prefix option is on, the prefix is not empty and
                                                ' WriteFieldObsalinArchived is "1".
                                                If res > 0 Then
                                                    If My.Forms.ConfigFrm.cbSavedPrefix.CheckState Then
                                                        If My.Forms.ConfigFrm.ArchivedPrefix.Text <> "" Then
                                                            If WriteFieldObsalinArchived = "1" Then
                                                                If bDebugMode = True Then dfile.WriteLine("Try to write ELOarchived field for save button")
                                                                On Error Resume Next
                                                                If bDebugMode = True Then dfile.WriteLine("Write field ObsalinArchived")
                                                                ' GetEntryId(-2) is read after the move, the same
                                                                ' call used for GotoId and for linking attachments;
                                                                ' GetGuidFromObj turns that id into the GUID written
                                                                ' into the property value.
                                                                ID = myObsalin.GetEntryId(-2)
                                                                sValue = myObsalin.GetGuidFromObj(ID)
                                                                If bDebugMode = True Then dfile.WriteLine("Obsalin guid=" & sValue)
                                                                PropName = "http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/ObsalinArchived"
                                                                PropValue = "0~" & GetTimeStr() & "~" & sValue
                                                                ' SetProperty writes the named property on the
                                                                ' Outlook item, and Save is needed to keep it.
                                                                oPA = MyItem.PropertyAccessor
                                                                oPA.SetProperty(PropName, PropValue)
                                                                If bDebugMode = True Then dfile.WriteLine("Written: " & PropValue)
                                                                MyItem.Save()
                                                                If bDebugMode = True Then dfile.WriteLine("Data updated")
                                                            End If
                                                        End If
                                                    End If
                                                    ' OBSALIN_VBA_ARCHIVED runs after every main-item
                                                    ' move with a positive result, whether or not the
                                                    ' property was written.
                                                    myObsalin.RunObsalinScript("OBSALIN_VBA_ARCHIVED")
                                                    ' With GotoId checked, the client jumps to the id
                                                    ' returned by GetEntryId(-2) after the move.
                                                    If My.Forms.ConfigFrm.GotoId.CheckState = CheckState.Checked Then
                                                        If bDebugMode = True Then dfile.WriteLine("Transfer ok, goto id")
                                                        NewObjId = myObsalin.GetEntryId(-2)
                                                        myObsalin.GotoId(NewObjId)
                                                    End If
                                                    ShowInfoMsg("OBSALIN", ObjShortName, "")
                                                End If
                                            End If
                                            ' NewObjId is read again, outside the success check;
                                            ' the attachment links further down use it as the
                                            ' parent document.
                                            NewObjId = myObsalin.GetEntryId(-2)
                                            If OutlMode = 5 Or OutlMode = 6 Or OutlMode = 7 Then
                                                Kill(TempFileName)
                                                Kill(GrpFile)
                                            End If
                                        Else
                                            ' Mode 4 reaches this line with res already 1; setting
                                            ' it again lets the attachment stage below run.
                                            res = 1
                                        End If

                                        ' A result below 1 from MoveToArchive, or a dropped postbox
                                        ' file, keeps the mail and stops its attachment handling.
                                        If res < 1 Then
                                            bDelItem = False
                                            MsgBox(OL_TransferToArchive, MsgBoxStyle.OkOnly, "OBSALIN")
                                        Else
                                            ' Modes 2, 7 and 9 insert attachments into the
                                            ' archived main document instead of filing them
                                            ' separately. This needs OnlyMailbox unchecked, since
                                            ' MainDocId comes from GetEntryId(-2) after the move.
                                            If OutlMode = 2 Or OutlMode = 7 Or OutlMode = 9 Then
                                                If bDebugMode = True Then dfile.WriteLine("OutlMode = 2 or 7 or 9")
                                                If My.Forms.ConfigFrm.OnlyMailbox.CheckState = CheckState.Unchecked Then
                                                    If bDebugMode = True Then dfile.WriteLine("GetEntryId -2")
                                                    MainDocId = myObsalin.GetEntryId(-2)
                                                    If bDebugMode = True Then dfile.WriteLine("Return from entry id")
                                                    If bDebugMode = True Then dfile.WriteLine("Try to get attachment object")
                                                    MyAtts = MyItem.Attachments
                                                    If bDebugMode = True Then dfile.WriteLine("Attachment object ok")
                                                    ' AttNo numbers the inserted attachments from 1
                                                    ' upward. It goes up only after an insert call, so
                                                    ' skipped OLE attachments, and errors that jump to
                                                    ' NextAttachment2, use no number.
                                                    AttNo = 1
                                                    For Each MyAtt In MyAtts
                                                        On Error GoTo NextAttachment2
                                                        If bDebugMode = True Then dfile.WriteLine("Attachment type = " & MyAtt.Type)
                                                        If MyAtt.Type = 6 Then
                                                            ' OLE attachments are skipped
                                                        Else
                                                            If bDebugMode = True Then dfile.WriteLine("Looking for attachment extension " & MyAtt.filename)
                                                            If InStrRev(MyAtt.filename, ".") = 0 Then
                                                                AttFileName = MyAtt.filename & ".ukn"
                                                            ElseIf Len(MyAtt.filename) - InStrRev(MyAtt.filename, ".") > 7 Then
                                                                AttFileName = MyAtt.filename & ".ukn"
                                                            Else
                                                                AttFileName = MyAtt.filename
                                                            End If
                                                            AttFileName = MakeFileName(AttFileName)
                                                            If bDebugMode = True Then dfile.WriteLine("SaveAsFile " & TempPath & "OBSALIN_" & AttFileName)
                                                            If Dir(TempPath & "OBSALIN_" & AttFileName, vbReadOnly Or vbHidden) <> "" Then
                                                                If bDebugMode = True Then dfile.WriteLine("File: " & TempPath & "OBSALIN_" & AttFileName & " is readonly -> set to normal")
                                                                On Error Resume Next
                                                                SetAttr(TempPath & "OBSALIN_" & AttFileName, FileAttribute.Normal)
                                                                Kill(TempPath & "OBSALIN_" & AttFileName)
                                                                If Err.Number <> 0 Then
                                                                    MsgBox(sErrDelete & ": " & TempPath & "OBSALIN_" & AttFileName)
                                                                End If
                                                                On Error GoTo NextAttachment2
                                                            End If
                                                            MyAtt.SaveAsFile(TempPath & "OBSALIN_" & AttFileName)
                                                            If Dir(TempPath & "OBSALIN_" & AttFileName, vbReadOnly Or vbHidden) <> "" Then
                                                                If bDebugMode = True Then dfile.WriteLine("File: " & TempPath & "OBSALIN_" & AttFileName & " is readonly -> set to normal")
                                                                On Error Resume Next
                                                                SetAttr(TempPath & "OBSALIN_" & AttFileName, FileAttribute.Normal)
                                                                If Err.Number <> 0 Then
                                                                    MsgBox(sErrSetAttrib & ": " & TempPath & "OBSALIN_" & AttFileName)
                                                                End If
                                                                On Error GoTo NextAttachment2
                                                            End If
                                                            ' Older clients use InsertDocAttachment, without
                                                            ' display name and number; newer ones use
                                                            ' InsertDocAttachmentEx. A return value of 1 shows
                                                            ' the info message.
                                                            If (myObsalin.Version < 300175 And ELOproduct = "ELOprofessional") Or (ELOproduct = "ELOoffice" And myObsalin.Version < 500000) Then
                                                                If myObsalin.InsertDocAttachment(MainDocId, TempPath & "OBSALIN_" & AttFileName) = 1 Then
                                                                    ShowInfoMsg("OBSALIN", ObjShortName, "Att: " & MyAtt.DisplayName)
                                                                End If
                                                            Else
                                                                If myObsalin.InsertDocAttachmentEx(MainDocId, TempPath & "OBSALIN_" & AttFileName, MyAtt.DisplayName, AttNo) = 1 Then
                                                                    ShowInfoMsg("OBSALIN", ObjShortName, "Att: " & MyAtt.DisplayName)
                                                                End If
                                                            End If
                                                            AttNo = AttNo + 1
                                                        End If
NextAttachment2:
                                                        On Error GoTo -1 ' ends the trapped error, so the next one is trapped too
                                                    Next
                                                    On Error Resume Next
                                                End If
                                            End If

                                            ' Modes 3, 4, 6 and 8 file every attachment as a
                                            ' separate document and, after moving it to the
                                            ' archive, link it to NewObjId.
                                            If OutlMode = 3 Or OutlMode = 4 Or OutlMode = 6 Or OutlMode = 8 Then
                                                If bDebugMode = True Then dfile.WriteLine("OutlMode = 3,4,6,8 take attachment file")
                                                MyAtts = MyItem.Attachments
                                                ' The base name is read once, before the loop,
                                                ' because ObjShort is overwritten with "base (
                                                ' display )" for each attachment; reading it inside
                                                ' the loop would nest the names.
                                                ObjShortName = myObsalin.ObjShort
                                                For Each MyAtt In MyAtts
                                                    On Error GoTo NextAttachment3
                                                    If bDebugMode = True Then dfile.WriteLine("Take attachments")
                                                    If bDebugMode = True Then dfile.WriteLine("Attachment type = " & MyAtt.Type)
                                                    If MyAtt.Type = 6 Then
                                                        ' OLE attachments are skipped
                                                    Else
                                                        If bDebugMode = True Then dfile.WriteLine("Looking for attachment extension " & MyAtt.filename)
                                                        If InStrRev(MyAtt.filename, ".") = 0 Then
                                                            AttFileName = MyAtt.filename & ".ukn"
                                                            If bDebugMode = True Then dfile.WriteLine("No dot found -> AttFileName=" & AttFileName)
                                                        ElseIf Len(MyAtt.filename) - InStrRev(MyAtt.filename, ".") > 7 Then
                                                            AttFileName = MyAtt.filename & ".ukn"
                                                            If bDebugMode = True Then dfile.WriteLine("Dot found more than 7 characters from the right -> AttFileName=" & AttFileName)
                                                        Else
                                                            AttFileName = MyAtt.filename
                                                            If bDebugMode = True Then dfile.WriteLine("Extension found -> AttFileName=" & AttFileName)
                                                        End If
                                                        AttFileName = MakeFileName(AttFileName)
                                                        If bDebugMode = True Then dfile.WriteLine("Looking for existing file in the directory")
                                                        If Dir(TempPath & "OBSALIN_" & AttFileName, vbReadOnly Or vbHidden) <> "" Then
                                                            If bDebugMode = True Then dfile.WriteLine("File: " & TempPath & "OBSALIN_" & AttFileName & " is readonly -> set to normal")
                                                            On Error Resume Next
                                                            SetAttr(TempPath & "OBSALIN_" & AttFileName, FileAttribute.Normal)
                                                            Kill(TempPath & "OBSALIN_" & AttFileName)
                                                            If Err.Number <> 0 Then
                                                                MsgBox(sErrDelete & ": " & TempPath & "OBSALIN_" & AttFileName)
                                                            End If
                                                            On Error GoTo NextAttachment3
                                                        End If
                                                        If bDebugMode = True Then dfile.WriteLine("SaveAsFile " & TempPath & "OBSALIN_" & AttFileName)
                                                        MyAtt.SaveAsFile(TempPath & "OBSALIN_" & AttFileName)
                                                        If bDebugMode = True Then dfile.WriteLine("Attachment saved")
                                                        If Dir(TempPath & "OBSALIN_" & AttFileName, vbReadOnly Or vbHidden) <> "" Then
                                                            If bDebugMode = True Then dfile.WriteLine("File: " & TempPath & "OBSALIN_" & AttFileName & " is readonly -> set to normal")
                                                            On Error Resume Next
                                                            SetAttr(TempPath & "OBSALIN_" & AttFileName, FileAttribute.Normal)
                                                            If Err.Number <> 0 Then
                                                                MsgBox(sErrSetAttrib & ": " & TempPath & "OBSALIN_" & AttFileName)
                                                            End If
                                                            If bDebugMode = True Then dfile.WriteLine("Readonly flag set")
                                                            On Error GoTo NextAttachment3
                                                        End If
                                                        If bDebugMode = True Then dfile.WriteLine("Prepare OBSALIN object")
                                                        ' PrepareObjectEx(-2, 254, OutlMask) starts each
                                                        ' attachment document with the item's mask;
                                                        ' ObjMaskNo may then be replaced by the mask
                                                        ' GetDocExtMask returns.
                                                        myObsalin.PrepareObjectEx(-2, 254, OutlMask)
                                                        myObsalin.ObjShort = ObjShortName.ToString() & " ( " & MyAtt.DisplayName.ToString() & " )"
                                                        If My.Forms.ConfigFrm.ShowIndexForm.CheckState Then
                                                            If bDebugMode = True Then dfile.WriteLine("ShowIndexForm = true")
                                                            myObsalin.ObjTypeEx = myObsalin.LookupDocType(AttFileName, 254)
                                                            If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 600178) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 800026000) Then
                                                                If bDebugMode = True Then dfile.WriteLine("Try to get DocExtMask")
                                                                If myObsalin.GetDocExtMask(AttFileName) <> -1 Then
                                                                    If bDebugMode = True Then dfile.WriteLine("DocExtMask found")
                                                                    myObsalin.ObjMaskNo = myObsalin.GetDocExtMask(AttFileName)
                                                                End If
                                                            End If
                                                            myObsalin.ActionKey = 0
                                                            myObsalin.ObjInfo = 21
                                                            myObsalin.RunObsalinScript("OBSALIN_OfficeMacro_Dest")
                                                            ' DoEditObject must return 1 for the attachment to
                                                            ' be filed; any other result goes on to the next
                                                            ' attachment without filing.
                                                            If myObsalin.DoEditObject = 1 Then
                                                                If bDebugMode = True Then dfile.WriteLine("Return from DoEditObject, AddPostboxFile next")
                                                                ' A failed postbox transfer keeps the mail item and
                                                                ' jumps to the next attachment, so no archive move
                                                                ' follows for this one.
                                                                If myObsalin.AddPostboxFile(TempPath & "OBSALIN_" & AttFileName) <> 1 Then
                                                                    MsgBox(OL_ErrorMoveToMailbox & ": " & TempFileName & ", " & GrpFile, MsgBoxStyle.OkOnly, "OBSALIN")
                                                                    bDelItem = False
                                                                    GoTo NextAttachment3
                                                                End If
                                                                If bDebugMode = True Then dfile.WriteLine("Add Postbox ok")
                                                                On Error Resume Next
                                                                If bDebugMode = True Then dfile.WriteLine("Set file attr normal")
                                                                SetAttr(TempPath & "OBSALIN_" & AttFileName, FileAttribute.Normal)
                                                                If bDebugMode = True Then dfile.WriteLine("Kill file")
                                                                Kill(TempPath & "OBSALIN_" & AttFileName)
                                                                If Err.Number <> 0 Then
                                                                    MsgBox(sErrDelete & ": " & TempPath & "OBSALIN_" & AttFileName)
                                                                End If
                                                                Err.Clear()
                                                                If bDebugMode = True Then dfile.WriteLine("file killed")
                                                                On Error GoTo NextAttachment3
                                                            Else
                                                                GoTo NextAttachment3
                                                            End If
                                                        Else
                                                            If bDebugMode = True Then dfile.WriteLine("ShowIndexForm = false")
                                                            If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 400034) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 600000) Then
                                                                myObsalin.ObjTypeEx = myObsalin.LookupDocType(AttFileName, 254)
                                                            End If
                                                            myObsalin.ActionKey = 0
                                                            If (ELOproduct = "ELOprofessional" And myObsalin.Version >= 600178) Or (ELOproduct = "ELOoffice" And myObsalin.Version >= 800026000) Then
                                                                If bDebugMode = True Then dfile.WriteLine("Try to get DocExtMask")
                                                                If myObsalin.GetDocExtMask(AttFileName) <> -1 Then
                                                                    If bDebugMode = True Then dfile.WriteLine("DocExtMask found")
                                                                    myObsalin.ObjMaskNo = myObsalin.GetDocExtMask(AttFileName)
                                                                End If
                                                            End If
                                                            myObsalin.ObjInfo = 21
                                                            myObsalin.RunObsalinScript("OBSALIN_OfficeMacro_Dest")
                                                            If bDebugMode = True Then dfile.WriteLine("Add Post file without form")
                                                            ' Without the index form the file is filed without
                                                            ' asking. On success the temp copy is removed; on
                                                            ' failure the item is kept and the next attachment
                                                            ' follows.
                                                            If myObsalin.AddPostboxFile(TempPath & "OBSALIN_" & AttFileName) = 1 Then
                                                                If bDebugMode = True Then dfile.WriteLine("Post file added")
                                                                If My.Forms.ConfigFrm.OnlyMailbox.CheckState = CheckState.Checked Then
                                                                    ShowInfoMsg("OBSALIN", ObjShortName, "Att: " & MyAtt.DisplayName)
                                                                End If
                                                                If bDebugMode = True Then dfile.WriteLine("Kill temp file")
                                                                Kill(TempPath & "OBSALIN_" & AttFileName)
                                                                If bDebugMode = True Then dfile.WriteLine("Temp file killed")
                                                            Else
                                                                MsgBox(OL_ErrorMoveToMailbox & ": " & TempPath & "OBSALIN_" & AttFileName, MsgBoxStyle.OkOnly, "OBSALIN")
                                                                bDelItem = False
                                                                GoTo NextAttachment3
                                                            End If
                                                        End If

                                                        ' Each attachment in the postbox then goes through
                                                        ' the same script sequence as the main item, with
                                                        ' ObjInfo 5 and the attachment's own path in
                                                        ' OfficeFileName.
                                                        If My.Forms.ConfigFrm.OnlyMailbox.CheckState = CheckState.Unchecked Then
                                                            If bDebugMode = True Then dfile.WriteLine("OnlyMailBox = 0")
                                                            myObsalin.SetCookie("OutlookReceivedTime", RecTime)
                                                            If bDebugMode = True Then dfile.WriteLine("Set Cookie")
                                                            myObsalin.SetCookie("OfficeFileName", TempPath & "OBSALIN_" & AttFileName)
                                                            myObsalin.ActionKey = 0
                                                            iObjInfo = 5
                                                            myObsalin.ObjInfo = iObjInfo
                                                            If bDebugMode = True Then dfile.WriteLine("Run script OBSALIN_OfficeMacro_Dest")
                                                            myObsalin.RunObsalinScript("OBSALIN_OfficeMacro_Dest")
                                                            ' A -1 here deletes the active post file and ends
                                                            ' the whole run, so later attachments and items are
                                                            ' not processed.
                                                            If myObsalin.ActionKey = -1 Then
                                                                If bDebugMode = True Then dfile.WriteLine("ActionKey = -1, kill Postfile")
                                                                Kill(myObsalin.ActivePostFile)
                                                                GoTo EXIT_SUB
                                                            End If
                                                            If myObsalin.ActionKey > 0 Then
                                                                If myObsalin.ObjInfo <> iObjInfo Then
                                                                    MsgBox("Error in script OBSALIN_OfficeMacro_Dest")
                                                                    GoTo EXIT_SUB
                                                                End If
                                                                ObjId = myObsalin.ActionKey
                                                            End If
                                                            If myObsalin.ActionKey = 0 Then
                                                                myObsalin.ScriptActionKey = ObjId
                                                                myObsalin.RunObsalinScript("OBSALIN_MAILBTNDEST")
                                                                myObsalin.ScriptActionKey = 0
                                                                If myObsalin.ActionKey > 0 Then
                                                                    ObjId = myObsalin.ActionKey
                                                                    If bDebugMode = True Then dfile.WriteLine("Script OBSALIN_MAILBTNDEST found, ObjId = " & Str(ObjId))
                                                                End If
                                                            End If
                                                            If myObsalin.ActionKey = -1 Then
                                                                Kill(myObsalin.ActivePostFile)
                                                            Else
                                                                If bDebugMode = True Then dfile.WriteLine("Add empty postbox file ")
                                                                myObsalin.AddPostboxFile("")
                                                                If bDebugMode = True Then dfile.WriteLine("MoveToArchive")
                                                                ' A move result other than 1 deletes the active post
                                                                ' file, keeps the item and goes on with the next
                                                                ' attachment.
                                                                If myObsalin.MoveToArchive("#" & CStr(ObjId)) = 1 Then
                                                                    If bDebugMode = True Then dfile.WriteLine("Moved to archive ok")
                                                                    ShowInfoMsg("OBSALIN", ObjShortName, "Att: " & MyAtt.DisplayName)
                                                                Else
                                                                    bDelItem = False
                                                                    Kill(myObsalin.ActivePostFile)
                                                                    GoTo NextAttachment3
                                                                End If
                                                                If bDebugMode = True Then dfile.WriteLine("MoveToArchive finished")
                                                                ' The new attachment document's id comes from
                                                                ' GetEntryId(-2) and is linked to NewObjId, which
                                                                ' was read after the main document's move.
                                                                AttDocId = myObsalin.GetEntryId(-2)
                                                                If bDebugMode = True Then dfile.WriteLine("Add link")
                                                                res = myObsalin.AddLink(NewObjId, AttDocId)
                                                            End If
                                                        End If
                                                    End If
NextAttachment3:
                                                    On Error GoTo -1 ' ends the trapped error, so the next one is trapped too
                                                Next
                                                On Error Resume Next
                                            End If
                                        End If
                                    End If
                                End If

                                ' An item is deleted only if no step cleared bDelItem and
                                ' DeleteSavedDocuments is checked. Mode 4 asks first; all other
                                ' modes delete without asking.
                                If bDelItem Then
                                    If My.Forms.ConfigFrm.DeleteSavedDocuments.CheckState Then
                                        If OutlMode = 4 Then
                                            If MsgBox(MyItem.Subject & vbCrLf & vbCrLf & OL_AskToDelete, MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground, OL_ObsalinArchiveTransfer) = MsgBoxResult.Yes Then
                                                MyItem.Delete()
                                            End If
                                        Else
                                            MyItem.Delete()
                                        End If
                                    End If
                                End If
                            Next

                            If OutlMode = 5 Or OutlMode = 6 Or OutlMode = 7 Then
                                If bDebugMode = True Then dfile.WriteLine("StartSetDefaultPrinter")
                            End If
                            ' View 3 gets one ClickOn("ReloadPL") after all items are done, not
                            ' one per item.
                            If ObsalinView = 3 Then
                                If bDebugMode = True Then dfile.WriteLine("ClickOn ReloadPL")
                                myObsalin.ClickOn("ReloadPL")
                            End If
                            ' Jumps over ErrorSelCount, so the normal path restores the lock time
                            ' only at EXIT_SUB.
                            GoTo EXIT_SUB

' Reached only when reading the selection count failed. The lock time is restored here, and once
' more at EXIT_SUB after control falls through.
ErrorSelCount:
                            OldLockTime = ChangeLockTime(LockTime, 1)
                            Ret = MsgBox(OL_TransferToArchive, MsgBoxStyle.OkOnly, "OBSALIN")
                        End If
                    Else
                        ' Without an explorer the lock time was never changed, so END_FUNCTION
                        ' skips the restore.
                        GoTo END_FUNCTION
                    End If
                End If
            End If
        End If

' Common exit for every path after the explorer check, including early exits taken before the lock
' time changed; setting it to LockTime there leaves it as configured.
EXIT_SUB:
        If bDebugMode = True Then dfile.WriteLine("EXIT_SUB, reset LocktimeOut, value = " & Str(LockTime))
        OldLockTime = ChangeLockTime(LockTime, 1)
' Only the path with no explorer jumps straight here.
END_FUNCTION:
        If bDebugMode = True Then dfile.WriteLine("End function ArchiveButtonClick")

    End Sub

End Class
