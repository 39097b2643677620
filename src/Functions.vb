' Reads and writes Windows registry values through advapi32 declarations, and uses them to find
' which of two archive editions has a logged-in user and to load module-wide settings.
' GetActiveOBSALIN and GetActiveUser each resolve a prog id with GetObsalinProgId and map it to an
' Options key with GetKeyFromProgId. They then read ActiveUser there, checking the professional
' edition before the office one. Reads go GetKeyValueEx, then QueryValueEx, then the
' RegQueryValueExA declarations; writes go SetKeyValue, then SetValueEx. Results land in shared
' public fields such as ELOproduct, myObsalin, OwnReg and OutlMode, and debug lines go to dfile.
Option Strict Off
Option Explicit On
Imports System.IO
Module Functions

    ''' <summary>
    ''' Returns 1 when the professional edition's Options key holds a non-empty ActiveUser, else 2
    ''' when the office edition's does, else 0; ELOproduct is set only in the first two cases. A
    ''' missing value comes back from GetKeyValueEx as Nothing, which the &lt;&gt; "" tests treat as
    ''' empty. Unlike GetActiveUser it creates no COM object and reads no other settings.
    ''' </summary>
    Public Function GetActiveOBSALIN() As Short

        Dim result As Object
        Dim myprogid As String = GetObsalinProgId("ELOprofessional")
        Dim keyprof As String = GetKeyFromProgId(myprogid)
        ' Both keys are built before any read, so each call runs two prog id lookups even when the
        ' professional check already succeeds.
        Dim keyoffice As String = GetKeyFromProgId(GetObsalinProgId("ELOoffice"))

        ' Stays 0 when neither edition reports a user.
        GetActiveOBSALIN = 0

        If bDebugMode Then dfile.WriteLine("Begin function GetActiveOBSALIN")
        result = GetKeyValueEx(HKEY_CURRENT_USER, keyprof, "ActiveUser")
        If bDebugMode Then dfile.WriteLine("ActiveUser Professional=" + result)
        If result <> "" Then
            GetActiveOBSALIN = 1 'ELOprof Dialog = OBSALIN
            ELOproduct = "ELOprofessional"
            'Check Office:
        Else
            result = GetKeyValueEx(HKEY_CURRENT_USER, keyoffice, "ActiveUser")
            If bDebugMode Then dfile.WriteLine("ActiveUser Office=" + result)
            If result <> "" Then
                GetActiveOBSALIN = 2 'ELOoffice Dialog = OBSALIN
                ELOproduct = "ELOoffice"
            End If
            If bDebugMode Then dfile.WriteLine("End function GetActiveOBSALIN")
        End If

    End Function

    ''' <summary>
    ''' Resolves an edition's COM prog id from a per-user value under HKCU\Software\OBSALIN Digital,
    ''' falling back to a built-in name when that value is missing or empty. Only the exact,
    ''' case-sensitive text "ELOoffice" takes the office branch; any other text, including "", is
    ''' treated as professional. The parameter shadows the module field ELOproduct, so this function
    ''' neither reads nor changes that field.
    ''' </summary>
    Public Function GetObsalinProgId(ByRef ELOproduct As String) As String
        Dim ObsalinProgIdP As String
        Dim keyIniP As Integer
        Dim entryP As String
        Dim DefaultP As String
        'If ELOproduct="", nothing specified, Office is default. Else Professional:
        If ELOproduct = "ELOoffice" Then
            If bDebugMode Then dfile.WriteLine("ELOproduct = ELOoffice")
            keyIniP = HKEY_CURRENT_USER
            entryP = "Software\OBSALIN Digital"
            DefaultP = "ObsalinOfficeProgId"
            ObsalinProgIdP = GetKeyValueEx(keyIniP, entryP, DefaultP)
            ' E.g. no ObsalinOfficeProgId value gives "OBSALIN.Office", which GetKeyFromProgId
            ' maps to Software\OBSALIN Digital\Obsalin32.2\Options.
            If ObsalinProgIdP = "" Then
                GetObsalinProgId = "OBSALIN.Office"
                If bDebugMode Then dfile.WriteLine("No Office prog id found")
            Else
                If bDebugMode Then dfile.WriteLine("Prog id found: " + ObsalinProgIdP)
                GetObsalinProgId = ObsalinProgIdP
            End If

        Else
            If bDebugMode Then dfile.WriteLine("Product = ELOprofessional?")
            keyIniP = HKEY_CURRENT_USER
            entryP = "Software\OBSALIN Digital"
            DefaultP = "ObsalinProfProgId"
            ObsalinProgIdP = GetKeyValueEx(keyIniP, entryP, DefaultP)
            ' No override gives "OBSALIN.Professional", mapped to ...\Obsalin32.1\Options; an
            ' override naming a prog id outside the GetKeyFromProgId table makes that function
            ' return Nothing.
            If ObsalinProgIdP = "" Then
                If bDebugMode Then dfile.WriteLine("No ObsalinProfProgId found")
                GetObsalinProgId = "OBSALIN.Professional"
            Else
                If bDebugMode Then dfile.WriteLine("ELOprof prog id = " + ObsalinProgIdP)
                GetObsalinProgId = ObsalinProgIdP
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps a prog id to the Options subkey where the edition keeps values such as ActiveUser;
    ''' every caller shown reads it relative to HKEY_CURRENT_USER.
    ''' </summary>
    Public Function GetKeyFromProgId(ByRef ProgID As String) As String
        Dim ProgIDkey As String
        ProgIDkey = "Software\OBSALIN Digital\"
        ' The match ignores case. For example, "obsalin.professional3" gives "Software\OBSALIN
        ' Digital\Obsalin32e.1\Options". An unknown prog id returns Nothing.
        Select Case UCase(ProgID)
            Case "OBSALIN.PROFESSIONAL"
                GetKeyFromProgId = ProgIDkey & "Obsalin32.1\Options"
            Case "OBSALIN.PROFESSIONAL2"
                GetKeyFromProgId = ProgIDkey & "Obsalin32d.1\Options"
            Case "OBSALIN.PROFESSIONAL3"
                GetKeyFromProgId = ProgIDkey & "Obsalin32e.1\Options"
            Case "OBSALIN.PROFESSIONAL4"
                GetKeyFromProgId = ProgIDkey & "Obsalin32f.1\Options"
            Case "OBSALIN.PROFESSIONAL5"
                GetKeyFromProgId = ProgIDkey & "Obsalin32g.1\Options"
            Case "OBSALIN.OFFICE"
                GetKeyFromProgId = ProgIDkey & "Obsalin32.2\Options"
        End Select
        If bDebugMode Then dfile.WriteLine("End function GetKeyFromProgId, Key=" + GetKeyFromProgId)
    End Function

    ''' <summary>
    ''' Same table as GetKeyFromProgId but rooted under Wow6432Node, the key behind the 32-bit
    ''' registry view on 64-bit Windows; a prog id added to one table needs the same entry in the
    ''' other for the two to agree.
    ''' </summary>
    Public Function GetKeyFromProgIdWoW(ByRef ProgID As String) As String
        Dim ProgIDkey As String
        If bDebugMode Then dfile.WriteLine("Start function GetKeyFromProgIdWow, ProgID=" + ProgID)
        '64bit WOW-node: To seperate Outlook addin in WOW6432Node
        ProgIDkey = "Software\Wow6432Node\OBSALIN Digital\"
        Select Case UCase(ProgID)
            Case "OBSALIN.PROFESSIONAL"
                GetKeyFromProgIdWoW = ProgIDkey & "Obsalin32.1\Options"
            Case "OBSALIN.PROFESSIONAL2"
                GetKeyFromProgIdWoW = ProgIDkey & "Obsalin32d.1\Options"
            Case "OBSALIN.PROFESSIONAL3"
                GetKeyFromProgIdWoW = ProgIDkey & "Obsalin32e.1\Options"
            Case "OBSALIN.PROFESSIONAL4"
                GetKeyFromProgIdWoW = ProgIDkey & "Obsalin32f.1\Options"
            Case "OBSALIN.PROFESSIONAL5"
                GetKeyFromProgIdWoW = ProgIDkey & "Obsalin32g.1\Options"
            Case "OBSALIN.OFFICE"
                GetKeyFromProgIdWoW = ProgIDkey & "Obsalin32.2\Options"
        End Select
        If bDebugMode Then dfile.WriteLine("End function GetKeyFromProgIdWow, Key=" + GetKeyFromProgIdWoW)
    End Function

    '****************************************************************
    '**
    '** Procedure : SetValueEx
    '** Purpose   : Writes a value corresponding to the passed type
    '** Date      : July 24, 1998
    '** Parameters: hKey - Handle to the registry key
    '**           : sValueName - name of the registry to set
    '**           : lType - type of registry key to set. Must be either
    '**                     REG_DWORD or REG_SZ
    '**           : vValue - new value as a variant
    '**
    '****************************************************************
    Public Function SetValueEx( _
                       ByVal hKey As Integer, _
                       ByRef sValueName As String, _
                       ByRef lType As Integer, _
                       ByRef vValue As Object) As Integer
        Dim lValue As Integer
        Dim sValue As String
        ' Only REG_SZ and REG_DWORD reach a RegSetValueExA call, and vValue is converted
        ' implicitly, which Option Strict Off permits.
        Select Case lType
            Case REG_SZ
                sValue = vValue
                ' The byte count is Len(sValue), so no terminating null is stored; GetKeyValueEx
                ' reads values back correctly with or without one.
                SetValueEx = _
                    RegSetValueExString(hKey, sValueName, 0, lType, sValue, Len(sValue))
            Case REG_DWORD
                ' Implicit conversion, e.g. "12" becomes 12; text that is not a number throws,
                ' which inside SetKeyValue lands in its handler and leaves it returning False.
                lValue = vValue
                ' A DWORD is always written as 4 bytes.
                SetValueEx = _
                    RegSetValueExLong(hKey, sValueName, 0, lType, lValue, 4)
        End Select
    End Function

    '****************************************************************
    '**
    '** Procedure : QueryValueEx
    '** Purpose   : Retrieves a registry value given an open key and
    '**           : a value name to retrieve
    '** Date      : July 24, 1998
    '** Parameters: lhKey - handle to the registry key to retrieve
    '**             information on
    '**           : szValueName - valule name to retrieve information on
    '**           : vValue - returned value
    '**
    '****************************************************************
    Public Function QueryValueEx( _
                    ByVal lhKey As Integer, _
                    ByVal szValueName As String, _
                    ByRef vValue As Object) As Integer
        Dim cch As Integer
        Dim lrc As Integer
        Dim lType As Integer
        Dim lValue As Integer
        Dim sValue As String

        On Error GoTo QueryValueExError

        ' Determine the size and type of data to be read
        lrc = RegQueryValueExNULL(lhKey, szValueName, 0, lType, 0, cch)
        ' The call above passes a null data pointer so the API fills only lType and cch, the size
        ' in bytes. A missing value or bad handle gives a nonzero lrc, and Error 5 sends control
        ' through the handler to the exit, returning that code with vValue untouched.
        If lrc <> ERROR_NONE Then Error 5

        Select Case lType
            ' For strings
            Case REG_SZ
                ' The buffer is sized from the probe, so cch includes a terminating null when the
                ' value was stored with one.
                sValue = New String(vbNullChar, cch)
                lrc = RegQueryValueExString(lhKey, szValueName, 0, _
                    lType, sValue, cch)
                If lrc = ERROR_NONE Then
                    ' The second call resets cch to the bytes copied; e.g. "abc" stored with its
                    ' null gives cch 4 and "abc" & Chr(0), which GetKeyValueEx trims.
                    vValue = Left(sValue, cch)
                Else
                    vValue = Nothing
                End If
                ' For DWORDS
            Case REG_DWORD
                ' cch from the probe is 4 for a DWORD; on failure vValue keeps whatever it held.
                lrc = RegQueryValueExLong(lhKey, szValueName, 0, _
                    lType, lValue, cch)
                If lrc = ERROR_NONE Then vValue = lValue
            ' Types such as REG_EXPAND_SZ or REG_BINARY give -1 with vValue untouched, so
            ' GetKeyValueEx then returns Nothing.
            Case Else
                'all other data types not supported
                lrc = -1
        End Select

