' Helpers used when filing Outlook items: a compact local timestamp, a file-name cleaner, a
' per-character code-page pass, a routine that finds or builds a destination index path through
' the myObsalin object, a delimiter counter that gives path depth, and a timed notice window.
' CreateDestParent reads targets from ConfigFrm and the current Explorer selection, walks the path
' level by level creating missing entries, then finds or creates the final entry and returns its
' id or a negative code. It shares class state: bDebugMode and dfile for tracing, OwnReg and
' ContactMask for the final entry, objNS and objExpl for Outlook.
Option Strict Off
Option Explicit On

Imports stdole
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

Partial Public Class Outladdin

    ''' <summary>
    ''' Layout for a Win32 version record; the 128-character CSD field is marshalled inline as a
    ''' fixed array so the structure size matches the native one.
    ''' </summary>
    Private Structure OSVERSIONINFO
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformID As Integer
        <VBFixedString(128), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> _
        Public szCSDVersion() As Char
    End Structure


    ''' <summary>
    ''' Mirrors the Win32 SYSTEMTIME layout of eight 16-bit fields, filled by GetLocalTime in
    ''' GetTimeStr.
    ''' </summary>
    Private Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure

    ''' <summary>
    ''' Builds year, month, day, hour, minute, second with no separators; every part after the year
    ''' is padded to two digits, so month 3 gives "03" while hour 14 stays "14".
    ''' </summary>
    Public Function GetTimeStr() As String
        Dim tTime As SYSTEMTIME
        GetLocalTime(tTime)

        ' Assigning the Short year to the String result turns it into text, so the later +
        ' operators join strings instead of adding numbers.
        GetTimeStr = tTime.wYear
        Dim MyTimePart As String = CStr(tTime.wMonth)
        If Len(MyTimePart) = 1 Then MyTimePart = "0" & MyTimePart
        GetTimeStr = GetTimeStr + MyTimePart
        MyTimePart = CStr(tTime.wDay)
        If Len(MyTimePart) = 1 Then MyTimePart = "0" & MyTimePart
        GetTimeStr = GetTimeStr + MyTimePart
        MyTimePart = CStr(tTime.wHour)
        If Len(MyTimePart) = 1 Then MyTimePart = "0" & MyTimePart
        GetTimeStr = GetTimeStr + MyTimePart

        MyTimePart = CStr(tTime.wMinute)
        If Len(MyTimePart) = 1 Then MyTimePart = "0" & MyTimePart
        GetTimeStr = GetTimeStr + MyTimePart
        MyTimePart = CStr(tTime.wSecond)
        If Len(MyTimePart) = 1 Then MyTimePart = "0" & MyTimePart
        GetTimeStr = GetTimeStr + MyTimePart

    End Function

    ''' <summary>
    ''' sName is ByRef, so the caller's variable is overwritten with the cleaned name as well as
    ''' being returned.
    ''' </summary>
    Public Function MakeFileName(ByRef sName)

        ' The code-page pass runs before the replacements, so any character it turns into a
        ' reserved one is still replaced below.
        sName = UnicodeToAscii(sName)
        sName = Replace(sName, "/", "_")
        sName = Replace(sName, "\", "_")
        sName = Replace(sName, ":", "_")
        sName = Replace(sName, "<", "_")
        sName = Replace(sName, ">", "_")
        sName = Replace(sName, "*", "_")
        ' Question marks become X; the other reserved file-name characters here become
        ' underscores.
        sName = Replace(sName, "?", "X")
        sName = Replace(sName, Chr(34), "_")
        sName = Replace(sName, "|", "_")
        MakeFileName = sName

    End Function

    ''' <summary>
    ''' Asc gives each character's code in the current ANSI code page and Chr turns that code back
    ''' into a character, so the result keeps only what survives that round trip.
    ''' </summary>
    Function UnicodeToAscii(ByRef pstrUnicode)

        Dim intCount As Short
        ' Input longer than 32767 characters does not fit this Short.
        Dim LengthStrUnicode As Short
        Dim bstrAscii As String
        Dim strTmp As String

        bstrAscii = "" 'set initial values
        LengthStrUnicode = Len(pstrUnicode)

        For intCount = 1 To LengthStrUnicode
            strTmp = Asc(Mid(pstrUnicode, intCount, 1))
            bstrAscii = bstrAscii & Chr(CInt(strTmp))
        Next intCount

        UnicodeToAscii = bstrAscii

    End Function

    ''' <summary>
    ''' Returns the id of the final destination entry, -1 when an existing entry at that path is a
    ''' document (type 254 or above), or -99 when creating the final entry fails.
    ''' </summary>
    Private Function CreateDestParent(ByRef myObsalin, ByRef myObsalinDest, ByRef myObsalinName)
        If bDebugMode Then dfile.WriteLine("Function CreateDestParent")
        Dim myDocId As Object
        Dim mySearchDest As Object
        Dim myLevel, mySearchId, myTmp As Object
        Dim myTmpMaskNo As String
        Dim myDestPath As String
        Dim myDestSplit As Object
        Dim myNewMaskNo As Object
        Dim myObjTypeEx As Integer
        Dim myDelim As String

        ' Quote and angle brackets are stripped because the name becomes an index entry and its
        ' first letter may become a path level.
        myObsalinDest = Replace(myObsalinDest, Chr(34), "")
        myObsalinDest = Replace(myObsalinDest, "<", "")
        myObsalinDest = Replace(myObsalinDest, ">", "")

        myDelim = myObsalin.LookupDelimiter
        If bAutoSaveBtnClicked Then
            ' When the selected item's parent folder has the same name as the default Sent Mail
            ' folder, the sent-items target is used.
            If objNS.GetDefaultFolder(OlDefaultFolders.olFolderSentMail).Name = objExpl.Selection(1).Parent.Name Then
                myDestPath = Replace(ConfigFrm.AutoSaveBtnTargetSended.Text, ";", myDelim)
            Else
                myDestPath = Replace(ConfigFrm.AutoSaveBtnTarget.Text, ";", myDelim)
            End If
        Else
            myDestPath = Replace(ConfigFrm.AutoSendTarget.Text, ";", myDelim)
        End If
        ' Semicolons in the configured target already became delimiters; with "\" as delimiter,
        ' "A;B" becomes "\A\B", then optionally gains the name and the destination's first letter.
        myDestPath = myDelim & myDestPath
        If ConfigFrm.MyNameIndex.CheckState = CheckState.Checked Then
            myDestPath = myDestPath & myDelim & myObsalinName
        End If
        If ConfigFrm.RegAndOwnIndex.CheckState = CheckState.Checked Then
            myDestPath = myDestPath & myDelim & Left(myObsalinDest, 1)
        End If
        If bDebugMode Then dfile.WriteLine("Destination=" & myDestPath)
        mySearchId = myObsalin.LookupIndex(myDestPath)
        If mySearchId < 1 Then
            If bDebugMode Then dfile.WriteLine("Destination not found, create it")
            ' Splitting "\A\B" gives "", "A", "B"; element 0 is empty, so the walk starts at level
            ' 1 and ends at UBound 2.
            myDestSplit = Split(myDestPath, myDelim)
            myLevel = 1
            mySearchId = 1
            Do While myLevel <= UBound(myDestSplit)
                ' Each level is looked up as delimiter, "#" plus the parent id, delimiter, name;
                ' the root parent id is 1.
                mySearchDest = myDelim & "#" & mySearchId & myDelim & myDestSplit(myLevel)
                myDocId = myObsalin.LookupIndex(mySearchDest)
                If myDocId > 1 Then
                    mySearchId = myDocId
                Else
                    ' Option 13 holds a mask number, or "ERROR" when none is set, in which case 0
                    ' is used.
                    If myObsalin.QueryOption(13) = "ERROR" Then
                        myNewMaskNo = 0
                    Else
                        myNewMaskNo = CShort(myObsalin.QueryOption(13))
                    End If
                    myObsalin.PrepareObjectEx(0, myLevel, myNewMaskNo) ' Prepare a new Registry
                    myObsalin.ObjShort = myDestSplit(myLevel)
                    myObsalin.ObjIndex = "#" & mySearchId
                    myObsalin.UpdateObject() ' Register creation
                    ' The new entry's id becomes the parent for the next level; after the loop
                    ' myLevel is one past the last level, e.g. 3 for "\A\B".
                    mySearchId = myObsalin.GetEntryId(-2)
                End If
                myLevel = myLevel + 1
            Loop
        Else
            ' SaveObject(1) and SaveObject(2) bracket the PrepareObjectEx inspection on both exits
            ' of this branch.
            myObsalin.SaveObject(1)
            If bDebugMode Then dfile.WriteLine("Call PrepareObjectEx with ObjId")
            myObjTypeEx = myObsalin.PrepareObjectEx(mySearchId, 0, 0)
            myObjTypeEx = myObsalin.ObjTypeEx
            If myObjTypeEx >= 254 Then
                myObsalin.SaveObject(2)
                MsgBox(OL_ErrorCreateIndexX & " " & myDestPath & ". " & OL_ErrorDocumentExists)
                CreateDestParent = -1
                Exit Function
            End If
            myObsalin.SaveObject(2)
            ' GetLevels gives the same depth the loop would leave, 3 for "\A\B", so the final
            ' entry sits one level below the path.
            myLevel = GetLevels(myDestPath, myDelim)
        End If

        ' With OwnReg 0 the final entry is the destination's uppercase first character, skipping
        ' one leading quote; an empty result becomes "*".
        If OwnReg = 0 Then
            If bDebugMode Then dfile.WriteLine("OwnReg = 0")
            myTmp = UCase(Left(myObsalinDest, 1))
            If myTmp = "'" Or myTmp = Chr(34) Or myTmp = "<" Then
                myTmp = UCase(Mid(myObsalinDest, 2, 1))
                If bDebugMode Then dfile.WriteLine("TmpDest=" + myTmp)
            End If
            If myTmp = "" Then
                myTmp = "*"
            End If
            myObsalinDest = myTmp
            If bDebugMode Then dfile.WriteLine("TmpDest=" + myTmp)
        End If
        If OwnReg = 1 Then
            myDestPath = myDestPath & myDelim & myObsalinDest 'begin at the bottom mask
        End If
        ' If the path was found, mySearchId still holds its id and serves as parent of the final
        ' entry.
        myDocId = myObsalin.LookupIndex(myDestPath)
        If myDocId < 1 Then 'doc not found
            If bDebugMode Then dfile.WriteLine("NewID < 1, Lookup ContactMask=" & ContactMask)
            ' Mask choice order: the mask named ContactMask, else option 13, else 1.
            myNewMaskNo = myObsalin.LookupMaskName(ContactMask)
            If myNewMaskNo = -1 Then
                If bDebugMode Then dfile.WriteLine("No ContactMask, lookup structure element")
                myTmpMaskNo = myObsalin.QueryOption(13) 'get the type of mask number
                If myTmpMaskNo = "ERROR" Or myTmpMaskNo = "Error" Then
                    If bDebugMode Then dfile.WriteLine("No structure element, MaskNo=1")
                    myNewMaskNo = 1
                Else
                    If bDebugMode Then dfile.WriteLine("MaskNo=" & myTmpMaskNo)
                    myNewMaskNo = CShort(myTmpMaskNo)
                End If

            End If
            myObsalin.PrepareObjectEx(0, myLevel, myNewMaskNo) 'prepare new doc
            myObsalin.ObjShort = myObsalinDest 'fill fields
            myObsalin.ObjIndex = "#" & mySearchId
            ' A negative UpdateObject result aborts with -99 before any id is read.
            If myObsalin.UpdateObject() < 0 Then ' set new Index LUT Data
                MsgBox(OL_ErrorCreateIndexX & " " & myObsalinDest)
                CreateDestParent = -99
                Exit Function
            End If
            CreateDestParent = myObsalin.GetEntryId(-2)

        Else
            myObsalin.SaveObject(1)
            If bDebugMode Then dfile.WriteLine("Call PrepareObjectEx with ObjId")
            myObjTypeEx = myObsalin.PrepareObjectEx(myDocId, 0, 0)

            myObjTypeEx = myObsalin.ObjTypeEx

            If myObjTypeEx >= 254 Then
                myObsalin.SaveObject(2)
                MsgBox(OL_ErrorCreateIndexX & " " & myDestPath & ". " & OL_ErrorDocumentExists)
                CreateDestParent = -1
                Exit Function
            End If
            myObsalin.SaveObject(2)
            CreateDestParent = myDocId
        End If
        If bDebugMode Then dfile.WriteLine("End function CreateRegister")
    End Function
    ''' <summary>
    ''' Counts single-character matches of Delim and adds one, so "\A\B" gives 3 and an empty string
    ''' gives 1; a longer Delim never matches.
    ''' </summary>
    Function GetLevels(ByVal TargetString As String, ByVal Delim As String) As Short
        Dim MyCount As Object
        Dim i As Object
        MyCount = 0
        For i = 1 To Len(TargetString)
            If Mid(TargetString, i, 1) = Delim Then
                MyCount = MyCount + 1
            End If
        Next
        GetLevels = MyCount + 1
    End Function
    ''' <summary>
    ''' Only when the success-message option is checked: shows the notice topmost with a 2000 ms
    ''' timer, then waits, processing window messages, until Timer1 is disabled; Timer1 is not
    ''' disabled in this method.
    ''' </summary>
    Public Function ShowInfoMsg(ByRef s As String, ByRef sItem As String, ByRef sAtt As String)
        If ConfigFrm.ShowSuccessMsg.CheckState = CheckState.Checked Then
            ShowMsg.Text = s
            ShowMsg.OlItem.Text = sItem
            ShowMsg.OlAtt.Text = sAtt
            ShowMsg.Timer1.Enabled = True
            ShowMsg.Timer1.Interval = 2000
            AlwaysOnTop(ShowMsg, True)
            ShowMsg.Show()
            ShowMsg.Timer1.Start()
            ' DoEvents keeps Outlook's window and the timer running while the caller is blocked
            ' here.
            Do While ShowMsg.Timer1.Enabled = True
                System.Windows.Forms.Application.DoEvents()
            Loop
            ShowMsg.Hide()
        End If
    End Function
End Class
