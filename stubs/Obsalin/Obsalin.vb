' Stand-in for the OBSALIN archive client's automation object (ProgIds OBSALIN.Professional and
' OBSALIN.Office), which can't be had here. A plain client that keeps what it is given: only the
' members the add-in calls. The archive lies on disk below OBSALIN_ARCHIVE (default: the temp
' folder's obsalin-archive): "Archive" is entry 1, the root; a structure entry is a folder with its
' index data in ".index"; a document is a file with its index data in "<file>.index"; "Postbox"
' holds the files waiting to be filed. All instances share one client state, as every CreateObject
' reaches the one running client.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms

''' <summary>An entry's index data, as kept in its sidecar file.</summary>
Public Class ArchiveEntry
    Public Id As Integer
    Public ParentId As Integer
    Public Type As Integer
    Public Mask As Integer
    Public ShortName As String = ""
    Public XDate As String = ""
    Public Memo As String = ""
    Public Colour As Integer
    Public Info As Integer
    Public Guid As String = ""
    Public ReadOnly Fields As New SortedDictionary(Of Integer, String)
    Public ReadOnly Links As New List(Of Integer)
    Public ReadOnly References As New List(Of Integer)
    Public ReadOnly Attachments As New List(Of String)
    ''' <summary>The folder of a structure entry, the file of a document.</summary>
    Public Path As String

    Public ReadOnly Property SidecarPath As String
        Get
            Return If(Type < 254, IO.Path.Combine(Path, ".index"), Path & ".index")
        End Get
    End Property

    Public Sub Save()
        Dim lines As New List(Of String) From {"Id: " & Id, "Parent: " & ParentId, "Type: " & Type, "Mask: " & Mask,
            "Short: " & ShortName, "Date: " & XDate, "Colour: " & Colour, "Info: " & Info, "Guid: " & Guid}
        lines.AddRange(Fields.Select(Function(f) "Field" & (f.Key + 1) & ": " & f.Value))
        lines.AddRange(Links.Select(Function(l) "Link: " & l))
        lines.AddRange(References.Select(Function(r) "Reference: " & r))
        lines.AddRange(Attachments.Select(Function(a) "Attachment: " & a))
        lines.Add("Memo:")
        lines.Add(Memo)
        File.WriteAllLines(SidecarPath, lines)
    End Sub

    Public Shared Function Load(ByVal sidecar As String) As ArchiveEntry
        Dim e As New ArchiveEntry
        Dim lines = File.ReadAllLines(sidecar)
        Dim i As Integer
        For i = 0 To lines.Length - 1
            If lines(i) = "Memo:" Then Exit For
            Dim colon = lines(i).IndexOf(": ")
            Dim name = lines(i).Substring(0, colon), value = lines(i).Substring(colon + 2)
            Select Case name
                Case "Id" : e.Id = CInt(value)
                Case "Parent" : e.ParentId = CInt(value)
                Case "Type" : e.Type = CInt(value)
                Case "Mask" : e.Mask = CInt(value)
                Case "Short" : e.ShortName = value
                Case "Date" : e.XDate = value
                Case "Colour" : e.Colour = CInt(value)
                Case "Info" : e.Info = CInt(value)
                Case "Guid" : e.Guid = value
                Case "Link" : e.Links.Add(CInt(value))
                Case "Reference" : e.References.Add(CInt(value))
                Case "Attachment" : e.Attachments.Add(value)
                Case Else : e.Fields(CInt(name.Substring(5)) - 1) = value
            End Select
        Next
        e.Memo = String.Join(vbCrLf, lines.Skip(i + 1))
        e.Path = If(IO.Path.GetFileName(sidecar) = ".index", IO.Path.GetDirectoryName(sidecar), sidecar.Substring(0, sidecar.Length - 6))
        Return e
    End Function
End Class