' Normal flow and the error handler both return the last lrc; zero means vValue holds the value.
QueryValueExExit:
        QueryValueEx = lrc
        Exit Function

QueryValueExError:
        Resume QueryValueExExit
    End Function
    '****************************************************************
    '**
    '** Procedure : GetKeyValueEx
    '** Purpose   : Returns a key value from the registry
    '** Date      : Febuary 20, 1998
    '** Parameters: szKey - Key to check
    '**             sValueName - Value Name to check
    '**             vValue - Variable to hold returned value
    '**
    '****************************************************************
    Public Function GetKeyValueEx( _
                       ByRef lKey As Integer, _
                       ByRef sKeyName As String, _
                       ByRef sValueName As String) As Object
        ' vValue starts as Nothing and stays so when the open or the query fails; callers then
        ' receive Nothing, which compares equal to "" in their <> "" tests.
        Dim lrc As Integer, hKey As Integer, vValue As Object

        On Error GoTo GetKeyValueError

        'open the registry key
        lrc = OSRegOpenKey(lKey, sKeyName, hKey)
        'get the key value
        lrc = QueryValueEx(hKey, sValueName, vValue)
        ' See if a terminating null exists
        If Len(vValue) <> 0 Then
            ' Drops one trailing Chr(0), e.g. "abc" & Chr(0) becomes "abc". A DWORD arrives as an
            ' Integer whose text cannot end in Chr(0), so it passes through as a number.
            If Right(vValue, 1) = Chr(0) Then
                vValue = Left(vValue, Len(vValue) - 1)
            End If
        End If
        GetKeyValueEx = vValue
        'close the key
        RegCloseKey(hKey)
