' Part of the Outlook host stand-in: the person at the screen. Every modal window that opens is
' printed with its text; the answers queued with Answer are given to them in turn: a button's text
' clicks that button, a tree node's text selects that node and confirms the window.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms

Public Module User
    Private ReadOnly answers As New Queue(Of String)
    <ThreadStatic> Private timer As Timer
    Private ReadOnly answered As New HashSet(Of Form)
    Private ReadOnly printed As New HashSet(Of Form)

    ''' <summary>Ticks of 100 ms a window waits for an answer before it is closed; 0: no limit.</summary>
    Public Patience As Integer
    Private waited As Integer

    ''' <summary>The title and text of each modal window seen, in turn.</summary>
    Public ReadOnly Seen As New List(Of String)

    Public Sub Answer(ByVal ParamArray texts As String())
        For Each t In texts
            answers.Enqueue(t)
        Next
        If timer Is Nothing Then
            timer = New Timer With {.Interval = 100}
            AddHandler timer.Tick, AddressOf Look
            timer.Start()
        End If
    End Sub

    ''' <summary>Forgets what was seen and the answers not given.</summary>
    Public Sub Reset()
        answers.Clear()
        Seen.Clear()
    End Sub

    Private Function TextOf(ByVal f As Form) As String
        Dim field = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim text = If(field Is Nothing, "", CStr(field.GetValue(f)))
        Return f.Text & ": " & text
    End Function

    Private Iterator Function All(ByVal parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each d In All(c)
                Yield d
            Next
        Next
    End Function

    Private Iterator Function Nodes(ByVal list As TreeNodeCollection) As IEnumerable(Of TreeNode)
        For Each n As TreeNode In list
            Yield n
            For Each m In Nodes(n.Nodes)
                Yield m
            Next
        Next
    End Function

    Private Sub Look(ByVal sender As Object, ByVal e As EventArgs)
        Dim form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not answered.Contains(f))
        If form Is Nothing Then Return
        If printed.Add(form) Then
            Seen.Add(TextOf(form))
            Console.WriteLine("window  " & TextOf(form))
            waited = 0
        End If
        If answers.Count = 0 Then
            waited += 1
            If Patience > 0 AndAlso waited >= Patience Then
                Console.WriteLine("closed  unanswered")
                answered.Add(form)
                form.DialogResult = DialogResult.Cancel
            End If
            Return
        End If
        answered.Add(form)
        Dim wanted = answers.Dequeue()
        Console.WriteLine("answer  " & wanted)
        Dim tree = All(form).OfType(Of TreeView)().FirstOrDefault()
        If tree IsNot Nothing Then
            tree.SelectedNode = Nodes(tree.Nodes).First(Function(n) n.Text = wanted)
            CType(form.AcceptButton, Button).PerformClick()
        Else
            All(form).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = wanted).PerformClick()
        End If
    End Sub
End Module
