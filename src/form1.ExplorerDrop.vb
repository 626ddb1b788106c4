' Handles Explorer files dropped onto the folder tree, and sorts list view rows by column. The
' drop handler finds the tree node under the cursor and rejects anything that is not a folder
' node. It moves each dropped file into the matching folder under C:\ and adds a file node for
' each move. Then it reloads the list view from that folder through directorysearchorganize.
' SortOrder orders ListViewItems by one subitem's text, reversed when built for a second click.
Imports System.IO
Imports System.Drawing.Printing
Partial Public Class form1
    Inherits System.Windows.Forms.Form

    'Drag and drop from explorer to forms
    Sub copyexplorerfilesub(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim tr As TreeView
        tr = sender
        Dim s() As String
        ' The drag event gives screen coordinates, so they are converted to client coordinates
        ' before GetNodeAt. Dropping on empty space selects no node and ends the handler.
        Dim ptlocation As New Point(e.X, e.Y)
        Dim clientpoint As New Point

        clientpoint = tr.PointToClient(ptlocation)
        TreeView1.SelectedNode = CType(sender, TreeView).GetNodeAt(clientpoint)
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        TreeView1.SelectedNode.EnsureVisible()
        ' Image index 1 marks a folder node; selnodeindex keeps the folder's own index, or the
        ' parent's index for a file node.
        If TreeView1.SelectedNode.ImageIndex = 1 Then
            Me.selnodeindex = Me.TreeView1.SelectedNode.Index
        Else
            Me.selnodeindex = Me.TreeView1.SelectedNode.Parent.Index
        End If

        If TreeView1.SelectedNode.ImageIndex <> 1 Then
            MsgBox("Action not allowed. You must drag files to a folder.", MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Copy error")
            TreeView1.Refresh()
            ListView2.Refresh()
            tv1drag = False
            Exit Sub
        End If

        ' FileDrop data is the array of full paths of the dropped items.
        s = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim fi1 As String
        Dim mstrdirectory As String
        For Each fi1 In s
            Dim finfo1 As New FileInfo(fi1)
            TextBox1.Text = finfo1.Name
            ' The destination is C:\ plus the node's FullPath, so the tree's node names must match
            ' the real folder layout under C:\. A file whose name is already there is skipped.
            If File.Exists("C:\" & TreeView1.SelectedNode.FullPath & "\" & finfo1.Name) Then
                MsgBox(finfo1.Name & " already exists in this folder.", MsgBoxStyle.Exclamation, "Copy error")
                Continue For
            End If
            ' The file is moved, not copied, so it leaves its source folder; image index 3 marks
            ' the new file node.
            File.Move(finfo1.FullName, "C:\" & TreeView1.SelectedNode.FullPath & "\" & finfo1.Name)
            child = New TreeNode(finfo1.Name)
            child.ImageIndex = 3
            child.SelectedImageIndex = 3
            TreeView1.SelectedNode.Nodes.Add(child)
            TreeView1.HideSelection = False
            TreeView1.Update()
            ListView2.Update()
            ListView2.Refresh()
        Next
        ' The list view is rebuilt from the folder on disk.
        If TreeView1.SelectedNode.ImageIndex = 1 Then
            mstrdirectory = "C:\" & TreeView1.SelectedNode.FullPath
            directorysearchorganize(mstrdirectory) 'reload the listview again
        End If
    End Sub
    ''' <summary>
    ''' Opens Windows Explorer as a separate process.
    ''' </summary>
    Private Sub MenuItem41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem41.Click
        Process.Start("c:\windows\explorer.exe")
    End Sub
    Private Class SortOrder
        Implements System.Collections.IComparer
        Private Column As Integer
        Private secondclick As Boolean
        Public Sub New(ByVal aColumn As Integer, ByVal asecondclick As Boolean)
            Column = aColumn
            secondclick = asecondclick
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim item1 As ListViewItem
            Dim item2 As ListViewItem
            ' Swapping x and y for a second click reverses the order. Texts compare as strings, so
            ' "10" sorts before "9".
            If secondclick = False Then
                item1 = CType(x, ListViewItem)
                item2 = CType(y, ListViewItem)
                Return item1.SubItems(Column).Text.CompareTo(item2.SubItems(Column).Text)

            ElseIf secondclick = True Then
                item1 = CType(y, ListViewItem)
                item2 = CType(x, ListViewItem)
                Return item1.SubItems(Column).Text.CompareTo(item2.SubItems(Column).Text)
            End If
        End Function
    End Class

End Class
