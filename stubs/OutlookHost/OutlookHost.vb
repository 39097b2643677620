' Stand-in for Outlook, the program that loads the add-in: it does the host's part and no more.
' OutlookHost <mail folder> <step>...: registers the add-in as its installation does, makes it
' with CreateObject("EllaNo.Connect"), connects it, reads its ribbon, runs the steps, disconnects
' it and prints the archive. Steps: "select <folder> [mail file]...", "archive", "autotransfer",
' "search", "config" (click the ribbon button through its onAction name), "send <mail file>"
' (raises ItemSend; unless cancelled the mail moves to Sent Items), "answer <text>" (the person's
' answer to the next window: a button's or a tree entry's text).
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Xml.Linq
Imports Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>The ribbon control Outlook hands to the add-in's callbacks.</summary>
Public Class RibbonControl
    Implements IRibbonControl

    Public Sub New(ByVal id As String)
        Me.Id = id
    End Sub

    Public ReadOnly Property Id As String Implements IRibbonControl.Id
    Public ReadOnly Property Context As Object Implements IRibbonControl.Context
    Public ReadOnly Property Tag As String = "" Implements IRibbonControl.Tag
End Class

Public Module OutlookHost
    Private ReadOnly Buttons As New Dictionary(Of String, String) From {
        {"archive", "ButtonTransfer"}, {"autotransfer", "ButtonAutoTransfer"}, {"search", "ButtonSearch"}, {"config", "ButtonCfg"}}

    <STAThread>
    Public Function Main(ByVal args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: OutlookHost <mail folder> <step>...")
            Return 2
        End If
        Dim dll = GetType(EllaNo.Connect).Assembly.Location
        EllaNo.Functions.SetKeyValue(EllaNo.Functions.HKEY_CLASSES_ROOT, "CLSID\{C7C749D6-3514-4FF2-9B4C-15A3B6D7DB27}\InprocServer32", "CodeBase", dll, EllaNo.Functions.REG_SZ)
        Dim steps As New List(Of List(Of String))
        For Each word In args.Skip(1)
            If IsStep(word) OrElse steps.Count = 0 Then steps.Add(New List(Of String))
            steps.Last().Add(word)
        Next
        ' Answers given first are for the windows that open while the add-in starts.
        User.Answer()
        While steps.Count > 0 AndAlso steps(0)(0).ToLowerInvariant() = "answer"
            User.Answer(steps(0).Skip(1).ToArray())
            steps.RemoveAt(0)
        End While
        Dim app As New Outlook.Application(args(0))
        Dim addin = CreateObject("EllaNo.Connect")
        Dim custom As Array = New Object() {}
        addin.OnConnection(app, 1, Nothing, custom)
        addin.OnStartupComplete(custom)

        Dim ribbon = XDocument.Parse(addin.GetCustomUI("Microsoft.Outlook.Explorer"))
        Dim actions As New Dictionary(Of String, String)
        For Each button In ribbon.Descendants().Where(Function(x) x.Name.LocalName = "button")
            Dim control As New RibbonControl(button.@id)
            Dim picture = CallByName(addin, button.@getImage, CallType.Method, control)
            Console.WriteLine("button  {0}  ""{1}""  image {2}x{3}", button.@id, CallByName(addin, button.@getLabel, CallType.Method, control),
                              Math.Round(picture.Width * 96 / 2540.0), Math.Round(picture.Height * 96 / 2540.0))
            actions(button.@id) = button.@onAction
        Next

        Dim ns = app.GetNamespace("MAPI")
        For Each words In steps
            Dim stepName = words(0).ToLowerInvariant()
            Dim rest = words.Skip(1).ToList()
            Console.WriteLine("step    " & String.Join(" ", words))
            Select Case stepName
                Case "select"
                    Dim source = Folder(ns, rest(0))
                    app.ActiveExplorer().ClearSelection()
                    For Each mail In source.Items.Where(Function(m) rest.Count = 1 OrElse rest.Skip(1).Contains(Path.GetFileName(m.FilePath)))
                        app.ActiveExplorer().AddToSelection(mail)
                    Next
                Case "send"
                    Dim mail = {Outlook.OlDefaultFolders.olFolderInbox, Outlook.OlDefaultFolders.olFolderSentMail} _
                        .SelectMany(Function(f) ns.GetDefaultFolder(f).Items).First(Function(m) Path.GetFileName(m.FilePath) = rest(0))
                    If app.RaiseItemSend(mail) Then
                        Console.WriteLine("        sending cancelled")
                    Else
                        mail.Move(ns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail))
                        Console.WriteLine("        sent")
                    End If
                Case "answer"
                    User.Answer(rest.ToArray())
                Case Else
                    CallByName(addin, actions(Buttons(stepName)), CallType.Method, New RibbonControl(Buttons(stepName)))
            End Select
        Next

        addin.OnBeginShutdown(custom)
        addin.OnDisconnection(0, custom)

        Console.WriteLine("archive " & ObsalinClient.Folder)
        For Each entry In ObsalinClient.Entries()
            Dim mask = ObsalinClient.Masks(Math.Min(entry.Mask, ObsalinClient.Masks.Length - 1))
            Dim fields = entry.Fields.Select(Function(f) If(f.Key + 1 < mask.Length, mask(f.Key + 1), "Field" & (f.Key + 1)) & "=" & f.Value)
            Console.WriteLine("  {0,-4} {1}  ""{2}""  {3}", entry.Id, entry.Path.Substring(ObsalinClient.Folder.TrimEnd("/"c).Length + 1), entry.ShortName, String.Join("; ", fields))
        Next
        Return 0
    End Function

    Private Function IsStep(ByVal word As String) As Boolean
        Return {"select", "send", "answer"}.Concat(Buttons.Keys).Contains(word.ToLowerInvariant())
    End Function

    Private Function Folder(ByVal ns As Outlook.NameSpace, ByVal name As String) As Outlook.MAPIFolder
        Return If(name = "Sent Items", ns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail), ns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox))
    End Function
End Module
