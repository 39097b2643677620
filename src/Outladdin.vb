' Outlook add-in code that loads settings when Outlook starts, can keep a debug log, and lets the
' user save several selected items in one batch. init must run first: it stores the Outlook
' application, fills the configuration form, reads INI settings, records the add-in's file version
' in the registry and, if debug is on, opens the log. The AutoSave button handler needs the
' objOutlook reference and the form fields that init set. It checks the user and the archive, then
' walks the selection while a progress form shows. Each item it keeps goes to objOutlook_ItemSend.
' uninit closes the log and turns debug off. The flags bDebugMode, bDelItem and
' bAutoSaveBtnClicked, and the log writer dfile, are shared with the rest of the add-in.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Extensibility
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports EllaNo.Functions
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook


Partial Public Class Outladdin
    ''' <summary>
    ''' Outlook objects declared WithEvents, so handlers with Handles clauses can receive their
    ''' events; objOutlook is set in init, and objExpl is set again on each AutoSave click.
    ''' </summary>
    Private WithEvents objOutlook As Outlook.Application
    Private WithEvents objNS As Outlook.NameSpace
    Private WithEvents objExpl As Outlook.Explorer
    Private WithEvents colExpl As Outlook.Explorers
    Private WithEvents objInsp As Outlook.Inspector
    Private WithEvents colInsp As Outlook.Inspectors
    Private WithEvents objMailItem As Outlook.MailItem
    Private WithEvents objPostItem As Outlook.PostItem
    Private WithEvents objContactItem As Outlook.ContactItem
    Private WithEvents objDistListItem As Outlook.DistListItem
    Private WithEvents objApptItem As Outlook.AppointmentItem
    Private WithEvents objTaskItem As Outlook.TaskItem
    Private WithEvents objJournalItem As Outlook.JournalItem
    Private WithEvents objDocumentItem As Outlook.DocumentItem
#Disable Warning BC42024
    Private gstrProgID As String