GetKeyValueExExit:
        Exit Function
GetKeyValueError:
        ' Only an exception gives "" here; a failed registry call yields Nothing instead.
        GetKeyValueEx = ""
        Resume GetKeyValueExExit
    End Function
    '****************************************************************
    '**
    '** Procedure : SetKeyValue
    '** Purpose   : Writes a key value to the registry
    '** Date      : Febuary 20, 1998
    '** Parameters: lKey - Root key
    '**             sKeyName - Key to write
    '**             sValueName - Value Name to write
    '**             vValueSetting - Value to write
    '**             lValueType - REG_SZ or REG_DWORD
    '**
    '****************************************************************
    Public Function SetKeyValue( _
                       ByRef lKey As Integer, _
                       ByRef sKeyName As String, _
                       ByRef sValueName As String, _
                       ByRef vValueSetting As Object, _
                       ByRef lValueType As Integer) As Boolean
        Dim lrc As Integer, hKey As Integer

        On Error GoTo SetKeyError

        ' sKeyName is ByRef, so removing one leading backslash also changes the caller's variable,
        ' e.g. "\Software\X" becomes "Software\X" on both sides.
        If Left(sKeyName, 1) = "\" Then
            sKeyName = Mid(sKeyName, 2)
        ElseIf sKeyName = "" Then
            ' An empty name returns False before any registry call.
            SetKeyValue = False
            Exit Function
        End If
        ' RegCreateKeyA opens the key when it exists and creates any missing part of the path
        ' otherwise.
        lrc = OSRegCreateKey(lKey, sKeyName, hKey)
        lrc = SetValueEx(hKey, sValueName, lValueType, vValueSetting)
        RegCloseKey(hKey)
        ' True means the value was written: a key that could not be created leaves the write
        ' failing too. An exception returns False.
        SetKeyValue = (lrc = ERROR_NONE)

