' Connects a COM add-in to Outlook and builds its custom ribbon tab. Office calls OnConnection
' first, which keeps the host application object. OnStartupComplete then hands that object to the
' outlookAddin instance's init, and OnDisconnection hands it to uninit. Office asks GetCustomUI
' for ribbon XML and then calls GetLabel, GetImage and the onAction handlers by the names written
' in that XML, so the method names and the XML must change together. Labels come from an ini file
' next to the assembly, chosen by its language setting, and images come from PNG files in the same
' folder.
Option Strict Off
Option Explicit On

Imports Extensibility
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Reflection
Imports Microsoft.Office.Core
Imports System.Drawing
Imports stdole
''' <summary>
''' The GUID and ProgId identify this class to COM, and Office finds the add-in through them, so
''' changing either means registering the add-in again.
''' </summary>
<GuidAttribute("C7C749D6-3514-4FF2-9B4C-15A3B6D7DB27"), ProgIdAttribute("EllaNo.Connect")> Public Class Connect

Implements Extensibility.IDTExtensibility2
Implements IRibbonExtensibility

Private applicationObject As Object
Private addInInstance As Object
''' <summary>
''' Created together with the Connect instance, so it already exists when the first host callback
''' reaches it.
''' </summary>
Private outlookAddin As New Outladdin


Public Sub New()
End Sub

Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
End Sub

Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
End Sub

Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    outlookAddin.init(applicationObject)

    ' Opens test.txt in the user's temp folder in append mode (True), so each startup adds another
    ' line instead of replacing the file.
    Dim file As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "test.txt"), True)
    file.AutoFlush = True
    file.WriteLine("Here is the first string.")
    file.Close()

End Sub

Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    outlookAddin.uninit(applicationObject)
End Sub

Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

    ' OnConnection runs before OnStartupComplete and OnDisconnection, so this is set by the time
    ' either of them passes it on.
    applicationObject = application
    addInInstance = addInInst

    ' Visual styles apply only to controls created after this call, so it must run before any form
    ' of the add-in is shown.
    System.Windows.Forms.Application.EnableVisualStyles()
    System.Windows.Forms.Application.DoEvents()
End Sub



#Region "Ribbon.xml"

Public Function GetCustomUI(ByVal RibbonID As String) As String Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
    ' Only the main Explorer window gets the tab. Any other ribbon ID, such as a mail inspector's,
    ' receives an empty string and keeps its built-in ribbon.
    If (RibbonID = "Microsoft.Outlook.Explorer") Then
        Return GetRibbonXML()
    Else
        Return ""
    End If
End Function

Public Function GetRibbonXML() As String
    ' Each getLabel, getImage and onAction value names a public method of this class that Office
    ' calls by name. The group has a label callback but no image, which matches GetImage having no
    ' case for ObsalinGroup.
    Dim strRetValue As String = "<customUI xmlns=""http://schemas.microsoft.com/office/2006/01/customui"">" _
        & "<ribbon><tabs><tab id=""CustomTab"" label=""OBSALIN"">" _
        & "<group id=""ObsalinGroup"" getLabel=""GetLabel"">" _
        & "<button id=""ButtonTransfer"" getImage=""GetImage"" getLabel=""GetLabel"" size=""large"" onAction=""ArchivTransfer"" />" _
        & "<separator id=""mySeparator1"" />" _
        & "<button id=""ButtonAutoTransfer"" getImage=""GetImage"" getLabel=""GetLabel"" size=""large"" onAction=""AutoTransfer"" />" _
        & "<separator id=""mySeparator2"" />" _
        & "<button id=""ButtonSearch"" getImage=""GetImage"" getLabel=""GetLabel"" size=""large"" onAction=""StartSearch"" />" _
        & "<separator id=""mySeparator3"" />" _
        & "<button id=""ButtonCfg"" getLabel=""GetLabel"" size=""large"" onAction=""ShowConfigDlg"" getImage=""GetImage"" />" _
        & "</group >" _
        & "</tab>" _
        & "</tabs>" _
        & "</ribbon>" _
        & "</customUI>"
    Return strRetValue
End Function