''' <summary>The running client: the archive on disk and the client's state.</summary>
Public Module ObsalinClient
    Public Const Delimiter As String = "¶"

    ''' <summary>The masks: name and field names. QueryOption 4, 5 and 6 name Email's fields.</summary>
    Public ReadOnly Masks As String()() = {
        New String() {"Basic", "Keyword"},
        New String() {"Email", "From", "To", "EntryID"},
        New String() {"Contact", "Name", "Address"}}

    Private ReadOnly Colours As String() = {"None", "Red", "Green", "Blue", "Yellow"}

    Friend Working As New ArchiveEntry
    Friend Saved As New Stack(Of ArchiveEntry)
    Friend LastId As Integer
    Friend SelectedId As Integer
    Friend View As Integer = 1
    Friend PostFile As String = ""
    Friend ReadOnly Cookies As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Friend ActionKey As Integer
    Friend ScriptActionKey As Integer
    Friend ColorNo As Integer
    Friend ColorName As String = ""

    Public ReadOnly Property Folder As String
        Get
            Dim env = Environment.GetEnvironmentVariable("OBSALIN_ARCHIVE")
            Return If(String.IsNullOrEmpty(env), Path.Combine(Path.GetTempPath(), "obsalin-archive"), env)
        End Get
    End Property

    Public ReadOnly Property PostboxFolder As String
        Get
            Return Directory.CreateDirectory(Path.Combine(Folder, "Postbox")).FullName
        End Get
    End Property

    ''' <summary>Every entry of the archive, the root (id 1) first, each folder before its content.</summary>
    Public Function Entries() As List(Of ArchiveEntry)
        Dim root = Path.Combine(Folder, "Archive")
        If Not File.Exists(Path.Combine(root, ".index")) Then
            Directory.CreateDirectory(root)
            Dim r As New ArchiveEntry With {.Id = 1, .Type = 0, .ShortName = "Archive", .Path = root, .Guid = NewGuid()}
            r.Save()
        End If
        Dim list As New List(Of ArchiveEntry)
        Collect(root, list)
        Return list
    End Function

    Private Sub Collect(ByVal dir As String, ByVal list As List(Of ArchiveEntry))
        list.Add(ArchiveEntry.Load(Path.Combine(dir, ".index")))
        For Each sidecar In Directory.GetFiles(dir, "*.index").Where(Function(f) Path.GetFileName(f) <> ".index").OrderBy(Function(f) f, StringComparer.Ordinal)
            list.Add(ArchiveEntry.Load(sidecar))
        Next
        For Each child In Directory.GetDirectories(dir).Where(Function(d) File.Exists(Path.Combine(d, ".index"))).OrderBy(Function(d) d, StringComparer.Ordinal)
            Collect(child, list)
        Next
    End Sub

    Public Function Find(ByVal id As Integer) As ArchiveEntry
        Return Entries().FirstOrDefault(Function(e) e.Id = id)
    End Function

    Friend Function NewGuid() As String
        Return "(" & System.Guid.NewGuid().ToString().ToUpperInvariant() & ")"
    End Function

    ''' <summary>A name not yet taken in the folder: the short name, then "name (2)" and on.</summary>
    Friend Function FreeName(ByVal dir As String, ByVal name As String, ByVal ext As String) As String
        For Each c In Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        If name.Trim("."c) = "" Then name = "_" & name
        Dim candidate = Path.Combine(dir, name & ext)
        Dim n = 2
        While File.Exists(candidate) OrElse Directory.Exists(candidate)
            candidate = Path.Combine(dir, name & " (" & n & ")" & ext)
            n += 1
        End While
        Return candidate
    End Function

    ''' <summary>Gives the working object an id and its place below the parent, and saves it.</summary>
    Friend Function Create(ByVal parent As ArchiveEntry, ByVal e As ArchiveEntry, ByVal sourceFile As String) As Integer
        e.Id = Entries().Max(Function(x) x.Id) + 1
        e.ParentId = parent.Id
        e.Guid = NewGuid()
        If sourceFile Is Nothing Then
            e.Path = FreeName(parent.Path, e.ShortName, "")
            Directory.CreateDirectory(e.Path)
        Else
            e.Path = FreeName(parent.Path, e.ShortName, Path.GetExtension(sourceFile))
            File.Move(sourceFile, e.Path)
        End If
        e.Save()
        LastId = e.Id
        Return e.Id
    End Function

    ''' <summary>"¶A¶B" from the root, "¶#id¶Name" from entry id; the id or -1.</summary>
    Public Function Lookup(ByVal index As String) As Integer
        If Not index.StartsWith(Delimiter) Then Return -1
        Dim parts = index.Substring(1).Split({Delimiter}, StringSplitOptions.None)
        Dim all = Entries()
        Dim current = 1
        Dim start = 0
        If parts(0).StartsWith("#") Then
            If Not Integer.TryParse(parts(0).Substring(1), current) OrElse Not all.Any(Function(e) e.Id = current) Then Return -1
            start = 1
        End If
        For i = start To parts.Length - 1
            Dim name = parts(i)
            Dim parentId = current
            Dim child = all.FirstOrDefault(Function(e) e.ParentId = parentId AndAlso e.Id <> 1 AndAlso String.Equals(e.ShortName, name, StringComparison.OrdinalIgnoreCase))
            If child Is Nothing Then Return -1
            current = child.Id
        Next
        Return current
    End Function

    Friend Function ReadColour(ByVal pos As Integer) As Integer
        Dim first = If((pos And &H8000) <> 0, pos And &H7FFF, pos)
        If first >= Colours.Length Then Return -1
        ColorNo = first
        ColorName = Colours(first)
        Return first
    End Function

    ''' <summary>The client's tree dialog: the structure entries, from the given or selected one.</summary>
    Friend Function PickEntry(ByVal title As String, ByVal startId As Integer) As Integer
        Dim all = Entries().Where(Function(e) e.Type < 254).ToList()
        Using form As New Form With {.Text = title, .Width = 360, .Height = 420, .StartPosition = FormStartPosition.CenterScreen}
            Dim tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            buttons.Controls.AddRange({cancel, ok})
            form.Controls.AddRange({tree, buttons})
            form.AcceptButton = ok
            form.CancelButton = cancel
            Dim nodes As New Dictionary(Of Integer, TreeNode)
            For Each e In all
                Dim node As New TreeNode(e.ShortName) With {.Tag = e.Id, .Name = e.Id.ToString()}
                nodes(e.Id) = node
                If nodes.ContainsKey(e.ParentId) AndAlso e.Id <> 1 Then nodes(e.ParentId).Nodes.Add(node) Else tree.Nodes.Add(node)
            Next
            tree.ExpandAll()
            Dim start = If(startId > 0, startId, SelectedId)
            tree.SelectedNode = If(nodes.ContainsKey(start), nodes(start), tree.Nodes(0))
            ' The choice is taken at the click: closing the window moves the tree's selection.
            Dim chosen = 0
            AddHandler ok.Click, Sub() chosen = If(tree.SelectedNode Is Nothing, 0, CInt(tree.SelectedNode.Tag))
            Return If(form.ShowDialog() = DialogResult.OK, chosen, 0)
        End Using
    End Function
End Module

''' <summary>The automation object the add-in drives late-bound.</summary>
<System.Runtime.InteropServices.ProgId("OBSALIN.Professional")>
Public Class Professional

    Public Overridable ReadOnly Property Version As Integer
        Get
            Return 900000
        End Get
    End Property

    Public ReadOnly Property LookupDelimiter As String = Delimiter
    Public ReadOnly Property MinDocLevel As Integer = 253
    Public ReadOnly Property ArchiveDepth As Integer = 3
    Public ReadOnly Property EditDlgActive As Integer = 0

    Public Function GetArcName() As String
        Return "Mail archive"
    End Function

    Public Property ActionKey As Integer
        Get
            Return ObsalinClient.ActionKey
        End Get
        Set(ByVal value As Integer)
            ObsalinClient.ActionKey = value
        End Set
    End Property

    Public Property ScriptActionKey As Integer
        Get
            Return ObsalinClient.ScriptActionKey
        End Get
        Set(ByVal value As Integer)
            ObsalinClient.ScriptActionKey = value
        End Set
    End Property

    ' ---- the working object

    Public Function PrepareObjectEx(ByVal ObjId As Integer, ByVal ObjType As Integer, ByVal MaskNo As Integer) As Integer
        If ObjId > 0 Then
            Dim e = Find(ObjId)
            If e Is Nothing Then Return -1
            Working = e
        Else
            Working = New ArchiveEntry With {.Type = ObjType, .Mask = MaskNo}
        End If
        Return 1
    End Function

    Public Function PrepareObject(ByVal ObjId As Integer, ByVal ObjType As Integer, ByVal MaskNo As Integer) As Integer
        Return PrepareObjectEx(ObjId, ObjType, MaskNo)
    End Function

    Public Property ObjShort As String
        Get
            Return Working.ShortName
        End Get
        Set(ByVal value As String)
            Working.ShortName = value
        End Set
    End Property

    Public Property ObjMemo As String
        Get
            Return Working.Memo
        End Get
        Set(ByVal value As String)
            Working.Memo = value
        End Set
    End Property

    Public Property ObjXDate As String
        Get
            Return Working.XDate
        End Get
        Set(ByVal value As String)
            Working.XDate = value
        End Set
    End Property

    ''' <summary>"#parentId": where UpdateObject puts the working object.</summary>
    Public Property ObjIndex As String
        Get
            Return "#" & Working.ParentId
        End Get
        Set(ByVal value As String)
            Working.ParentId = CInt(Val(value.TrimStart("#"c)))
        End Set
    End Property

    Public Property ObjTypeEx As Integer
        Get
            Return Working.Type
        End Get
        Set(ByVal value As Integer)
            Working.Type = value
        End Set
    End Property

    Public Property ObjMaskNo As Integer
        Get
            Return Working.Mask
        End Get
        Set(ByVal value As Integer)
            Working.Mask = value
        End Set
    End Property

    Public Property DocKind As Integer
        Get
            Return Working.Colour
        End Get
        Set(ByVal value As Integer)
            Working.Colour = value
        End Set
    End Property

    Public Property ObjInfo As Integer
        Get
            Return Working.Info
        End Get
        Set(ByVal value As Integer)
            Working.Info = value
        End Set
    End Property

    Public ReadOnly Property ObjMainParent As Integer
        Get
            Return Working.ParentId
        End Get
    End Property

    Public Function SetObjAttrib(ByVal Index As Integer, ByVal Value As String) As Integer
        Working.Fields(Index) = Value
        Return 1
    End Function

    ''' <summary>1 keeps the working object, 2 brings it back.</summary>
    Public Function SaveObject(ByVal Mode As Integer) As Integer
        If Mode = 1 Then
            Saved.Push(Working)
        ElseIf Saved.Count > 0 Then
            Working = Saved.Pop()
        End If
        Return 1
    End Function

    ''' <summary>Creates the working object below ObjIndex, or writes a loaded one back.</summary>
    Public Function UpdateObject() As Integer
        If Working.Id > 0 Then
            Working.Save()
            LastId = Working.Id
            Return Working.Id
        End If
        Dim parent = Find(Working.ParentId)
        If parent Is Nothing OrElse parent.Type >= 254 OrElse Working.Type >= 254 Then Return -1
        Return Create(parent, Working, Nothing)
    End Function

    ' ---- entries

    ''' <summary>-2: the entry last created or moved; -1: the entry selected in the client.</summary>
    Public Function GetEntryId(ByVal Which As Integer) As Integer
        If Which = -2 Then Return LastId
        If Which = -1 Then Return SelectedId
        Return -1
    End Function

    Public Function GotoId(ByVal ObjId As Integer) As Integer
        If Find(ObjId) Is Nothing Then Return -1
        SelectedId = ObjId
        Return 1
    End Function

    Public Function LookupIndex(ByVal Index As String) As Integer
        Return Lookup(Index)
    End Function

    Public Function GetObjRef(ByVal ObjId As Integer, ByVal Mode As Integer) As String
        Dim all = Entries()
        Dim path = ""
        Dim e = all.FirstOrDefault(Function(x) x.Id = ObjId)
        While e IsNot Nothing AndAlso e.Id <> 1
            path = Delimiter & e.ShortName & path
            Dim parentId = e.ParentId
            e = all.FirstOrDefault(Function(x) x.Id = parentId)
        End While
        Return path
    End Function

    Public Function GetGuidFromObj(ByVal ObjId As Integer) As String
        Dim e = Find(ObjId)
        Return If(e Is Nothing, "", e.Guid)
    End Function

    ' ---- postbox and filing

    ''' <summary>A path: copies the file into the postbox with the working object's data; "": writes
    ''' that data onto the active postbox file.</summary>
    Public Function AddPostboxFile(ByVal FileName As String) As Integer
        If FileName = "" Then
            If Not File.Exists(PostFile) Then Return -1
        Else
            If Not File.Exists(FileName) Then Return -2
            PostFile = FreeName(PostboxFolder, Path.GetFileNameWithoutExtension(FileName), Path.GetExtension(FileName))
            File.Copy(FileName, PostFile)
        End If
        Working.Path = PostFile
        If Working.Type < 254 Then Working.Type = 254
        Working.Save()
        Return 1
    End Function

    Public ReadOnly Property ActivePostFile As String
        Get
            Return ObsalinClient.PostFile
        End Get
    End Property

    ''' <summary>Moves the active postbox file below the entry "#id".</summary>
    Public Function MoveToArchive(ByVal Target As String) As Integer
        Dim parent = Find(CInt(Val(Target.TrimStart("#"c))))
        If parent Is Nothing OrElse parent.Type >= 254 OrElse Not File.Exists(PostFile) Then Return -1
        Dim e = ArchiveEntry.Load(PostFile & ".index")
        File.Delete(PostFile & ".index")
        Create(parent, e, PostFile)
        ObsalinClient.PostFile = ""
        Return 1
    End Function

    Public Function InsertRef(ByVal ObjId As Integer, ByVal OldParent As Integer, ByVal NewParent As Integer, ByVal Mode As Integer) As Integer
        Dim e = Find(ObjId)
        If e Is Nothing OrElse Find(NewParent) Is Nothing Then Return -1
        e.References.Add(NewParent)
        e.Save()
        Return 1
    End Function

    Public Function AddLink(ByVal ObjId1 As Integer, ByVal ObjId2 As Integer) As Integer
        Dim a = Find(ObjId1), b = Find(ObjId2)
        If a Is Nothing OrElse b Is Nothing Then Return -1
        a.Links.Add(ObjId2)
        b.Links.Add(ObjId1)
        a.Save()
        b.Save()
        Return 1
    End Function

    ''' <summary>Copies the file beside the document, into "&lt;document&gt;.attachments".</summary>
    Public Function InsertDocAttachment(ByVal ObjId As Integer, ByVal FileName As String) As Integer
        Return InsertDocAttachmentEx(ObjId, FileName, Path.GetFileName(FileName), 0)
    End Function

    Public Function InsertDocAttachmentEx(ByVal ObjId As Integer, ByVal FileName As String, ByVal DisplayName As String, ByVal Index As Integer) As Integer
        Dim e = Find(ObjId)
        If e Is Nothing OrElse e.Type < 254 OrElse Not File.Exists(FileName) Then Return -1
        Dim copy = FreeName(Directory.CreateDirectory(e.Path & ".attachments").FullName, Path.GetFileNameWithoutExtension(DisplayName), Path.GetExtension(DisplayName))
        File.Copy(FileName, copy)
        e.Attachments.Add(Path.GetFileName(copy))
        e.Save()
        Return 1
    End Function

    ' ---- masks, types and options

    Public Function LookupMaskName(ByVal Name As String) As Integer
        For i = 0 To Masks.Length - 1
            If String.Equals(Masks(i)(0), Name, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>3: the mail mask; 4, 5, 6: its sender, recipients and entry id fields (from 1);
    ''' 13: the structure mask.</summary>
    Public Function QueryOption(ByVal Index As Integer) As String
        Select Case Index
            Case 3 : Return "Email"
            Case 4 : Return "1"
            Case 5 : Return "2"
            Case 6 : Return "3"
            Case 13 : Return "0"
        End Select
        Return "ERROR"
    End Function

    Public Function GetDocExtMask(ByVal FileName As String) As Integer
        Return -1
    End Function

    Public Function LookupDocType(ByVal FileName As String, ByVal DefaultType As Integer) As Integer
        Select Case Path.GetExtension(FileName).ToLowerInvariant()
            Case ".msg" : Return 254
            Case ".txt" : Return 255
            Case ".html", ".htm", ".mht" : Return 256
            Case ".pdf" : Return 257
            Case ".tif", ".tiff", ".png", ".jpg" : Return 258
        End Select
        Return DefaultType
    End Function

    ' ---- cookies and scripts

    Public Function SetCookie(ByVal Name As String, ByVal Value As String) As Integer
        Cookies(Name) = Value
        Return 1
    End Function

    Public Function GetCookie(ByVal Name As String) As String
        Dim value As String = ""
        Cookies.TryGetValue(Name, value)
        Return value
    End Function

    ''' <summary>Scripts would lie in the client's scripts folder; none ship, so nothing runs.</summary>
    Public Function RunObsalinScript(ByVal Name As String) As Integer
        Return 0
    End Function

    ' ---- the client's own windows

    Public Function DoSelArcTree(ByVal Mode As Integer, ByVal Title As String, ByVal Flag1 As Integer, ByVal Flag2 As Integer) As Integer
        Return PickEntry(Title, 0)
    End Function

    Public Function DoSelArcTreeEx(ByVal Mode As Integer, ByVal Title As String, ByVal Flag1 As Integer, ByVal Flag2 As Integer, ByVal StartId As Integer) As Integer
        Return PickEntry(Title, StartId)
    End Function

    ''' <summary>The index form, confirmed by the user.</summary>
    Public Function DoEditObject() As Integer
        Return 1
    End Function

    Public Function DoEditObjectEx(ByVal Mode As Integer, ByVal Flag1 As Integer, ByVal Flag2 As Integer) As Integer
        Return 1
    End Function

    ''' <summary>How many documents carry the working object's mask.</summary>
    Public Function DoSearch() As Integer
        Dim mask = Working.Mask
        Return Entries().Where(Function(e) e.Type >= 254 AndAlso e.Mask = mask).Count()
    End Function

    ''' <summary>Gives the current view and switches to the one given.</summary>
    Public Function SelectView(ByVal NewView As Integer) As Integer
        Dim current = View
        If NewView > 0 Then View = NewView
        Return current
    End Function

    Public Sub BringToFront()
    End Sub

    Public Sub ObsalinWindow(ByVal Mode As String)
    End Sub

    Public Sub ClickOn(ByVal Name As String)
    End Sub

    Public Function ReadColorInfo(ByVal Pos As Integer) As Integer
        Return ReadColour(Pos)
    End Function

    Public ReadOnly Property ColorNo As Integer
        Get
            Return ObsalinClient.ColorNo
        End Get
    End Property

    Public ReadOnly Property ColorName As String
        Get
            Return ObsalinClient.ColorName
        End Get
    End Property
End Class

''' <summary>The Office edition: the same client, another version.</summary>
<System.Runtime.InteropServices.ProgId("OBSALIN.Office")>
Public Class Office
    Inherits Professional

    Public Overrides ReadOnly Property Version As Integer
        Get
            Return 800026000
        End Get
    End Property
End Class