#Enable Warning BC42024

    ''' <summary>
    ''' Holds the explorer that was active when init ran.
    ''' </summary>
    Private WithEvents myOutl As Outlook.Explorer

#Disable Warning BC42105
#Disable Warning BC42106
    Private WithEvents myExplorers As Outlook.Explorers
#Enable Warning BC42106
#Enable Warning BC42105

    ''' <summary>
    ''' Holds the same Application reference that init gives to objOutlook.
    ''' </summary>
    Private OutlookApplication_definst As Outlook.Application

    ''' <summary>
    ''' Win32 imports through VB Declare, which marshals strings as ANSI by default, matching the
    ''' "A" entry points named here.
    ''' </summary>
    Private Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As OSVERSIONINFO) As Integer
    Private Declare Function GetTempPathA Lib "kernel32" (ByVal intBuf As Integer, ByVal TempPath As String) As Integer
    Private Declare Function ShellExecute Lib "Shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Private Declare Sub GetLocalTime Lib "kernel32.dll" (ByRef lpSystemTime As SYSTEMTIME)
    Private Declare Function GetLastError Lib "kernel32.dll" () As Integer
    Private Declare Function MessageBoxA Lib "user32" (ByVal hWnd As Integer, ByVal lpstr1 As String, ByVal lpStr2 As String, ByVal lpdwType As Integer) As Short
    Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function GetVersion Lib "kernel32" () As Integer
    Private Declare Function SetSystemParametersInfoA Lib "user32" Alias "SystemParametersInfoA" (ByVal UiAction As Integer, ByVal UiParam As Integer, ByVal pvParam As Integer, ByVal flag As Integer) As Boolean
    ''' <summary>
    ''' Two aliases of the same API: the Set form passes pvParam by value, and the Get form passes
    ''' it ByRef so the API can write its result into an Integer.
    ''' </summary>
    Private Declare Function GetSystemParametersInfoA Lib "user32" Alias "SystemParametersInfoA" (ByVal UiAction As Integer, ByVal UiParam As Integer, ByRef pvParam As Integer, ByVal flag As Integer) As Boolean
    Public Declare Function GetProfileString Lib "kernel32" Alias "GetProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer) As Integer
    Private Declare Function GetPrivateProfileStringA Lib "kernel32" (ByVal lpIniSectionName As String, ByVal lpIniKeyName As String, ByVal lpIniDefault As String, ByVal lpIniReturnedString As String, ByVal nSize As Integer, ByVal lpIniFileName As String) As Integer

    Public Sub test()
        MsgBox("Button gedrückt")
    End Sub

    Private Sub myOutl_SelectionChange()

    End Sub

    ''' <summary>
    ''' The closing message is written before the writer is closed. The flags are cleared
    ''' afterwards, so later guarded log calls are skipped rather than writing to a closed stream.
    ''' </summary>
    Public Sub uninit(ByVal app As Outlook.Application) '

        If bDebugMode Then dfile.WriteLine("Uninit application")

        If bDebugMode Then dfile.WriteLine("Close log file")
        If bDebugMode Then dfile.Close()
        bDebugMode = False
        AutoSendDialog.bDebugMode = False
    End Sub


    Public Sub init(ByVal app As Outlook.Application) '
        Dim i As Integer
        Dim strFolder As String
        Dim user As String
        Dim settleFile As String
        Dim strAddinLocation As String
        Dim objVer As System.Diagnostics.FileVersionInfo
        Dim LogFileName As String

        myOutl = app.ActiveExplorer
        Me.objOutlook = app
        Me.OutlookApplication_definst = app

        ' The settings and the configuration form's fields must be loaded here, because the
        ' AutoSave handler reads its checkboxes and texts without opening the form.
        ' The form's fields come first, so that ReadIni's INI defaults fill the targets that the
        ' registry leaves empty.
        ConfigFrm.ConfigFrm_Load(Me, System.EventArgs.Empty)
        ReadIni()

        strAddinLocation = GetKeyValueEx(HKEY_CLASSES_ROOT, "CLSID\{C7C749D6-3514-4FF2-9B4C-15A3B6D7DB27}\InprocServer32", "CodeBase").ToString
        If UCase(Left(strAddinLocation, 8)) = "FILE:///" Then strAddinLocation = Mid(strAddinLocation, 9)

        objVer = Diagnostics.FileVersionInfo.GetVersionInfo(strAddinLocation)
        SetKeyValue(HKEY_CURRENT_USER, "SOFTWARE\OBSALIN Digital\Versions", "Microsoft Outlook Add-In (JalneTo.dll)", objVer.FileVersion & " @ " & strAddinLocation, REG_SZ)

        'für dll_ondemand die folgenden beiden Zeilen auskommentieren
        If CStr(GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "Debug")) = "1" Then
            ' Reached only when the Debug registry value reads exactly "1"; any other value keeps
            ' logging off. GetTempPath ends with a separator, so the log name is simply appended.
            Dim directory = System.IO.Path.GetTempPath()

            LogFileName = directory & "NorvoBex.log"

            MsgBox("Note!" & vbCrLf & vbCrLf & "Debug mode, LOG-File name is: " & LogFileName, MsgBoxStyle.OkOnly, "OBSALIN Message")

            ' Opened in append mode, so each session adds to the earlier log. AutoFlush writes
            ' each line at once, so nothing waits in the buffer if uninit is never called.
            dfile = My.Computer.FileSystem.OpenTextFileWriter(LogFileName, True)
            dfile.AutoFlush = True
            dfile.WriteLine("OpenTmpFile: " & LogFileName)
            dfile.WriteLine("Start loading time: " & DateString & " " & TimeString)
            ' The flag is set only after the writer exists, because every log line in the add-in
            ' is guarded by it.
            bDebugMode = True
            AutoSendDialog.bDebugMode = True
        Else
            bDebugMode = False
            AutoSendDialog.bDebugMode = False
        End If

        If bDebugMode Then dfile.WriteLine("Compiled without BIG_INI")
        If bDebugMode Then dfile.WriteLine("Outlook-Version=" & app.Version)
        If bDebugMode Then dfile.WriteLine("Loaded Addin=" & strAddinLocation)

        If bDebugMode Then dfile.WriteLine("NorvoBex-Version=" & objVer.FileVersion)

        If bDebugMode Then dfile.WriteLine("Exit Init function")
        If bDebugMode Then dfile.WriteLine("End loading time: " & DateString & " " & TimeString)

    End Sub

    ''' <summary>
    ''' Saves every selected item in one pass by handing each one to the same routine that
    ''' objOutlook_ItemSend runs, and shows progress and a cancel button while it works.
    ''' </summary>
    Public Sub objAutoSaveButton_Click(ByRef CancelDefault As Boolean)

        Dim Cnt As Integer
        Dim obj As Object
        Dim objSel As Outlook.Selection
        Dim esh As String
        Dim userName As String


        If bDebugMode Then dfile.WriteLine("AutoSave button clicked")
        ' Reset only after the loop finishes; the early Exit Sub paths below leave it True.
        bAutoSaveBtnClicked = True

        userName = GetActiveUser.ToString
        If bDebugMode Then dfile.WriteLine("Active User =" & userName)

        ' An empty active-user name stops the batch before any item is touched.
        If userName = "" Then
            If bDebugMode Then dfile.WriteLine("No active user")
            MsgBox(OL_ObsalinNotActivate, MsgBoxStyle.MsgBoxSetForeground, OL_TransferDlgTitle)
            Exit Sub
        End If


        ' With the archive check enabled, the current archive name must equal the configured text
        ' exactly, as a case-sensitive string comparison.
        If ConfigFrm.CheckArchive.CheckState = CheckState.Checked Then
            If myObsalin.GetArcName.ToString <> ConfigFrm.EmailArchive.Text Then

                MsgBox(OL_WrongArchive)
                Exit Sub
            End If
        End If

        If bDebugMode Then dfile.WriteLine("Set Selection")
        Application.DoEvents()

        ' If no explorer is active, the error is ignored and objSel stays Nothing, so this case is
        ' caught by the test below and not by an exception.
        On Error Resume Next

        objExpl = objOutlook.ActiveExplorer
        objSel = objExpl.Selection

        If objSel Is Nothing Then
            If bDebugMode Then dfile.WriteLine("No selection object")
            MsgBox(sTooMuchSelected, MsgBoxStyle.OkOnly, "OBSALIN")
            Exit Sub
        End If
        On Error GoTo 0

        ' At most 200 items are handled; a selection of 201 is refused as a whole, not cut down.
        If objSel.Count > 200 Then
            If bDebugMode Then dfile.WriteLine("Selection count > 200, actual = " & Str(objSel.Count))
            MsgBox(sTooMuchSelected & vbCrLf & vbCrLf & sSelectedEntries & " " & Str(objSel.Count), MsgBoxStyle.OkOnly, "OBSALIN")
            Exit Sub
        End If

        ' Clears the progress fields left from the previous run before the form is shown.
        OBSALINMailFrm.Text = OL_ObsalinArchiveTransfer
        OBSALINMailFrm.Label1.Text = OL_TransferMsg
        OBSALINMailFrm.MailAbort.Text = AutoSendDlgCanceled
        OBSALINMailFrm.MailNo.Text = ""
        OBSALINMailFrm.MailTotal.Text = ""
        OBSALINMailFrm.MailShort.Text = ""
        ' The loop treats MailAbort becoming disabled as a cancel request, so it must start
        ' enabled.
        OBSALINMailFrm.MailAbort.Enabled = True

        OBSALINMailFrm.Show()
        OBSALINMailFrm.MailStatus.Text = ""
        Application.DoEvents()
        OBSALINMailFrm.MailTotal.Text = Str(objSel.Count)

        If bDebugMode Then dfile.WriteLine("Start loop")
        ' Outlook selections are indexed from 1 to Count.
        For Cnt = 1 To objSel.Count
            If bDebugMode Then dfile.WriteLine("No = " & Str(Cnt))
            ' Reset for every item before ItemSend runs.
            bDelItem = True
            obj = objSel.Item(Cnt)
            ' InStr returning 1 means the subject starts with the prefix. With prefix "[A]", "[A]
            ' Offer" is skipped, while "Re: [A] Offer" gives 5 and is processed. Skipped items
            ' also bypass the cancel check and the counter.
            If ConfigFrm.cbAutoSavePrefix.CheckState = CheckState.Checked Then
                If bDebugMode Then dfile.WriteLine("Check for prefix")
                If ConfigFrm.AutoSavePrefix.Text <> "" Then
                    If bDebugMode Then dfile.WriteLine("Prefix text found")
                    ' obj is a late-bound Object, so Subject and Size are resolved at run time for
                    ' whatever item type was selected.
                    If InStr(obj.Subject.ToString, ConfigFrm.AutoSavePrefix.Text) = 1 Then
                        If bDebugMode Then
                            dfile.WriteLine("Prefix text found, goto next selection")
                            GoTo Skip_Next
                        Else
                            GoTo Skip_Next
                        End If

                    End If
                End If
            End If
            If bDebugMode Then dfile.WriteLine("Subject = " & obj.Subject.ToString)

            ' Lets the progress form handle a pending cancel click before the abort test reads it.
            Application.DoEvents()
            If bDebugMode Then dfile.WriteLine("Check for MailAbort")
            If OBSALINMailFrm.MailAbort.Enabled = False Then
                If bDebugMode Then dfile.WriteLine("Mail abort pressed -> exit for")
                Exit For
            End If
            OBSALINMailFrm.MailNo.Text = Cnt
            If bDebugMode Then dfile.WriteLine("MailNo = " & OBSALINMailFrm.MailNo.Text)
            esh = obj.Subject.ToString
            ' An empty subject is shown as the NoSubject text, so the progress field never stays
            ' blank.
            If esh = "" Then
                If bDebugMode Then dfile.WriteLine("Mail abort pressed -> exit for")
                esh = NoSubject
            End If
            If bDebugMode Then dfile.WriteLine("MailShort = " & esh)
            OBSALINMailFrm.MailShort.Text = esh

            OBSALINMailFrm.MailNo.Text = Cnt

            If bDebugMode Then dfile.WriteLine("Set Mailstatus")

            ' Size is divided by 1000 and truncated, so 15432 bytes shows as 15. Str puts a
            ' leading space before positive numbers, so two spaces follow the label.
            OBSALINMailFrm.MailStatus.Text = OL_SaveEmail & " " & Str(Int(obj.Size / 1000)) & " kB."
            If bDebugMode Then dfile.WriteLine("MailForm filled")
            Application.DoEvents()

            If bDebugMode Then dfile.WriteLine("OutlookItem=" & obj.Subject.ToString)

            ' Passes False as the second argument for every item that was neither skipped nor
            ' cancelled.
            objOutlook_ItemSend(obj, False)
            If bDebugMode Then dfile.WriteLine("Return from objOutlook_ItemSend")
Skip_Next:
        Next Cnt

        ' Reached after the last item or after a cancel, and closes the progress display.
        OBSALINMailFrm.Hide()
        bAutoSaveBtnClicked = False
        If bDebugMode Then dfile.WriteLine("Quit function AutoSaveBtn")

    End Sub
End Class
