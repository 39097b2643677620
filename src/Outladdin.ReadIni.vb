' Loads the add-in's settings and its translated interface texts in a single pass through ReadIni.
' Most settings are read first from the current user's key and then from the machine-wide
' WoW6432Node key, and some of them fall back to fixed defaults when both keys are empty. The
' texts come from ObsalinMakro.ini in the folder named by the ClientPath registry value. Each text
' is read from the INI section named after the chosen language. The texts go into controls of
' ConfigFrm, ColorDlg, ShowMsg and AutoSendDialog, and into class fields that later messages use.
' The language must be settled before any language-specific text is read, because that language is
' the section name for every such lookup.
Partial Public Class Outladdin

#Region "ReadIni"
    ''' <summary>
    ''' Reads add-in settings from the registry and the translated texts from ObsalinMakro.ini, then
    ''' fills the config, colour, message and auto-send dialogs. objOutlook, ConfigFrm, ColorDlg,
    ''' ShowMsg and AutoSendDialog must already exist, because each is dereferenced here.
    ''' </summary>
    Private Function ReadIni()
        ' This trace and every later one is written only when bDebugMode is set, so dfile must be
        ' open whenever that flag is on.
        If bDebugMode Then dfile.WriteLine("In function ReadIni")


        Dim tmp As String

        ' The return value is set only here, so the function always returns Nothing. Callers rely
        ' only on the fields and controls it fills.
        ReadIni = Nothing

        Dim LanguageId As Integer
        Dim Language As String
        Dim IniFile As String
        Dim ProgID As String
        Dim KeyOfficeWow As String
        Dim KeyProfessionalWow As String
        Dim KeyProfessional As String
        Dim KeyOffice As String

        Dim MaskFieldLength As String
        Dim MaxBodyCharacters As String

        ' The two ProgIDs are turned into registry keys in both the plain and the WoW form. Only
        ' the WoW forms are queried for ClientPath below, the professional one first.
        ProgID = GetObsalinProgId("ELOprofessional")
        KeyProfessional = GetKeyFromProgId(ProgID)

        ProgID = GetObsalinProgId("ELOoffice")
        KeyOffice = GetKeyFromProgId(ProgID)

        ProgID = GetObsalinProgId("ELOprofessional")
        KeyProfessionalWow = GetKeyFromProgIdWoW(ProgID)

        ProgID = GetObsalinProgId("ELOoffice")
        KeyOfficeWow = GetKeyFromProgIdWoW(ProgID)

        If bDebugMode Then dfile.WriteLine("KeyOfficeWow=" & KeyOfficeWow)

        If bDebugMode Then dfile.WriteLine("GetLanguageId")
        ' ENGLISH is the fallback for any install language not listed below. For example, Spanish
        ' has primary ID &HA, matches no case and keeps ENGLISH.
        Language = "ENGLISH"
        ' Masking with 1023 keeps the low ten bits of the Windows language ID, which hold the
        ' primary language and drop the region. For example, 1031 (&H407, German in Germany) and
        ' 2055 (&H807, German in Switzerland) both give 7 and select GERMAN.
        LanguageId = objOutlook.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDInstall) And 1023
        Select Case LanguageId
            Case &H7         ' German
                If bDebugMode Then dfile.WriteLine("Language = German")
                Language = "GERMAN"
            Case &H9         ' English
                If bDebugMode Then dfile.WriteLine("Language = English")
                Language = "ENGLISH"
            Case &HC         ' French
                If bDebugMode Then dfile.WriteLine("Language = French")
                Language = "FRENCH"
            Case &H15        ' Polish
                If bDebugMode Then dfile.WriteLine("Language = Polish")
                Language = "POLISH"
            Case &H5
                If bDebugMode Then dfile.WriteLine("Language = Czech")
                Language = "CZECH"
            Case &H1B
                If bDebugMode Then dfile.WriteLine("Language = Slovak")
                Language = "SLOVAK"
            Case &H10         ' Italian
                If bDebugMode Then dfile.WriteLine("Language = Italian")
                Language = "ITALIAN"
        End Select

        If bDebugMode Then dfile.WriteLine("GetKeyValueEx " & KeyProfessional)
        ' These four values are read only from the machine-wide WoW6432Node key, with no per-user
        ' override. WriteFieldObsalinArchived and the two SMTP mask fields are stored as read,
        ' which may be an empty string.
        WriteFieldObsalinArchived = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "WriteFieldObsalinArchived")
        MaskFieldSmtpSender = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "MaskFieldSmtpSender")
        MaskFieldSmtpRecipient = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "MaskFieldSmtpRecipient")
        ' The registry value name is spelled MaskFieldLenght, and that spelling is the one looked
        ' up.
        MaskFieldLength = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "MaskFieldLenght")
        ' An empty value means 250. Otherwise Val reads the leading number, so "300" gives 300 and
        ' a non-numeric text gives 0.
        If MaskFieldLength = "" Then
            iMaskFieldLength = 250
        Else
            iMaskFieldLength = Val(MaskFieldLength)
        End If

        sUseHtmlInsteadOfTxt = "0"
        ' The per-user value wins and the machine value is read only when it is empty. No default
        ' is applied afterwards, so sUseHtmlInsteadOfTxt stays empty when neither key holds the
        ' value.
        sUseHtmlInsteadOfTxt = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "UseHtmlInsteadOfTxt")
        If sUseHtmlInsteadOfTxt = "" Then
            sUseHtmlInsteadOfTxt = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "UseHtmlInsteadOfTxt")
        End If
        If bDebugMode Then dfile.WriteLine("UseHtmlInsteadOfTxt=" & sUseHtmlInsteadOfTxt)

        ' Machine-wide only. An empty value means 2000; otherwise Val applies, so "5000" gives
        ' 5000 and text without leading digits gives 0.
        MaxBodyCharacters = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "MaxBodyCharacters")
        If MaxBodyCharacters = "" Then
            iMaxBodyCharacters = 2000
        Else
            iMaxBodyCharacters = Val(MaxBodyCharacters)
        End If

        If bDebugMode Then dfile.WriteLine("Try to get ClientPath from " & KeyProfessionalWow)
        ' The ELOprofessional client path is preferred. The ELOoffice key is consulted only when
        ' the first lookup returns an empty string.
        IniFile = GetKeyValueEx(HKEY_LOCAL_MACHINE, KeyProfessionalWow, "ClientPath")
        If IniFile = "" Then
            If bDebugMode Then dfile.WriteLine("No entry found for ELOprofessional")
            If bDebugMode Then dfile.WriteLine("Try to get ClientPath from " & KeyOfficeWow)
            IniFile = GetKeyValueEx(HKEY_LOCAL_MACHINE, KeyOfficeWow, "ClientPath")
        End If

        If bDebugMode Then dfile.WriteLine("ClientPath=" & IniFile)

        If bDebugMode Then dfile.WriteLine("sTmp = " & IniFile)

        ' The file name is appended directly, so a ClientPath of C:\Client\ gives
        ' C:\Client\ObsalinMakro.ini. With no ClientPath in either key, IniFile is only the bare
        ' file name.
        IniFile = IniFile & "ObsalinMakro.ini"
        If bDebugMode Then dfile.WriteLine("IniFile: " & IniFile)

        If bDebugMode Then dfile.WriteLine(Str(Now.ToOADate()) & " Start read Bigini")
        ' A per-user Macros\Language value replaces the language taken from Outlook. The INI
        ' System/Language entry is read only when this lookup returns an empty string, and the
        ' language taken from Outlook stays when neither names one.
        tmp = Language
        Language = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\Macros", "Language")
        If Language = "" Then
            ' The code relies on OBSALINReadBigIni writing the entry it reads into its fourth
            ' argument. Every later call passes the field or buffer it fills in the same way.
            OBSALINReadBigIni(IniFile, "System", "Language", Language)
        End If
        If Language = "" Then Language = tmp
        If bDebugMode Then dfile.WriteLine("Language = " & Language)
        ' Prefer and TreeViewStart come from the System section, so they do not depend on the
        ' chosen language.
        OBSALINReadBigIni(IniFile, "System", "Prefer", ObsalinTitle)
        If bDebugMode Then dfile.WriteLine("Prefer = " & ObsalinTitle)
        OBSALINReadBigIni(IniFile, "System", "TreeViewStart", sTreeViewStart)
        If bDebugMode Then dfile.WriteLine("TreeViewStart " & sTreeViewStart)

        ' sTmp is a shared scratch buffer: each read overwrites it just before the caption that
        ' uses it is assigned. Because of this, the order of each read followed by its assignment
        ' must stay paired.
        Dim sTmp As String
        OBSALINReadBigIni(IniFile, Language, "OL_DlgConfigTitle", sTmp)
        ConfigFrm.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgConfigCheckBoxTxt", sTmp)
        ConfigFrm.AutoTransfer.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgNote", sTmp)
        ConfigFrm.Note.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_CheckArchive", sTmp)
        ConfigFrm.CheckArchive.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_GetArchiveName", sTmp)
        ConfigFrm.GetArchiveName.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_WrongArchive", OL_WrongArchive)

        ' Pattern for CheckArchive, used again for ObsalinObjTypeMail and both prefix checkboxes.
        ' A non-empty per-user value decides alone: "1" checks the box and any other text, such as
        ' "0", unchecks it. Only an empty per-user value lets the machine value decide, and there
        ' anything but "1", including empty, unchecks the box.
        Dim b As String
        b = ""
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "CheckArchive")
        If b <> "" Then
            If b = "1" Then
                ConfigFrm.CheckArchive.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                ConfigFrm.CheckArchive.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        Else
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "CheckArchive")
            If b = "1" Then
                ConfigFrm.CheckArchive.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                ConfigFrm.CheckArchive.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If

        ' The text box is filled straight from the per-user value, then from the machine value if
        ' that is empty. It can end up empty.
        ConfigFrm.EmailArchive.Text = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "EmailArchive")
        If ConfigFrm.EmailArchive.Text = "" Then
            ConfigFrm.EmailArchive.Text = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "EmailArchive")
        End If

        ' The INI's OL_InboxDefault text is put into AutoSaveBtnTarget only when neither key holds
        ' AutoSaveBtnTarget. A value found in either key leaves the text box as it is in this
        ' method.
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSaveBtnTarget")
        If b = "" Then
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSaveBtnTarget")
            If b = "" Then
                OBSALINReadBigIni(IniFile, Language, "OL_InboxDefault", sTmp)
                ConfigFrm.AutoSaveBtnTarget.Text = sTmp
            End If
        End If

        ' Same rule for AutoSendTarget, using the OL_OutboxDefault text.
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSendTarget")
        If b = "" Then
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSendTarget")
            If b = "" Then
                OBSALINReadBigIni(IniFile, Language, "OL_OutboxDefault", sTmp)
                ConfigFrm.AutoSendTarget.Text = sTmp
            End If
        End If

        ' The sent-items target gets the OL_OutboxDefault text when neither hive holds
        ' AutoSaveBtnTargetSended.
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSaveBtnTargetSended")
        If b = "" Then
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSaveBtnTargetSended")
            If b = "" Then
                OBSALINReadBigIni(IniFile, Language, "OL_OutboxDefault", sTmp)
                ConfigFrm.AutoSaveBtnTargetSended.Text = sTmp
            End If
        End If

        ' save as mimie for UniCode
        sUseUniCodeMsgFormat = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "UseUniCodeMsgFormat")
        ' Unlike sUseHtmlInsteadOfTxt, this setting never stays empty: with no value in either key
        ' it becomes "0".
        If sUseUniCodeMsgFormat = "" Then
            sUseUniCodeMsgFormat = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "UseUniCodeMsgFormat")
            If sUseUniCodeMsgFormat = "" Then
                sUseUniCodeMsgFormat = "0"
            End If
        End If


        b = ""
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ObsalinObjTypeMail")
        If b <> "" Then
            If b = "1" Then
                ConfigFrm.ObsalinObjTypeMail.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                ConfigFrm.ObsalinObjTypeMail.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        Else
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "ObsalinObjTypeMail")
            If b = "1" Then
                ConfigFrm.ObsalinObjTypeMail.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                ConfigFrm.ObsalinObjTypeMail.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        End If

        ' Define and read MaxRecipientsCount
        MaxRecipientsCount = 1000
        ' sMaxRecipientsCount keeps the raw string next to the number. For example, a per-user
        ' "250" gives "250" and 250, while no value in either key gives "1000" and 1000.
        sMaxRecipientsCount = ""

        sMaxRecipientsCount = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "MaxRecipientsCount")
        If sMaxRecipientsCount = "" Then
            sMaxRecipientsCount = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "MaxRecipientsCount")
            If sMaxRecipientsCount = "" Then
                MaxRecipientsCount = 1000
                sMaxRecipientsCount = "1000"
            Else
                MaxRecipientsCount = Val(sMaxRecipientsCount)
            End If
        Else
            ' Val of a value with no leading digits yields 0 here rather than the 1000 default,
            ' because the default is applied only to an empty string.
            MaxRecipientsCount = Val(sMaxRecipientsCount)
        End If

        b = ""
        ' The checkbox state also sets whether the AutoSavePrefix box is enabled, so the prefix
        ' can be edited only while the checkbox is checked. The same per-user-then-machine rule as
        ' CheckArchive applies.
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "SetPrefixForAutosavedDocuments")
        If b <> "" Then
            If b = "1" Then
                ConfigFrm.cbAutoSavePrefix.CheckState = System.Windows.Forms.CheckState.Checked
                ConfigFrm.AutoSavePrefix.Enabled = True
            Else
                ConfigFrm.cbAutoSavePrefix.CheckState = System.Windows.Forms.CheckState.Unchecked
                ConfigFrm.AutoSavePrefix.Enabled = False
            End If
        Else
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "SetPrefixForAutosavedDocuments")
            If b = "1" Then
                ConfigFrm.cbAutoSavePrefix.CheckState = System.Windows.Forms.CheckState.Checked
                ConfigFrm.AutoSavePrefix.Enabled = True
            Else
                ConfigFrm.cbAutoSavePrefix.CheckState = System.Windows.Forms.CheckState.Unchecked
                ConfigFrm.AutoSavePrefix.Enabled = False
            End If
        End If

        b = ""
        ' The autosave prefix may stay empty when neither key holds it.
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "AutoSavePrefix")
        If b = "" Then
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "AutoSavePrefix")
        End If
        ConfigFrm.AutoSavePrefix.Text = b


        b = ""
        ' Same pairing for archived documents: cbSavedPrefix enables or disables the
        ' ArchivedPrefix box.
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "SetPrefixForArchivedDocuments")
        If b <> "" Then
            If b = "1" Then
                ConfigFrm.cbSavedPrefix.CheckState = System.Windows.Forms.CheckState.Checked
                ConfigFrm.ArchivedPrefix.Enabled = True
            Else
                ConfigFrm.cbSavedPrefix.CheckState = System.Windows.Forms.CheckState.Unchecked
                ConfigFrm.ArchivedPrefix.Enabled = False
            End If
        Else
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "SetPrefixForArchivedDocuments")
            If b = "1" Then
                ConfigFrm.cbSavedPrefix.CheckState = System.Windows.Forms.CheckState.Checked
                ConfigFrm.ArchivedPrefix.Enabled = True
            Else
                ConfigFrm.cbSavedPrefix.CheckState = System.Windows.Forms.CheckState.Unchecked
                ConfigFrm.ArchivedPrefix.Enabled = False
            End If
        End If

        b = ""
        b = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "ArchivedPrefix")
        If b = "" Then
            b = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "ArchivedPrefix")
        End If
        ' Unlike AutoSavePrefix, the archived prefix is never left empty here: "[OBSALIN]" is used
        ' when neither hive holds a value.
        If b = "" Then
            b = "[OBSALIN]"
        End If
        ConfigFrm.ArchivedPrefix.Text = b

        Dim sTmpIgnoreAdditionalRecipients As String
        sTmpIgnoreAdditionalRecipients = ""
        ' This flat form gives the same result as the nested one above. A non-empty per-user value
        ' such as "0" skips the machine lookup and unchecks the box, and only "1" from either
        ' source checks it.
        sTmpIgnoreAdditionalRecipients = GetKeyValueEx(HKEY_CURRENT_USER, "Software\OBSALIN Digital\ELOoutl", "IgnoreAdditionalRecipients")
        If sTmpIgnoreAdditionalRecipients = "" Then
            sTmpIgnoreAdditionalRecipients = GetKeyValueEx(HKEY_LOCAL_MACHINE, "Software\WoW6432Node\OBSALIN Digital\ELOoutl", "IgnoreAdditionalRecipients")
        End If
        If sTmpIgnoreAdditionalRecipients = "1" Then
            ConfigFrm.IgnoreAdditionalRecipients.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            ConfigFrm.IgnoreAdditionalRecipients.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If


        ' From here on the checkbox and label captions come from the language section. Setting a
        ' caption does not touch the check states set above.
        OBSALINReadBigIni(IniFile, Language, "OL_ObsalinObjTypeMail", sTmp)
        ConfigFrm.ObsalinObjTypeMail.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_AutoSaveBtnTargetTxt", sTmp)
        ConfigFrm.AutoSaveBtnTargetTxt.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_AutoSavePrefixTxt", sTmp)
        ConfigFrm.cbAutoSavePrefix.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_SavedPrefixTxt", sTmp)
        ConfigFrm.cbSavedPrefix.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_IgnoreAdditionalRecipients", sTmp)
        ConfigFrm.IgnoreAdditionalRecipients.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_AutoSendTargetTxt", sTmp)
        ConfigFrm.AutoSendTargetTxt.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgConfigMsg", sTmp)
        ConfigFrm.Label1.Text = sTmp
        ' One INI entry captions two buttons: the config dialog's OK button and ColorDlg's
        ' Command1.
        OBSALINReadBigIni(IniFile, Language, "OL_DlgConfigBtnTxt", sTmp)
        ConfigFrm.OKButton.Text = sTmp
        ColorDlg.Command1.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgOwnIndex", sTmp)
        ConfigFrm.OwnIndex.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgAutoSendShowDialog", sTmp)
        ConfigFrm.AutoSendShowDialog.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "DlgShowEditObject", sTmp)
        ConfigFrm.ShowEditObject.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_RegAndOwnIndex", sTmp)
        ConfigFrm.RegAndOwnIndex.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_MyNameIndex", sTmp)
        ConfigFrm.MyNameIndex.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_NoDocLevel", sTmp)
        ConfigFrm.NotDocLevel.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgQueryDest", sTmp)
        ConfigFrm.ManualTarget.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgDeleteSavedDocuments", sTmp)
        ConfigFrm.DeleteSavedDocuments.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgSavDocMode", sTmp)
        ' The four tab captions are set by index 0 to 3, so TabStrip1 must already hold at least
        ' four pages. Otherwise the page indexer throws an out-of-range exception.
        ConfigFrm.TabStrip1.TabPages(0).Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_Options", sTmp)
        ConfigFrm.TabStrip1.TabPages(1).Text = sTmp
        ' OL_AutoTransfer is read again further down into AutoSendDlgAutoTarget. The tab caption
        ' and the auto-send option therefore show the same text.
        OBSALINReadBigIni(IniFile, Language, "OL_AutoTransfer", sTmp)
        ConfigFrm.TabStrip1.TabPages(2).Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_Extra", sTmp)
        ConfigFrm.TabStrip1.TabPages(3).Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_GrafikAttAsAtt", sTmp)
        ConfigFrm.PrinterAndFileAtt.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_PrinterAndAtt", sTmp)
        ConfigFrm.PrinterAndAtt.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_UsePrinter", sTmp)
        ConfigFrm.UsePrinter.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgMsgFormat", sTmp)
        ConfigFrm.MsgFormat.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgTxtFormat", sTmp)
        ConfigFrm.TxtFormat.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgAttAsSingle", sTmp)
        ConfigFrm.AttAsSingle.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgOnlyAtt", sTmp)
        ConfigFrm.OnlyAtt.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_ShowIndexForm", sTmp)
        ConfigFrm.ShowIndexForm.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_ShowSuccessMsg", sTmp)
        ConfigFrm.ShowSuccessMsg.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "DebugMode", sTmp)
        ConfigFrm.DebugMode.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "ObjShortWithA", sTmp)
        ConfigFrm.ObjShortWithA.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_OnlyMailbox", sTmp)
        ConfigFrm.OnlyMailbox.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "GotoId", sTmp)
        ConfigFrm.GotoId.Text = sTmp
        OBSALINReadBigIni(IniFile, Language, "OL_DlgMsgAttasDocs", sTmp)
        ConfigFrm.MsgFormatAttAsDocs.Text = sTmp

        ' Added Change of Button CaptionText in Extended Options
        OBSALINReadBigIni(IniFile, Language, "OL_DlgMsgAttasAtt", sTmp)
        ConfigFrm.DlgMsgAttasAtt.Text = sTmp

        ' Added Change of InfoText on Extended Options 
        OBSALINReadBigIni(IniFile, Language, "OL_AutoSaveBtnTargetTxtSended", sTmp)
        ConfigFrm.AutoSaveBtnTargetTxtSended.Text = sTmp

        ' Added Change of TextColor Caption of Config  
        OBSALINReadBigIni(IniFile, Language, "TxtColor", sTmp)
        ConfigFrm.ColorTxt.Text = sTmp
        ColorDlg.Text = sTmp

        'OBSALIN Archive Success-Msg
        OBSALINReadBigIni(IniFile, Language, "TransferSucceeded", sTmp)
        ShowMsg.msg.Text = sTmp

        'AutoSend Dialog
        OBSALINReadBigIni(IniFile, Language, "TransferOptions", AutoSendDlgTitle)
        AutoSendDialog.Text = AutoSendDlgTitle
        OBSALINReadBigIni(IniFile, Language, "OL_AutoTransfer", AutoSendDlgAutoTarget)
        AutoSendDialog.AutoTarget.Text = AutoSendDlgAutoTarget
        OBSALINReadBigIni(IniFile, Language, "TransferManually", AutoSendDlgManualTarget)
        AutoSendDialog.ManualTarget.Text = AutoSendDlgManualTarget
        OBSALINReadBigIni(IniFile, Language, "TxtCancel", AutoSendDlgCanceled)
        AutoSendDialog.CancelBtn.Text = AutoSendDlgCanceled
        OBSALINReadBigIni(IniFile, Language, "OL_NoTransfer", AutoSendDlgNoTransfer)
        AutoSendDialog.NoTransfer.Text = AutoSendDlgNoTransfer

        ' From here on the entries only fill fields for later messages and menu captions, and no
        ' control is touched.
        OBSALINReadBigIni(IniFile, Language, "ErrTransferToMailbox", OL_ErrorMoveToMailbox)

        OBSALINReadBigIni(IniFile, Language, "OL_PostAusgangNotExists", OL_PostAusgangNotExists)

        OBSALINReadBigIni(IniFile, Language, "OL_ErrorCreateIndex", OL_ErrorCreateIndex)
        OBSALINReadBigIni(IniFile, Language, "OL_PrefixCheckOn", OL_PrefixCheckOn)
        OBSALINReadBigIni(IniFile, Language, "OL_SelectIndex1", OL_SelectIndex1)
        ' INI keys and field names do not always match. ErrNotAllowed fills OL_SelectIndex2,
        ' ObsalinSearch fills OL_ObsalinSearch, and OL_ERRORDocumentExists fills
        ' OL_ErrorDocumentExists.
        OBSALINReadBigIni(IniFile, Language, "ErrNotAllowed", OL_SelectIndex2)
        OBSALINReadBigIni(IniFile, Language, "OL_SelectIndex3", OL_SelectIndex3)
        OBSALINReadBigIni(IniFile, Language, "OL_TransferDlgTitle", OL_TransferDlgTitle)
        ' The ObsalinActive entry fills both OL_StartOBSALIN and OL_ObsalinNotActivate further
        ' down.
        OBSALINReadBigIni(IniFile, Language, "ObsalinActive", OL_StartOBSALIN)
        ' ObsalinNotActive on the config dialog takes its caption from the ObsalinActive entry
        ' just read.
        ConfigFrm.ObsalinNotActive.Text = OL_StartOBSALIN
        OBSALINReadBigIni(IniFile, Language, "Error", OL_Error)
        OBSALINReadBigIni(IniFile, Language, "ErrTransferToArchive", OL_TransferToArchive)
        OBSALINReadBigIni(IniFile, Language, "ObsalinActive", OL_ObsalinNotActivate)
        OBSALINReadBigIni(IniFile, Language, "OL_QuestionMsg", OL_QuestionMsg)
        OBSALINReadBigIni(IniFile, Language, "OL_From", OL_From)
        OBSALINReadBigIni(IniFile, Language, "OL_Send", OL_Send)
        OBSALINReadBigIni(IniFile, Language, "OL_To", OL_To)
        OBSALINReadBigIni(IniFile, Language, "ErrSetAttrib", sErrSetAttrib)
        OBSALINReadBigIni(IniFile, Language, "OL_CC", OL_CC)
        OBSALINReadBigIni(IniFile, Language, "TooMuchSelected", sTooMuchSelected)
        OBSALINReadBigIni(IniFile, Language, "OL_Subject", OL_Subject)
        OBSALINReadBigIni(IniFile, Language, "OL_ObsalinConfig", OL_ObsalinConfig)
        OBSALINReadBigIni(IniFile, Language, "OL_ObsalinConfigSettings", OL_ObsalinConfigSettings)
        OBSALINReadBigIni(IniFile, Language, "OL_ObsalinArchive", OL_ObsalinArchive)
        OBSALINReadBigIni(IniFile, Language, "OL_ObsalinTransfer", OL_ObsalinTransfer)
        OBSALINReadBigIni(IniFile, Language, "OL_ObsalinArchiveTransfer", OL_ObsalinArchiveTransfer)
        OBSALINReadBigIni(IniFile, Language, "OL_MailboxOut", OL_MailboxOut)
        OBSALINReadBigIni(IniFile, Language, "SelectedEntries", sSelectedEntries)
        OBSALINReadBigIni(IniFile, Language, "ErrDelete", sErrDelete)
        OBSALINReadBigIni(IniFile, Language, "OL_MailboxAdministration", OL_MailboxAdministration)
        OBSALINReadBigIni(IniFile, Language, "OL_ErrorCreateEmailFolder", OL_ErrorCreateEmailFolder)

        OBSALINReadBigIni(IniFile, Language, "OL_ErrorCreateUserFolder", OL_ErrorCreateUserFolder)


        OBSALINReadBigIni(IniFile, Language, "OL_ErrorCreateIndexX", OL_ErrorCreateIndexX)
        OBSALINReadBigIni(IniFile, Language, "OL_ERRORDocumentExists", OL_ErrorDocumentExists)
        OBSALINReadBigIni(IniFile, Language, "OL_MailSave", OL_MailSave)
        OBSALINReadBigIni(IniFile, Language, "OL_WithoutName", OL_WithoutName)
        OBSALINReadBigIni(IniFile, Language, "OL_PrtTimeOut", OL_PrtTimeOut)
        OBSALINReadBigIni(IniFile, Language, "OL_OnlyForWinNT", OL_OnlyForWinNT)
        OBSALINReadBigIni(IniFile, Language, "OL_PrintDirNotEmpty", OL_PrintDirNotEmpty)
        OBSALINReadBigIni(IniFile, Language, "ObsalinSearch", OL_ObsalinSearch)
        OBSALINReadBigIni(IniFile, Language, "NothingFound", sNothingFound)
        OBSALINReadBigIni(IniFile, Language, "DlgActive", sDlgActive)
        OBSALINReadBigIni(IniFile, Language, "OL_AskToDelete", OL_AskToDelete)
        OBSALINReadBigIni(IniFile, Language, "OL_ErrWrongConditions", ErrWrongConditions)
        OBSALINReadBigIni(IniFile, Language, "ErrNoSystemAccess", ErrNoSystemAccess)

        OBSALINReadBigIni(IniFile, Language, "CollectSelectedEntries", CollectSelectedEntries)
        OBSALINReadBigIni(IniFile, Language, "OL_ReadMail", OL_ReadMail)
        OBSALINReadBigIni(IniFile, Language, "UnKnown", UnKnown)
        OBSALINReadBigIni(IniFile, Language, "OL_SaveEmail", OL_SaveEmail)
        OBSALINReadBigIni(IniFile, Language, "OL_TransferMsg", OL_TransferMsg)
        OBSALINReadBigIni(IniFile, Language, "ContactMask", ContactMask)
        OBSALINReadBigIni(IniFile, Language, "NoSubject", NoSubject)
        OBSALINReadBigIni(IniFile, Language, "MoreText", MoreText)
        OBSALINReadBigIni(IniFile, Language, "AutomaticTransfer", AutomaticTransfer)
        OBSALINReadBigIni(IniFile, Language, "NoRightToWrite1", NoRightToWrite1)
        OBSALINReadBigIni(IniFile, Language, "NoRightToWrite2", NoRightToWrite2)
        OBSALINReadBigIni(IniFile, Language, "NoObsalinTarget", NoObsalinTarget)
        OBSALINReadBigIni(IniFile, Language, "ErrorSaveAs", sErrSaveAs)

        OBSALINReadBigIni(IniFile, Language, "OL_NoCdoInstalled", sOL_NoCdoInstalled)

        OBSALINReadBigIni(IniFile, Language, "OL_TooMuchRecipients", sTooMuchRecipients)

        ' Both timestamps are OLE Automation dates, counted in days. Their difference gives the
        ' reading time as a fraction of a day; for example, 0.00001 days is about 0.86 seconds.
        ' Str puts a leading space before positive numbers.
        If bDebugMode Then dfile.WriteLine(Str(Now.ToOADate()) & " End read Bigini")

        If bDebugMode Then
            dfile.WriteLine("IniFile: " & IniFile)
            dfile.WriteLine("Language: " & Language)
            dfile.WriteLine("Title: " & ObsalinTitle)
            ' Despite its label, this line prints the current content of sTmp, which is the
            ' TransferSucceeded text read last into that buffer.
            dfile.WriteLine("OL_DlgConfigTitle: " & sTmp)
        End If
    End Function
#End Region

End Class
