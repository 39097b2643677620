Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class Outladdin

#Region "Functions and Subs used to change ficturosly the locktime value of Windows"
    ' Get the operating system using the GetVersion
    ' call, the lock time can only be set on newer
    ' versions of Windows.

    Private Function ChangeLockTime(ByRef Time As Integer, ByRef Mode As Short) As Integer

        ' Only Mode 2 sets the result. Modes 0 and 1, any other mode, and older systems all return
        ' 0.
        If bDebugMode Then dfile.WriteLine("In function ChangeLockTime")

        Const SPI_GETFOREGROUNDLOCKTIMEOUT = &H2000
        Const SPI_SETFOREGROUNDLOCKTIMEOUT = &H2001
        Const UINT_PARAM = 0

        Dim dummy As Integer
        Dim OldTime As Integer
        Dim OsVersion As Integer
        Dim NtVersion As Short
        Dim iWinVersion As Short
        Dim ret As Boolean

        OsVersion = GetVersion()

        'Low byte is the major version
        iWinVersion = OsVersion And &HFF

        'Dividing by 256 shifts the second byte down
        '& &FF to mask a byte value
        NtVersion = (OsVersion / 2 ^ 8) And &HFF

        ' Windows 2000 and later report major version 5 or higher. Version 4 passes only with a
        ' second byte of at least 90. For example, a low word of 0x0105 gives major 5 and minor 1,
        ' which passes.
        If (iWinVersion = 4 And NtVersion >= 90) Or iWinVersion >= 5 Then
            If bDebugMode Then dfile.WriteLine("OS ready to set LockTime")

            'Mode=(0) to disable the value, (1) to set a new value, (2) to get the pr-reg value

            'disable value
            If Mode = 0 Then ret = SetSystemParametersInfoA(SPI_SETFOREGROUNDLOCKTIMEOUT, 0, 0, 2)

            'set the new value
            If Mode = 1 Then ret = SetSystemParametersInfoA(SPI_SETFOREGROUNDLOCKTIMEOUT, 0, Time, 2)

            'get the prereg value
            If Mode = 2 Then
                ret = GetSystemParametersInfoA(SPI_GETFOREGROUNDLOCKTIMEOUT, 0, OldTime, UINT_PARAM)
                'Return value
                dummy = OldTime
            End If

        End If

        If bDebugMode Then dfile.WriteLine("End function ChangeLockTime")

        Return dummy
    End Function
#End Region

#Region "ShowInfoMsg1 Sub (frmNorvoBex is separated on MTApart, so I cannot call the ShowErrMsg directly)"
    Public Function ShowInfoMsg1(ByRef s As String, ByRef sItem As String, ByRef sAtt As String, ByRef ss As String)

        Dim sTemp As String

        ' The caller's msg text is saved so that it can be put back after the notice hides.
        sTemp = ShowMsg.msg.Text

        ShowMsg.msg.Text = ss
        ShowMsg.Text = s
        ShowMsg.OlItem.Text = sItem
        ShowMsg.OlAtt.Text = sAtt
        ShowMsg.Timer1.Enabled = True
        ShowMsg.Timer1.Interval = 2000

        Me.AlwaysOnTop(ShowMsg, True)
        ShowMsg.Show()
        ShowMsg.Timer1.Start()

        ' The loop ends only when Timer1.Enabled turns False, and nothing in this method clears
        ' it. DoEvents keeps Outlook responsive meanwhile, so other handlers, including another
        ' call here, can run during the wait.
        While ShowMsg.Timer1.Enabled
            System.Windows.Forms.Application.DoEvents()
        End While
        ShowMsg.Hide()

        ' Restore the caller's text.
        ShowMsg.msg.Text = sTemp

    End Function
#End Region

    Public Function CollectAttachments(ByRef io As Object) As String

        If bDebugMode Then dfile.WriteLine("In function CollectAttachments")

        Dim sTemp As String
        Dim i As Short
        ' The prefix is padded to the width of the continuation indent, so all names line up in
        ' one column. For a.pdf and b.doc this gives "Attachments:          a.pdf", then the
        ' indent and b.doc, then the dashed line.
        sTemp = "Attachments:          "
        With io
            For i = 1 To .Attachments.Count
                If i = .Attachments.Count Then
                    sTemp = sTemp & .Attachments.Item(i).DisplayName.ToString & vbNewLine
                Else
                    sTemp = sTemp & .Attachments.Item(i).DisplayName.ToString & vbNewLine & "                      "
                End If
            Next
        End With
        ' With no attachments the prefix still gets its own line before the separator.
        If io.Attachments.Count = 0 Then sTemp = sTemp & vbNewLine
        sTemp = sTemp & "------------------------------------------------------------" & vbNewLine & vbNewLine

        Return sTemp

    End Function

