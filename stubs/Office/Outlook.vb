' Stand-in for Microsoft.Office.Interop.Outlook (Outlook's object model), which no registry serves:
' the members the add-in calls, over a mail folder on disk. The folder holds the folders "Inbox" and
' "Sent Items"; each mail is a text file: header lines "From: Name <address>", "To: Name <address>;
' Name <address>", "Subject: ...", "Date: ..." (received), one "Attachment: path" line per attachment
' (relative to the mail file), any other "Name: value" line is a property; a blank line; the body.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlSaveAsType
        olTXT = 0
        olMSG = 3
        olHTML = 5
        olMSGUnicode = 9
        olMHTML = 10
    End Enum

    Public Enum OlDefaultFolders
        olFolderSentMail = 5
        olFolderInbox = 6
    End Enum

    Public Enum OlAddressEntryUserType
        olExchangeUserAddressEntry = 0
        olExchangeRemoteUserAddressEntry = 5
        olSmtpAddressEntry = 30
    End Enum

    Public Class Application
        Public Event ItemSend(ByVal Item As Object, ByRef Cancel As Boolean)

        Private ReadOnly ns As [NameSpace]
        Private ReadOnly explorer As Explorer

        Public Sub New(ByVal mailFolder As String)
            ns = New [NameSpace](Path.GetFullPath(mailFolder))
            explorer = New Explorer()
        End Sub

        ''' <summary>
        ''' Version is fixed here, while Outlook reports the version of the program actually
        ''' installed.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0.0.0"
        Public ReadOnly Property LanguageSettings As New Microsoft.Office.Core.LanguageSettings

        Public Function ActiveExplorer() As Explorer
            Return explorer
        End Function

        ''' <summary>
        ''' The Type argument is ignored and the one namespace built in the constructor comes back
        ''' each time; Outlook supports only "MAPI" as the type.
        ''' </summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return ns
        End Function

        ''' <summary>The host's send: raises ItemSend and gives True when a handler cancelled it.</summary>
        Public Function RaiseItemSend(ByVal Item As Object) As Boolean
            Dim cancel As Boolean = False
            RaiseEvent ItemSend(Item, cancel)
            Return cancel
        End Function
    End Class

    Public Class [NameSpace]
        Friend ReadOnly Root As String

        Friend Sub New(ByVal root As String)
            Me.Root = root
            CurrentUser = New Recipient(Environment.UserName, Environment.UserName & "@localhost")
        End Sub

        Public ReadOnly Property CurrentUser As Recipient

        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            ' Any folder type other than olFolderSentMail gives the Inbox here, unlike Outlook,
            ' which returns the default folder that was asked for.
            Return New MAPIFolder(Me, If(FolderType = OlDefaultFolders.olFolderSentMail, "Sent Items", "Inbox"))
        End Function

        ''' <summary>An entry id here is the hex of the address's ASCII bytes.</summary>
        Public Function GetAddressEntryFromID(ByVal ID As String) As AddressEntry
            Dim bytes = Enumerable.Range(0, ID.Length \ 2).Select(Function(i) Convert.ToByte(ID.Substring(2 * i, 2), 16)).ToArray()
            Return New AddressEntry(Text.Encoding.ASCII.GetString(bytes))
        End Function
    End Class

    Public Class MAPIFolder
        Private ReadOnly ns As [NameSpace]

        Friend Sub New(ByVal ns As [NameSpace], ByVal name As String)
            Me.ns = ns
            Me.Name = name
            Directory.CreateDirectory(FolderPath)
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property FolderPath As String
            Get
                Return Path.Combine(ns.Root, Name)
            End Get
        End Property

        ''' <summary>The mails of the folder, by file name.</summary>
        Public ReadOnly Property Items As List(Of MailItem)
            Get
                ' A new List is read from disk on each call, so it is indexed from 0, unlike
                ' Outlook's Items collection, which counts from 1.
                Return Directory.GetFiles(FolderPath).OrderBy(Function(f) f, StringComparer.Ordinal) _
                    .Select(Function(f) New MailItem(ns, f)).ToList()
            End Get
        End Property
    End Class

    Public Class Explorer
        Private ReadOnly items As New List(Of Object)

        Public ReadOnly Property Selection As Selection
            Get
                Return New Selection(items.ToList())
            End Get
        End Property

        Public Sub ClearSelection()
            items.Clear()
        End Sub

        Public Sub AddToSelection(ByVal Item As Object)
            items.Add(Item)
        End Sub

        ''' <summary>
        ''' Does nothing in this stub; in Outlook it brings the explorer window to the front.
        ''' </summary>
        Public Sub Activate()
        End Sub
    End Class

    Public Class Selection
        Inherits ItemList(Of Object)

        Friend Sub New(ByVal list As List(Of Object))
            MyBase.New(list)
        End Sub
    End Class

    Public Class MailItem
        Private ReadOnly ns As [NameSpace]
        Private file As String
        Private ReadOnly props As New Dictionary(Of String, Object)
        Private ReadOnly attachmentPaths As New List(Of String)
        Private recipientLine As String = ""

        Public Sub New(ByVal ns As [NameSpace], ByVal file As String)
            Me.ns = ns
            Me.file = Path.GetFullPath(file)
            Dim lines = System.IO.File.ReadAllLines(Me.file)
            Dim i As Integer = 0
            While i < lines.Length AndAlso lines(i) <> ""
                Dim colon = lines(i).IndexOf(": ")
                If colon > 0 Then
                    Dim value = lines(i).Substring(colon + 2)
                    Select Case lines(i).Substring(0, colon).ToLowerInvariant()
                        Case "from"
                            SenderName = NamePart(value)
                            SenderEmailAddress = AddressPart(value)
                        Case "to" : recipientLine = value
                        Case "subject" : Subject = value
                        Case "date" : ReceivedTime = Date.Parse(value, Globalization.CultureInfo.InvariantCulture)
                        Case "attachment" : attachmentPaths.Add(value)
                        Case Else : props(lines(i).Substring(0, colon)) = value
                    End Select
                End If
                i += 1
            End While
            Body = String.Join(vbCrLf, lines.Skip(i + 1))
            CreationTime = System.IO.File.GetCreationTime(Me.file)
            If ReceivedTime = Nothing Then ReceivedTime = CreationTime
        End Sub

        Private Shared Function NamePart(ByVal value As String) As String
            Dim lt = value.IndexOf("<"c)
            Return If(lt < 0, value, value.Substring(0, lt)).Trim()
        End Function

        Private Shared Function AddressPart(ByVal value As String) As String
            Dim lt = value.IndexOf("<"c)
            Return If(lt < 0, value, value.Substring(lt + 1).TrimEnd(">"c)).Trim()
        End Function

        Public Property Subject As String = ""
        Public Property Body As String
        Public Property BodyFormat As Integer = 1
        Public ReadOnly Property SenderName As String = ""
        Public ReadOnly Property SenderEmailAddress As String = ""
        ''' <summary>
        ''' SenderEmailType is always "SMTP" here, where Outlook gives "EX" for Exchange senders;
        ''' MessageClass below is likewise fixed at "IPM.Note" whatever the file holds.
        ''' </summary>
        Public ReadOnly Property SenderEmailType As String = "SMTP"
        Public ReadOnly Property CreationTime As Date
        Public ReadOnly Property ReceivedTime As Date
        Public ReadOnly Property MessageClass As String = "IPM.Note"

        Public ReadOnly Property ReceivedByName As String
            Get
                Return ns.CurrentUser.Name
            End Get
        End Property

        Public ReadOnly Property Recipients As Recipients
            Get
                Return New Recipients(recipientLine.Split(";"c).Where(Function(r) r.Trim() <> "") _
                    .Select(Function(r) New Recipient(NamePart(r), AddressPart(r))).ToList())
            End Get
        End Property

        Public ReadOnly Property Attachments As Attachments
            Get
                Dim dir = Path.GetDirectoryName(file)
                Return New Attachments(attachmentPaths.Select(Function(a) New Attachment(Path.Combine(dir, a))).ToList())
            End Get
        End Property

        ''' <summary>The mail's file, for the host.</summary>
        Public ReadOnly Property FilePath As String
            Get
                Return file
            End Get
        End Property

        ''' <summary>Unique per mail: the hex of its file's path.</summary>
        Public ReadOnly Property EntryID As String
            Get
                Return String.Concat(Text.Encoding.UTF8.GetBytes(file).Select(Function(b) b.ToString("X2")))
            End Get
        End Property

        Public ReadOnly Property Size As Integer
            Get
                Return CInt(New FileInfo(file).Length)
            End Get
        End Property

        Public ReadOnly Property Parent As MAPIFolder
            Get
                Return New MAPIFolder(ns, Path.GetFileName(Path.GetDirectoryName(file)))
            End Get
        End Property

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return ns
            End Get
        End Property

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return New PropertyAccessor(props)
            End Get
        End Property

        ''' <summary>The mail as its file holds it: header lines, a blank line, the body.</summary>
        Private Function FileText() As String
            Dim lines As New List(Of String) From {"From: " & SenderName & " <" & SenderEmailAddress & ">", "To: " & recipientLine,
                "Subject: " & Subject, "Date: " & ReceivedTime.ToString("s")}
            lines.AddRange(attachmentPaths.Select(Function(a) "Attachment: " & a))
            lines.AddRange(props.Select(Function(p) p.Key & ": " & Convert.ToString(p.Value, Globalization.CultureInfo.InvariantCulture)))
            Return String.Join(vbCrLf, lines) & vbCrLf & vbCrLf & Body
        End Function

        ''' <summary>
        ''' Every save type other than olHTML and olMHTML writes the same plain text, so olMSG and
        ''' olMSGUnicode give no Outlook message file as they do in Outlook.
        ''' </summary>
        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = OlSaveAsType.olMSG)
            If CInt(Type) = OlSaveAsType.olHTML OrElse CInt(Type) = OlSaveAsType.olMHTML Then
                System.IO.File.WriteAllText(Path, "<html><body><pre>" & Net.WebUtility.HtmlEncode(FileText()) & "</pre></body></html>")
            Else
                System.IO.File.WriteAllText(Path, FileText())
            End If
        End Sub

        Public Sub Save()
            ' Attachment paths stay relative to the mail's own folder.
            System.IO.File.WriteAllText(file, FileText())
        End Sub

        Public Sub Delete()
            ' Removes the file outright, whereas Outlook's Delete moves the item to the Deleted
            ' Items folder.
            System.IO.File.Delete(file)
        End Sub

        ''' <summary>Moves the mail's file into the folder; copies of its attachments go along. In its own folder it stays.</summary>
        Public Function Move(ByVal DestFldr As MAPIFolder) As MailItem
            Dim dir = Path.GetDirectoryName(file)
            If dir = DestFldr.FolderPath Then Return Me
            For Each a In attachmentPaths
                Dim target = Path.Combine(DestFldr.FolderPath, a)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                System.IO.File.Copy(Path.Combine(dir, a), target, True)
            Next
            Dim moved = Path.Combine(DestFldr.FolderPath, Path.GetFileName(file))
            System.IO.File.Delete(file)
            file = moved
            Save()
            Return Me
        End Function
    End Class

    ''' <summary>A collection counted from 1, as Outlook's are.</summary>
    Public Class ItemList(Of T)
        Implements IEnumerable

        Private ReadOnly list As List(Of T)

        Friend Sub New(ByVal list As List(Of T))
            Me.list = list
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As T
            Get
                Return list(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Recipients
        Inherits ItemList(Of Recipient)

        Friend Sub New(ByVal list As List(Of Recipient))
            MyBase.New(list)
        End Sub
    End Class

    Public Class Recipient
        Private ReadOnly smtp As String

        Friend Sub New(ByVal name As String, ByVal address As String)
            Me.Name = If(name = "", address, name)
            smtp = address
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return PropertyAccessor.OfAddress(smtp)
            End Get
        End Property
    End Class

    Public Class Attachments
        Inherits ItemList(Of Attachment)

        Friend Sub New(ByVal list As List(Of Attachment))
            MyBase.New(list)
        End Sub
    End Class

    Public Class Attachment
        Private ReadOnly source As String

        Friend Sub New(ByVal source As String)
            Me.source = source
        End Sub

        ''' <summary>olByValue: a copy of a file.</summary>
        Public ReadOnly Property Type As Integer = 1

        Public ReadOnly Property FileName As String
            Get
                Return Path.GetFileName(source)
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return FileName
            End Get
        End Property

        Public Sub SaveAsFile(ByVal Path As String)
            System.IO.File.Copy(source, Path, True)
        End Sub
    End Class

    Public Class PropertyAccessor
        Friend Const PR_SMTP_ADDRESS As String = "http://schemas.microsoft.com/mapi/proptag/0x39FE001E"

        Private ReadOnly props As Dictionary(Of String, Object)

        Friend Sub New(ByVal props As Dictionary(Of String, Object))
            Me.props = props
        End Sub

        ''' <summary>The accessor of a recipient or address entry: its SMTP address.</summary>
        Friend Shared Function OfAddress(ByVal address As String) As PropertyAccessor
            Return New PropertyAccessor(New Dictionary(Of String, Object) From {{PR_SMTP_ADDRESS, address}})
        End Function

        ''' <summary>A property the item doesn't have raises an error, as in Outlook.</summary>
        Public Function GetProperty(ByVal SchemaName As String) As Object
            If Not props.ContainsKey(SchemaName) Then Throw New System.Runtime.InteropServices.COMException("The property """ & SchemaName & """ is unknown or cannot be found.")
            Return props(SchemaName)
        End Function

        Public Sub SetProperty(ByVal SchemaName As String, ByVal Value As Object)
            props(SchemaName) = Value
        End Sub

        Public Function BinaryToString(ByVal Value As Object) As String
            If TypeOf Value Is Byte() Then Return String.Concat(CType(Value, Byte()).Select(Function(b) b.ToString("X2")))
            Return Convert.ToString(Value)
        End Function
    End Class

    Public Class AddressEntry
        Private ReadOnly address As String

        Friend Sub New(ByVal address As String)
            Me.address = address
        End Sub

        ''' <summary>
        ''' Every entry reports olSmtpAddressEntry here, even when the address came from an entry id
        ''' that Outlook would resolve to an Exchange user.
        ''' </summary>
        Public ReadOnly Property AddressEntryUserType As OlAddressEntryUserType = OlAddressEntryUserType.olSmtpAddressEntry

        ''' <summary>
        ''' Always returns an ExchangeUser, unlike Outlook, which gives Nothing for an entry that is
        ''' not an Exchange user.
        ''' </summary>
        Public Function GetExchangeUser() As ExchangeUser
            Return New ExchangeUser(address)
        End Function

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return PropertyAccessor.OfAddress(address)
            End Get
        End Property
    End Class

    Public Class ExchangeUser
        Friend Sub New(ByVal address As String)
            PrimarySmtpAddress = address
        End Sub

        Public ReadOnly Property PrimarySmtpAddress As String
    End Class

    ' Types the add-in only declares WithEvents.
    Public Class Explorers
    End Class
    Public Class Inspector
    End Class
    Public Class Inspectors
    End Class
    Public Class PostItem
    End Class
    Public Class ContactItem
    End Class
    Public Class DistListItem
    End Class
    Public Class AppointmentItem
    End Class
    Public Class TaskItem
    End Class
    Public Class JournalItem
    End Class
    Public Class DocumentItem
    End Class

End Namespace