SetKeyValueExit:
        Exit Function
SetKeyError:
        Resume SetKeyValueExit
    End Function
    '****************************************************************
    '**
    '** Procedure : StripTerminator
    '** Purpose   : Removes the null terminator from the end of a string
    '** Date      : Febuary 20, 1998
    '** Parameters: strString - String to operate on
    '**
    '****************************************************************
    Public Function StripTerminator( _
                       ByVal strString As String) As String
        Dim intZeroPos As Short

        ' Cuts at the first Chr(0), not only a trailing one, e.g. "ab" & Chr(0) & "cd" gives "ab";
        ' with no Chr(0) the string comes back whole. GetKeyValueEx instead removes just one
        ' trailing Chr(0).
        intZeroPos = InStr(strString, Chr(0))
        If intZeroPos > 0 Then
            StripTerminator = Left(strString, intZeroPos - 1)
        Else
            StripTerminator = strString
        End If
    End Function

    Public AltMailItem As Object
    Public bIsELOoffice As Boolean
    ''' <summary>
    ''' COM object for the detected edition, created by GetActiveUser; it keeps its last value when
    ''' no edition reports a user.
    ''' </summary>
    Public myObsalin As Object
    Public myObsalinName As String
    Public ObsalinProgId As String
    ''' <summary>
    ''' Set by GetActiveUser to 1 when no value or "0" is stored, otherwise to the stored value
    ''' converted to Short.
    ''' </summary>
    Public OutlMode As Short
    ''' <summary>
    ''' 0 when the Ownreg setting is "0", "n" or "N", otherwise 1, as set by GetActiveUser.
    ''' </summary>
    Public OwnReg As Short
    Public AutoSend As String
    Public LockTime As Integer 'Sekunden
    Public sDruckTempPath As String
    Public sNothingFound As String
    Public sDlgActive As String
    ''' <summary>
    ''' When True, GetActiveUser skips its Autosend check and goes straight on to the other
    ''' settings.
    ''' </summary>
    Public bAutoSaveBtnClicked As Boolean
    Public AutoSendDlgTitle As String
    Public AutoSendDlgAutoTarget As String
    Public AutoSendDlgManualTarget As String
    Public AutoSendDlgNoTransfer As String
    Public AutoSendDlgCanceled As String
    Public bDelItem As [Boolean] 'Item löschen

    'Startpfad für OBSALIN-System
    Public sTreeViewStart As String

    'Manualtarget dialogbox
    Public bManTarget As Boolean

    'global contants
    Public WriteFieldObsalinArchived As String
    'global constants
    Public MaskFieldSmtpRecipient As String
    Public MaskFieldSmtpSender As String
    Public ReciListSmtp As String
    Public iMaskFieldLength As Integer
    '
    ' -- global variables
    '
    Public gobjCDO, OMsg As Object
    Public ID As Integer
    Public MaxRecipientsCount As Integer
    Public sMaxRecipientsCount As String
    Public sTooMuchRecipients As String
    Public iMaxBodyCharacters As Integer
    'global constants pointing to registry
    Public sUseHtmlInsteadOfTxt As String
    Public sUseUniCodeMsgFormat As String
    ''' <summary>
    ''' Gates every dfile write in this module; dfile must hold an open StreamWriter whenever this
    ''' is True.
    ''' </summary>
    Public bDebugMode As Boolean

    'OBSALIN Product
    Public ELOproduct As String

    'Debugging variables

    'Define Output File
    Public dfile As StreamWriter

    Public Declare Function RegCloseKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Public Declare Function RegCreateKeyEx Lib "advapi32.dll" Alias "RegCreateKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByVal lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
    Public Declare Function RegOpenKeyEx Lib "advapi32.dll" Alias "RegOpenKeyExA" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    ''' <summary>
    ''' RegQueryValueExString, RegQueryValueExLong and RegQueryValueExNULL all bind RegQueryValueExA
    ''' and differ only in how lpData is passed. They take a string buffer the API fills, an Integer
    ''' by reference, or a plain 0 that reaches the API as a null pointer for the size probe.
    ''' </summary>
    Public Declare Function RegQueryValueExString Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As String, ByRef lpcbData As Integer) As Integer
    Public Declare Function RegQueryValueExLong Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As Integer, ByRef lpcbData As Integer) As Integer
    Public Declare Function RegQueryValueExNULL Lib "advapi32.dll" Alias "RegQueryValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByVal lpData As Integer, ByRef lpcbData As Integer) As Integer
    ''' <summary>
    ''' Both set declarations bind RegSetValueExA, one taking a string buffer and the other an
    ''' Integer by reference.
    ''' </summary>
    Public Declare Function RegSetValueExString Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpValue As String, ByVal cbData As Integer) As Integer
    Public Declare Function RegSetValueExLong Lib "advapi32.dll" Alias "RegSetValueExA" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByRef lpValue As Integer, ByVal cbData As Integer) As Integer

    ''' <summary>
    ''' RegOpenKeyA and RegCreateKeyA take no access mask or options, unlike the Ex declarations
    ''' above.
    ''' </summary>
    Public Declare Function OSRegOpenKey Lib "advapi32" Alias "RegOpenKeyA" (ByVal hKey As Integer, ByVal lpszSubKey As String, ByRef phkResult As Integer) As Integer
    Public Declare Function OSRegCreateKey Lib "advapi32" Alias "RegCreateKeyA" (ByVal hKey As Integer, ByVal lpszSubKey As String, ByRef phkResult As Integer) As Integer


    ''' <summary>
    ''' Windows predefined root key handles; these hex literals are negative Integer values in VB,
    ''' matching the Integer hKey parameters.
    ''' </summary>
    Public Const HKEY_CLASSES_ROOT = &H80000000
    Public Const HKEY_CURRENT_USER = &H80000001

    Public Const HKEY_LOCAL_MACHINE = &H80000002
    Public Const HKEY_USERS = &H80000003

    ''' <summary>
    ''' Windows registry type codes; QueryValueEx and SetValueEx handle only these two.
    ''' </summary>
    Public Const REG_SZ As Integer = 1
    Public Const REG_DWORD As Integer = 4

    ''' <summary>
    ''' Registry calls return 0 on success, the value this module compares lrc against.
    ''' </summary>
    Public Const ERROR_NONE As Short = 0
    Public Const ERROR_BADDB As Short = 1
    Public Const ERROR_BADKEY As Short = 2
    Public Const ERROR_CANTOPEN As Short = 3
    Public Const ERROR_CANTREAD As Short = 4
    Public Const ERROR_CANTWRITE As Short = 5
    Public Const ERROR_OUTOFMEMORY As Short = 6
    Public Const ERROR_INVALID_PARAMETER As Short = 7
    Public Const ERROR_ACCESS_DENIED As Short = 8
    Public Const ERROR_INVALID_PARAMETERS As Short = 87
    Public Const ERROR_NO_MORE_ITEMS As Short = 259

    Public Const KEY_ALL_ACCESS As Integer = &H3F
    Public Const REG_OPTION_NON_VOLATILE As Short = 0       ' Parameter not volatile

    Public OL_DlgConfigTitle As String
    Public OL_DlgConfigCheckBoxTxt As String
    Public OL_DlgConfigMsg As String
    Public OL_DlgConfigBtnTxt As String
    'Translations

    ' -- return messages
    Public OL_PostAusgangNotExists As String
    Public OL_ErrorCreateIndex As String

    ' -- dialogs
    Public OL_PrefixCheckOn As String
    Public OL_SelectIndex1 As String
    Public OL_SelectIndex2 As String
    Public OL_SelectIndex3 As String
    Public OL_StartOBSALIN As String

    ' -- progress bar
    Public OL_TransferDlgTitle As String

    ' -- toolbar
    Public OL_Error As String
    Public OL_TransferToArchive As String
    Public OL_ObsalinNotActivate As String
    Public OL_QuestionMsg As String
    Public OL_From As String
    Public OL_Send As String
    Public OL_To As String
    Public OL_CC As String
    Public OL_Subject As String

    ' -- menu entries
    Public OL_ObsalinConfig As String
    Public OL_ObsalinConfigSettings As String
    Public OL_ObsalinSearch As String
    Public OL_ObsalinArchive As String
    Public OL_ObsalinTransfer As String
    Public OL_ObsalinArchiveTransfer As String

    Public OL_MailboxOut As String
    Public OL_ErrorMoveToMailbox As String
    Public OL_MailboxAdministration As String
    Public OL_ErrorCreateEmailFolder As String
    Public ObsalinTitle As String

    Public OL_ErrorCreateUserFolder As String
    Public OL_ErrorCreateIndexX As String
    Public OL_ErrorDocumentExists As String
    Public OL_MailSave As String
    Public OL_WithoutName As String

    Public OL_PrtTimeOut As String
    Public OL_OnlyForWinNT As String
    Public OL_PrintDirNotEmpty As String
    Public sOL_NoCdoInstalled As String
    Public OL_AskToDelete As String
    Public AlternateMailItem As String
    Public ErrNoSystemAccess As String
    Public CollectSelectedEntries As String
    Public OL_ReadMail As String
    Public UnKnown As String
    Public ErrWrongConditions As String
    Public OL_SaveEmail As String
    Public OL_TransferMsg As String
    Public ContactMask As String
    Public NoSubject As String
    Public MoreText As String
    Public AutomaticTransfer As String
    Public NoRightToWrite1 As String
    Public NoRightToWrite2 As String
    Public NoObsalinTarget As String
    Public sErrDelete As String
    Public sTooMuchSelected As String
    Public sSelectedEntries As String
    Public sErrSetAttrib As String
    Public sErrSaveAs As String
    Public OL_WrongArchive As String

    'Funktionen
    Public Function GetActiveUser() As Object
        Dim myprogid As String = GetObsalinProgId("ELOprofessional")
        Dim keyprof As String = GetKeyFromProgId(myprogid)
        Dim keyoffice As String = GetKeyFromProgId(GetObsalinProgId("ELOoffice"))

        Dim result As Object

        If bDebugMode Then dfile.WriteLine("Function GetActiveUser()")

        'AutoArchive field string
        On Error Resume Next
        If bDebugMode Then dfile.WriteLine("RegRead AutoSend")
        If bAutoSaveBtnClicked = False Then
            ' A non-empty user value decides alone: "1", "j" or "J" continue, anything else
            ' returns "". An empty or missing user value falls back to the machine value, where
            ' empty also returns ""; e.g. user missing and machine "J" continues.
            result = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "Autosend")
            If result <> "" Then
                If result <> "1" And result <> "j" And result <> "J" Then
                    If bDebugMode Then dfile.WriteLine("GetActiveUser = no")
                    GetActiveUser = ""
                    Exit Function
                End If
            Else
                result = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "Autosend")
                If result <> "1" And result <> "j" And result <> "J" Then
                    If bDebugMode Then dfile.WriteLine("GetActiveUser = no")
                    GetActiveUser = ""
                    Exit Function
                End If
            End If
        End If

        'Own registration status

        result = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "Ownreg")
        ' Any value other than "0", "n" or "N" counts as 1, including none in either place: user
        ' missing and machine missing gives OwnReg = 1.
        If result <> "" Then
            If bDebugMode Then dfile.WriteLine("HKCU\Software\OBSALIN Digital\ELOoutl\Ownreg" + result)
            If result = "0" Or result = "n" Or result = "N" Then
                If bDebugMode Then dfile.WriteLine("Ownreg=0" + result)
                OwnReg = 0
            Else
                OwnReg = 1
            End If
        Else
            result = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "Ownreg")
            If result = "0" Or result = "n" Or result = "N" Then
                If bDebugMode Then dfile.WriteLine("Ownreg=0" + result)
                OwnReg = 0
            Else
                OwnReg = 1
            End If
        End If

        'ObsaLin archive access........
        result = GetKeyValueEx(HKEY_CURRENT_USER, keyprof, "ActiveUser")
        If bDebugMode Then dfile.WriteLine("ActiveUser Professional=" + result)
        ' Professional wins when both editions report a user; GetObsalinProgId is called again for
        ' CreateObject and reads the same override value as myprogid.
        If result <> "" Then
            If bDebugMode Then dfile.WriteLine("CreateObject")
            myObsalin = CreateObject(GetObsalinProgId("ELOprofessional"))
            GetActiveUser = result
            ELOproduct = "ELOprofessional"
        Else
            result = GetKeyValueEx(HKEY_CURRENT_USER, keyoffice, "ActiveUser")
            If bDebugMode Then dfile.WriteLine("ActiveUser Office=" + result)
            If result <> "" Then
                myObsalin = CreateObject(GetObsalinProgId("ELOoffice"))
                ELOproduct = "ELOoffice"
            End If
            ' Returns the Office ActiveUser, or "" when neither edition has one. In that case
            ' myObsalin and ELOproduct keep their earlier values.
            GetActiveUser = result
            If bDebugMode Then dfile.WriteLine("End function GetActiveUser")
        End If


        ' The return value is already set; the rest only fills OutlMode, starting from 1.
        result = ""
        OutlMode = 1

        ' A user value wins over the machine value even when it is not numeric.
        result = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "OutlMode")
        If result <> "" Then
            If result = "0" Then
                OutlMode = 1
                Exit Function
            End If
            ' Implicit conversion to Short, e.g. "2" gives 2. Text that is not a number throws,
            ' Resume Next skips the assignment, and OutlMode stays at 1.
            OutlMode = result
            Exit Function
        End If
        'OutlMode 0 is never used, 0 and no value map to 1
        result = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "OutlMode")
        If result = "0" Or result = "" Then
            OutlMode = 1
        Else
            ' Same conversion as for the user value, with the same fallback to 1 on text that is
            ' not a number.
            OutlMode = result
        End If
    End Function

End Module