#Region "Get SmtpAddress Routines"

    Public Function GetSmtpAddressSender(ByRef EntryId As String) As String

        ' Only the CDO lookup is guarded. A failed GetMessage leaves Recips as Nothing and gives
        ' "".
        On Error Resume Next

        If bDebugMode Then dfile.WriteLine("In function GetSmtpAddressSender")

        Dim Recips, oFld, Addr As Object
        Dim AddressEntries
        Dim strSMTP As String

        'get smtp address using CDO
        If gobjCDO Is Nothing Then

            MsgBox("Impossible to get the smtp address. " & _
                        "CDO (Collaboration Data Objects) must be installed.")

            On Error GoTo 0
            Return ""

        Else
            If bDebugMode Then dfile.WriteLine("Mapi session found, cdo is installed.")
        End If

        Recips = gobjCDO.GetMessage(EntryId)

        If Recips Is Nothing Then

            On Error GoTo 0

            If bDebugMode Then dfile.WriteLine("CDO no message")

            Return ""

        Else
            If bDebugMode Then dfile.WriteLine("CDO message found")

        End If

        ' From here on, errors go to the caller.
        On Error GoTo 0

        If Recips.Sender.Type = "EX" Then

            If bDebugMode Then dfile.WriteLine("Type = EX")

            oFld = Recips.sender
            AddressEntries = oFld.Fields(&H800F101E)

            ' Take the first entry with the "SMTP:" prefix. If none matches, strSMTP is never
            ' assigned and Nothing is returned.
            For Each Addr In AddressEntries.Value
                If Left(Addr, 5) = "SMTP:" Then
                    strSMTP = Mid(Addr, 6)
                    If bDebugMode Then dfile.WriteLine("Address=" & strSMTP)
                    Exit For
                End If
            Next

            Return strSMTP

        End If

        If bDebugMode Then dfile.WriteLine("No EX, Address=" & Recips.Sender.Address)

        Return Recips.sender.Address

    End Function

    Public Function GetSmtpAddressRecipient(ByRef EntryId As String, ByRef Index As Integer) As String

        On Error Resume Next

        If bDebugMode Then dfile.WriteLine("In function GetSmtpAddressRecipient")

        Dim strID As String
        Dim strSMTP As String
        Dim Addr As Object

        'get smtp address using CDO
        If gobjCDO Is Nothing Then

            If bDebugMode Then dfile.WriteLine("CDO not installed")

            MsgBox("Impossible to get the smtp address. " & _
                        "CDO (Collaboration Data Objects) must be installed.")

            On Error GoTo 0
            Return ""

        Else
            If bDebugMode Then dfile.WriteLine("Mapi session found, cdo is installed.")
        End If

        OMsg = gobjCDO.GetMessage(EntryId)

        If OMsg Is Nothing Then
            On Error GoTo 0
            Return ""
        Else
            If bDebugMode Then dfile.WriteLine("Mapi session found")
        End If

        On Error GoTo 0

        With OMsg
            strID = .Recipients(Index).Address
        End With

        If bDebugMode Then dfile.WriteLine("Address string is: " & strID)

        'check if recip is EX, or SMTP
        If InStr(UCase(strID), "EX:") = 1 Then

            ' An EX address that already holds "@" gives "", not the address itself.
            If InStr(strID, "@") <= 0 Then

                'exchange, for some reason we have to double click the
                'recipient again for this to become available
                With OMsg
                    ' This is the same tag that GetSmtpAddressForSender names PR_SMTP_ADDRESS.
                    Addr = .Recipients(Index).AddressEntry.Fields(&H39FE001E)
                End With

                strSMTP = Addr.Value

            Else

                strSMTP = ""

            End If

        ElseIf InStr(UCase(strID), "SMTP:") = 1 Then

            strSMTP = Right(strID, Len(strID) - 5)

        Else

            strSMTP = ""

        End If

        'free addr
        Addr = Nothing

        If bDebugMode Then dfile.WriteLine("End function GetSmtpAddressRecipient with: " & strSMTP)

        Return strSMTP

    End Function

    'Get the Smtp address for recipients
    Function GetSmtpAddressForRecipients(ByVal mail As Outlook.MailItem) As String
        Dim smtpAddress As String = ""

        Dim pa As Outlook.PropertyAccessor
        Dim recip As Outlook.Recipient
        Dim recips As Outlook.Recipients = mail.Recipients

        For Each recip In recips
            pa = recip.PropertyAccessor

            If (smtpAddress = "") Then
                smtpAddress = pa.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x39FE001E")
            Else
                smtpAddress = smtpAddress & "; " & pa.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x39FE001E")
            End If
        Next

        Return smtpAddress
    End Function

    'Get the Smtp address for the sender
    Function GetSmtpAddressForSender(ByVal mail As Outlook.MailItem) As String
        ' Any error shows a message box and returns whatever smtpAddress held at that point,
        ' possibly "".
        On Error GoTo catch_e
        Dim smtpAddress As String = "" 'the result
        Dim ns As Outlook.NameSpace = mail.Session

        'Is this email from the internet or within the exchange org
        If mail.SenderEmailType <> "EX" Then
            'From someone outside the exchange organization
            '    then we can just use the sender smtp address property
            smtpAddress = mail.SenderEmailAddress
        Else
            'From an Exchange User - the SENDER_SMTP_ADDRESS isn't available 
            '   as an Outlook field (MailItem.Fields) but is present in the 
            '   PropertyAccessor so use the PropertyAccessor
            Dim PR_SENT_REPRESENTING_ENTRYID As String = "http://schemas.microsoft.com/mapi/proptag/0x00410102"
            Dim ae As Outlook.AddressEntry
            Dim sender_email_address As String

            ' GetAddressEntryFromID takes the entry ID as a hex string, so the binary property is
            ' converted first.
            sender_email_address = mail.PropertyAccessor.BinaryToString( _
                                    mail.PropertyAccessor.GetProperty(PR_SENT_REPRESENTING_ENTRYID))

            ae = ns.GetAddressEntryFromID(sender_email_address)

            'Check if we were able to retrieve GAL AddressEntry, use this
            'to retrieve the 'real' smtpaddress instead of the interenal Exchange address
            If ae Is Nothing Then Return smtpAddress

            'This call to GetExchangeUser only valid for Exchange Users 
            '   (AddressEntryUserType.olExchangeUserAddressEntry) 
            '   and remote Exchange Users
            '   (AddressEntryUserType.olExchangeRemoteUserAddressEntry)
            If ae.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeUserAddressEntry Or _
              ae.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeRemoteUserAddressEntry Then
                Dim eu As Outlook.ExchangeUser
                eu = ae.GetExchangeUser
                ' Return "" when the entry cannot give an ExchangeUser.
                If eu Is Nothing Then Return smtpAddress

                smtpAddress = eu.PrimarySmtpAddress
            Else
                Dim PR_SMTP_ADDRESS As Object = "http://schemas.microsoft.com/mapi/proptag/0x39FE001E"
                smtpAddress = ae.PropertyAccessor.GetProperty(PR_SMTP_ADDRESS)
            End If
        End If