Public Overloads Function GetLabel(ByVal Control As Microsoft.Office.Core.IRibbonControl) _
 As String

    Dim outStr As String
    ' Declare variables.
    Dim Language As StringBuilder = New StringBuilder(255)
    ' The ini file is looked up in the folder that holds this assembly, not in the working
    ' directory.
    Dim applicationPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Dim configFile As String = applicationPath + "\ObsalinMakro.ini"
    'General Settings
    Dim lpAppNameGeneric As String = "System"
    Dim lpKeyNameGeneric As String = "Language"
    Dim lpDefaultGeneric As String = "English"
    
    ' Reads System/Language into the 255-character buffer. When the file or key is missing,
    ' English comes back, so the label lookups below then read section English.
    GetPrivateProfileString(lpAppNameGeneric, lpKeyNameGeneric, lpDefaultGeneric, Language, Language.Capacity, configFile)
    Dim languageName As String = Language.ToString()

    ' Any control ID not matched below returns this empty string.
    outStr = ""        
    
    ' Each case reads key lpAppNameGeneric from the language section, with Config as the
    ' fallback text. Example: with Language=German, ButtonCfg reads key OL_ObsalinConfig from
    ' section German and shows Config when that key is absent.
    Select Case (Control.Id)
        Case "ButtonCfg"                
            lpAppNameGeneric = "OL_ObsalinConfig"
            lpKeyNameGeneric = "Config"
            GetPrivateProfileString(languageName, lpAppNameGeneric, lpKeyNameGeneric, Language, Language.Capacity, configFile)
            outStr = Language.ToString()
        Case "ButtonSearch"                
            lpAppNameGeneric = "ObsalinSearch"
            lpKeyNameGeneric = "Config"
            GetPrivateProfileString(languageName, lpAppNameGeneric, lpKeyNameGeneric, Language, Language.Capacity, configFile)
            outStr = Language.ToString()
        Case "ButtonTransfer"                
            lpAppNameGeneric = "OL_TransferDlgTitle"
            lpKeyNameGeneric = "Config"
            GetPrivateProfileString(languageName, lpAppNameGeneric, lpKeyNameGeneric, Language, Language.Capacity, configFile)
            outStr = Language.ToString()
        Case "ButtonAutoTransfer"                
            lpAppNameGeneric = "OL_AutoTransfer"
            lpKeyNameGeneric = "Config"
            GetPrivateProfileString(languageName, lpAppNameGeneric, lpKeyNameGeneric, Language, Language.Capacity, configFile)
            outStr = Language.ToString()
        Case "ObsalinGroup"
            lpAppNameGeneric = "OL_ObsalinArchiveTransfer"
            lpKeyNameGeneric = "Config"
            GetPrivateProfileString(languageName, lpAppNameGeneric, lpKeyNameGeneric, Language, Language.Capacity, configFile)
            outStr = Language.ToString()
    End Select
    Return outStr
End Function

Public Overloads Function GetImage(ByVal Control As Microsoft.Office.Core.IRibbonControl) _
As IPictureDisp

    Dim applicationPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    ' Each button ID maps to one PNG beside the assembly. Any other ID, including the group,
    ' leaves the result Nothing, and a missing PNG makes the Bitmap constructor throw.
    Select Case (Control.Id)
        Case "ButtonCfg"
            Dim bitmap As Bitmap = New Bitmap(System.IO.Path.Combine(applicationPath, "Config.png"))
            GetImage = PictureDispConverter.ToIPictureDisp(bitmap)
        Case "ButtonSearch"
            Dim bitmap As Bitmap = New Bitmap(System.IO.Path.Combine(applicationPath, "ObsalinSearch.png"))
            GetImage = PictureDispConverter.ToIPictureDisp(bitmap)
        Case "ButtonTransfer"
            Dim bitmap As Bitmap = New Bitmap(System.IO.Path.Combine(applicationPath, "ObsalinArchive.png"))
            GetImage = PictureDispConverter.ToIPictureDisp(bitmap)
        Case "ButtonAutoTransfer"
            Dim bitmap As Bitmap = New Bitmap(System.IO.Path.Combine(applicationPath, "ObsalinAutoArchive.png"))
            GetImage = PictureDispConverter.ToIPictureDisp(bitmap)
    End Select
End Function

''' <summary>
''' The four onAction handlers ignore the control and pass True to the matching outlookAddin method.
''' </summary>
Public Sub ShowConfigDlg(ByVal Control As Microsoft.Office.Core.IRibbonControl)
    outlookAddin.objConfigButton_Click(True)
End Sub

Public Sub AutoTransfer(ByVal Control As Microsoft.Office.Core.IRibbonControl)
    outlookAddin.objAutoSaveButton_Click(True)
End Sub

Public Sub ArchivTransfer(ByVal Control As Microsoft.Office.Core.IRibbonControl)
    outlookAddin.objCBButton_Click(True)
End Sub
Public Sub StartSearch(ByVal Control As Microsoft.Office.Core.IRibbonControl)
    outlookAddin.objSearchButton_Click(True)
End Sub

#End Region

''' <summary>
''' Auto lets the runtime pick the ANSI or Unicode variant. The call copies at most nSize-1
''' characters plus a terminating null into the buffer and returns the number of characters copied.
''' </summary>
Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, _
ByVal lpKeyName As String, ByVal lpDefault As String, _
ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, _
ByVal lpFileName As String) As Integer

#Region "GDI+ Objects Structure PictureDisp Conversions"
Public Structure GdiplusStartupInput
    Dim GdiplusVersion As Long
    Dim DebugEventCallback As Long
    Dim SuppressBackgroundThread As Long
    Dim SuppressExternalCodecs As Long
End Structure

Public Structure PICTDESC
    Dim Size As Long
    Dim Type As Long
    Dim hPic As Long
    Dim hPal As Long
End Structure

#End Region

End Class