exit_f:
        Return smtpAddress

catch_e:
        MsgBox("error=" & Err.Number & " " & Err.Description)
        Resume exit_f
    End Function
#End Region

    'Set a form always on TOP option
    Public Sub AlwaysOnTop(ByRef myfrm As System.Windows.Forms.Form, _
        ByRef SetOnTop As Boolean)
        Dim lFlag As Integer

        'the "alwaysontop" option is based on this win32 api call
        If SetOnTop Then
            lFlag = -1 'HWND_TOPMOST
        Else
            lFlag = -2 'HWND_NOTOPMOST
        End If

        ' Converting pixels to twips and dividing by TwipsPerPixel comes back to pixels. The form
        ' is centred on the primary screen: a 1920-pixel screen and a 400-pixel form give x = 760.
        ' Clearing topmost also re-centres the form.
        SetWindowPos(myfrm.Handle.ToInt32, lFlag, _
            (Compatibility.VB6.PixelsToTwipsX(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width) - Compatibility.VB6.PixelsToTwipsX(myfrm.Width)) / 2 / Compatibility.VB6.TwipsPerPixelX, _
            (Compatibility.VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) - Compatibility.VB6.PixelsToTwipsY(myfrm.Height)) / 2 / Compatibility.VB6.TwipsPerPixelY, _
            Compatibility.VB6.PixelsToTwipsX(myfrm.Width) / Compatibility.VB6.TwipsPerPixelX, _
            Compatibility.VB6.PixelsToTwipsY(myfrm.Height) / Compatibility.VB6.TwipsPerPixelY, _
            64)
    End Sub

End Class
