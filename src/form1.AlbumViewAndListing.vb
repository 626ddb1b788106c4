' Builds and drives an album view in which each folder becomes a ListView3 item, shown with the
' image from the folder's albumart.jpg or albumart.bmp. Clicks on an album select the matching
' TreeView1 node, switch the add and delete album-art menu items, and show the art in Panel2. Text
' drops move a file into the album's folder, and menu handlers add or delete art files and then
' refresh the view. Every disk path is "C:\" joined to a node's FullPath, so node texts must
' mirror folder names below C:\. Two recursive walks also write a folder-by-folder mp3 listing
' with bitrates to file number 1, which must already be open.
Imports System.IO

Partial Public Class form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the album list from scratch from the children of the tree's first root node. x
    ''' counts the children so that ListView3.Items(x) is always the item just added. Images go into
    ''' ImageList3 only when art exists, so image and item indexes drift apart, and each item takes
    ''' the last image added (Count - 1). Example: folders A (jpg), B (none), C (bmp) give images
    ''' [A, C]. Item 0 gets 0, item 1 gets no image, and item 2 gets 1.
    ''' </summary>
    Public Sub showalbumview()
        ImageList3.Images.Clear()
        ListView3.Items.Clear()

        Dim x As Integer = 0
        Dim dirvalue As String
        Dim parentnode As TreeNode
        Dim lv3item As ListViewItem
        'loop through the root node of the file view, and add the directories to the listview
        For Each parentnode In TreeView1.Nodes(0).Nodes
            dirvalue = TreeView1.Nodes(0).Nodes.Item(x).Text
            lv3item = New ListViewItem()
            Dim album As Image
            Dim bmp As Image
            If File.Exists("C:\" & TreeView1.Nodes(0).Nodes.Item(x).FullPath & "\albumart.jpg") Then
                ' The bytes are read fully before decoding, so the image holds a MemoryStream
                ' rather than an open handle on the art file. The file can later be deleted or
                ' replaced.
                album = Image.FromStream(New MemoryStream(File.ReadAllBytes("C:\" & TreeView1.Nodes(0).Nodes.Item(x).FullPath & "\albumart.jpg")), True)
                ImageList3.Images.Add(album)
            End If
            If File.Exists("C:\" & TreeView1.Nodes(0).Nodes.Item(x).FullPath & "\albumart.bmp") Then
                bmp = Image.FromStream(New MemoryStream(File.ReadAllBytes("C:\" & TreeView1.Nodes(0).Nodes.Item(x).FullPath & "\albumart.bmp")), True)
                ImageList3.Images.Add(bmp)
            End If
            lv3item.Text = dirvalue
            ListView3.Items.Add(lv3item)

            ' And evaluates both sides. When a folder holds both jpg and bmp, both images are
            ' added, and this check and the next both run, so the bmp (added last) wins.
            If ImageList3.Images.Count > 0 And File.Exists("C:\" & TreeView1.Nodes(0).Nodes.Item(x).FullPath & "\albumart.jpg") Then
                ListView3.Items(x).ImageIndex = ImageList3.Images.Count - 1
            End If

            If ImageList3.Images.Count > 0 And File.Exists("C:\" & TreeView1.Nodes(0).Nodes.Item(x).FullPath & "\albumart.bmp") Then
                ListView3.Items(x).ImageIndex = ImageList3.Images.Count - 1
            End If

            x = x + 1
        Next
        Me.CenterToScreen()
    End Sub

    ''' <summary>
    ''' Loads the header of the first row of ListView2, whose column 4 holds a full file path, and
    ''' copies album, artist and year into the media panel. On a right click it also selects the
    ''' tree node and sets up the context menu. Every exception is swallowed. An empty ListView2, or
    ''' a click on blank space where GetItemAt returns Nothing, silently skips everything that
    ''' follows the failing line.
    ''' </summary>
    Private Sub ListView3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView3.MouseUp

        Try
            filename = ListView2.Items.Item(0).SubItems.Item(4).Text

            readheader()
            mediapanelalbum.Text = TextAlbum.Text
            mediapanelartist.Text = TextArtist.Text
            mediapanelyear.Text = TextYear.Text
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                'select the node in filetreeview that corresponds to the item in the albumview
                TreeView1.SelectedNode = Me.TreeView1.TopNode.Nodes(Me.ListView3.GetItemAt(e.X, e.Y).Index)
                ' The node is picked by the clicked item's index among TopNode's children, so this
                ' relies on ListView3's order matching that child order.
                Dim str As String = "C:\" & TreeView1.SelectedNode.FullPath
                If str = "" Then
                    Exit Sub
                Else
                    ' MenuItem22 is enabled again only after itempt is computed. If no item is
                    ' selected, that lookup throws, the catch swallows it, and MenuItem22 stays
                    ' disabled.
                    MenuItem22.Enabled = False
                    Dim bmpart As FileInfo
                    Dim albumart As FileInfo
                    bmpart = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp")
                    albumart = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg")
                    ' Add art (MenuItem33) and delete art (MenuItem34) are kept mutually
                    ' exclusive. Delete is offered when either of the two art files exists.
                    If albumart.Exists Or bmpart.Exists Then
                        MenuItem34.Enabled = True 'enable Delete Album Art context menu option, as a piece of Album Art exists
                        MenuItem33.Enabled = False
                    Else
                        MenuItem34.Enabled = False
                        MenuItem33.Enabled = True 'Disable Delete Album Art because no Album Art file exists
                    End If
                    ' itempt is the top-left corner of the selected item's full bounds.
                    itempt = New Point(ListView3.SelectedItems.Item(0).GetBounds(0).X, ListView3.SelectedItems.Item(0).GetBounds(0).Y)
                    MenuItem22.Enabled = True
                    Me.TreeView1.SelectedNode = Me.TreeView1.TopNode.Nodes(ListView3.SelectedItems.Item(0).Index)
                End If
            End If


            ' Whatever the button, the handler ends by handing the selected folder path to
            ' directorysearchorganize and then running MenuItem20_Click with this event's
            ' arguments.
            selectedfile = "C:\" & TreeView1.SelectedNode.FullPath
            Me.directorysearchorganize(selectedfile)
            MenuItem20_Click(sender, e)

        Catch
        End Try
    End Sub

    Private Sub ListView3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView3.MouseMove
        ' Cursor.Current is reset by Windows Forms on later mouse messages, so it is set again on
        ' every move to keep the hand over the album list.
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub ListView3_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView3.DragDrop
        ' The drag data is read as text holding a full file path; a drop without text moves nothing.
        If Not e.Data.GetDataPresent(DataFormats.Text) Then Exit Sub
        ' lv3drag, lv3filetocopy, lv3x and lv3y are form fields, and they stay set after the drop
        ' even when it exits early.
        lv3drag = True
        lv3filetocopy = e.Data.GetData(DataFormats.Text).ToString 'specify the type of object being dragged into the listview
        ' Drag coordinates arrive in screen space. They are converted to the list's client space
        ' so GetItemAt can find the album under the drop point.
        Me.lv3x = ListView3.PointToClient(New Point(e.X, e.Y)).X 'when dragging to the listview get the x and y coordinates and translate them into a point
        Me.lv3y = ListView3.PointToClient(New Point(e.X, e.Y)).Y
        Dim movefile As FileInfo 'create an instance of the file class
        movefile = New FileInfo(lv3filetocopy) 'create a new instance of the file class, passing it the filename

        Dim dropitem As ListViewItem = Me.ListView3.GetItemAt(Me.lv3x, Me.lv3y)
        If dropitem Is Nothing Then Exit Sub
        ' GetNode returns the first node anywhere in the tree with this text. If a nested folder
        ' shares the album's name and comes earlier in depth-first order, that node is chosen.
        TreeView1.SelectedNode = Me.GetNode(dropitem.Text, Me.TreeView1.Nodes)
        TextBox1.Text = CStr(TreeView1.SelectedNode.Index)

        ' Another file of this name in the album stops the drop.
        If TargetTaken(lv3filetocopy, "C:\" & TreeView1.SelectedNode.FullPath & "\" & movefile.Name) Then Exit Sub
        System.IO.File.Move(lv3filetocopy, "C:\" & TreeView1.SelectedNode.FullPath & "\" & movefile.Name)
        ' A tree node for the moved file is added only when the file actually changed folders. A
        ' drop into its own folder adds nothing.
        If lv3filetocopy <> "C:\" & TreeView1.SelectedNode.FullPath & "\" & movefile.Name Then

            ' The selected row in ListView2, when it holds the dragged file, is removed because
            ' the file no longer lives in the shown folder.
            If ListView2.SelectedItems.Count > 0 AndAlso ListView2.SelectedItems(0).SubItems(4).Text = lv3filetocopy Then ListView2.Items.RemoveAt(ListView2.SelectedItems(0).Index)
            Dim newNode As New TreeNode(movefile.Name)
            ' Image index 3 is the same icon the listing walks give to mp3 file nodes.
            newNode.ImageIndex = 3
            newNode.SelectedImageIndex = 3
            TreeView1.SelectedNode.Nodes.Add(newNode)
            ' Keeps the target folder highlighted after focus leaves the tree.
            TreeView1.HideSelection = False
            Me.TreeView1.Update()
        Else : End If
    End Sub

    ''' <summary>
    ''' Text data is offered as a move and Explorer file drops as a copy. Anything else keeps the
    ''' default None effect, which refuses the drop. ListView3_DragDrop reads only text, so a drop
    ''' carrying nothing but FileDrop does nothing there.
    ''' </summary>
    Private Sub ListView3_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView3.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Move
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Adds album art only when the folder has neither file. The chosen file is copied under the
    ''' fixed name matching its extension. EndsWith is case-sensitive, so a file named "COVER.JPG"
    ''' matches neither branch and nothing is copied.
    ''' </summary>
    Private Sub MenuItem33_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem33.Click
        Try
            'select the node in filetreeview that corresponds to the item in the albumview
            If albumview = True Then
                ' In album view the target folder comes from the selected album; otherwise the
                ' tree's current selection is used as it stands.
                TreeView1.SelectedNode = Me.GetNode(ListView3.SelectedItems(0).Text, Me.TreeView1.Nodes)
            End If
            Dim albumart As FileInfo
            Dim bmpart As FileInfo
            albumart = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg")
            bmpart = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp")
            If albumart.Exists Or bmpart.Exists Then
                If albumart.Exists = True And bmpart.Exists = True Then
                    MsgBox("More than one Album Art file exists in this directory." & ControlChars.CrLf & "Use Windows Explorer to remove all but one occurence" & ControlChars.CrLf & "of albumart from this directory.", MsgBoxStyle.Information, "Mulitple Album Art Error")
                    Exit Sub
                End If
                MsgBox("Album art already exists for this folder. Please delete it and try again", MsgBoxStyle.OkOnly, "Album Art Exists")
                Exit Sub
            Else : 'do the following if there is no album art file in the current directory
                If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                    If OpenFileDialog1.FileName.EndsWith(".jpg") Then
                        Dim artfile As String = OpenFileDialog1.FileName
                        File.Copy(artfile, "C:\" & TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg")
                    End If

                    If OpenFileDialog1.FileName.EndsWith(".bmp") Then
                        Dim artfile As String = OpenFileDialog1.FileName
                        File.Copy(artfile, "C:\" & TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp")
                    End If
                End If
            End If
        Catch ex As Exception When TypeOf ex Is IOException Or TypeOf ex Is UnauthorizedAccessException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Album Art Error")
        Catch
        End Try
        'refresh the albumview
        If albumview = True Then
            Me.MenuItem32_Click(sender, e)
            Me.MenuItem32_Click(sender, e)
            Me.CenterToScreen()
        End If
    End Sub

    ''' <summary>
    ''' Deletes one art file per click, preferring the jpg. A folder holding both files loses only
    ''' the jpg on this call. Deletion happens only if HasExclusiveAccess succeeds within its wait.
    ''' Otherwise the file is left in place and the code still goes on to the message or refresh.
    ''' </summary>
    Private Sub MenuItem34_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem34.Click
        Try
            If albumview = True Then
                'select the node in filetreeview that corresponds to the item in the albumview
                TreeView1.SelectedNode = Me.GetNode(ListView3.SelectedItems(0).Text, Me.TreeView1.Nodes)
            Else
            End If
            Dim albumart As FileInfo
            Dim bmpart As FileInfo
            albumart = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg")
            bmpart = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp")
            If albumart.Exists Then
                'delete the jpg albumart file; only the album view shows its image
                If albumview = True Then Me.ImageList3.Images.RemoveAt(Me.ListView3.SelectedItems(0).ImageIndex)
                If HasExclusiveAccess("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg") Then
                    Me.SafeDelete("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg")
                End If
            Else
                If bmpart.Exists Then
                    'delete the bmp albumart file
                    If albumview = True Then Me.ImageList3.Images.RemoveAt(Me.ListView3.SelectedItems(0).ImageIndex)
                    If HasExclusiveAccess("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp") Then
                        Me.SafeDelete("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp")
                    End If
                Else
                    MsgBox("This item does not contain Album Art. Choose Add Album Art to create a new image", MsgBoxStyle.OkOnly, "No Album Art")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MsgBox("error deleting file")
            Exit Sub
        End Try

        'refresh the albumview
        If albumview = False Then
            MsgBox("Album Art removed sucessfully", MsgBoxStyle.OkOnly, "Album Art Removed")
        Else : End If
        ' The refresh runs MenuItem7_Click twice and then MenuItem32_Click once, with this event's
        ' sender and arguments.
        If albumview = True Then
            Me.MenuItem7_Click(sender, e)
            Me.MenuItem7_Click(sender, e)
            Me.MenuItem32_Click(sender, e)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Panel2 is collapsed first and its height returned to ListView1 and ListView2, so each click
    ''' starts from the full heights. Example: with Panel2 at 120 and ListView1 at 300, a click on
    ''' an album with art ends at 180. The next click goes back to 300 before shrinking again, so
    ''' heights never drift.
    ''' </summary>
    Private Sub ListView3_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ListView3.MouseDown

        If Panel2.Visible = True Then
            Panel2.Visible = False
            Panel2.Hide()
            ListView1.Height += Panel2.Height 'use for resizing the filelistview
            ListView2.Height += Panel2.Height
        Else : End If
        ' myselecteditem is a form field. A click on blank space leaves it Nothing and returns
        ' before any tree or panel work.
        myselecteditem = Me.ListView3.GetItemAt(e.X, e.Y)
        If myselecteditem Is Nothing Then Exit Sub
        TextBox1.Text = myselecteditem.Text
        Me.TreeView1.SelectedNode = Me.GetNode(myselecteditem.Text, Me.TreeView1.Nodes)
        Dim bmpresult As FileInfo
        Dim albumresult As FileInfo
        bmpresult = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp")
        albumresult = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg")
        ' The art panel opens only when MenuItem24 is unchecked.
        If (albumresult.Exists Or bmpresult.Exists) And MenuItem24.Checked = False Then
            Panel2.Visible = True
            Panel2.Show()
            ListView1.Height -= Panel2.Height 'use for resizing the filelistview
            ListView2.Height -= Panel2.Height
            Dim bmpstream As System.IO.FileStream
            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
            ' The bmp is loaded first and the jpg after it, so when both exist the picture box
            ' shows the jpg. The album list shows the bmp in that case.
            If bmpresult.Exists = True AndAlso HasExclusiveAccess("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp") = True Then
                bmpstream = New FileStream("C:\" & Me.TreeView1.SelectedNode.FullPath & "\albumart.bmp", FileMode.Open, FileAccess.ReadWrite)
                Dim tmpImage As Image = Image.FromStream(bmpstream)
                PictureBox1.Image = tmpImage
                bmpstream.Close()
            End If
            If albumresult.Exists Then
                If HasExclusiveAccess("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg") = True Then
                    Dim jpgstream As FileStream
                    jpgstream = New FileStream("C:\" & Me.TreeView1.SelectedNode.FullPath & "\albumart.jpg", FileMode.Open, FileAccess.ReadWrite)
                    Dim tmpImage As Image = Image.FromStream(jpgstream)
                    PictureBox1.Image = tmpImage
                    jpgstream.Close()
                End If
            End If
        Else
            If Panel2.Visible = True Then
                ListView1.Height += Panel2.Height 'use for resizing the filelistview
                ListView2.Height += Panel2.Height
                Panel2.Hide()
                Panel2.Visible = False
            End If
        End If

        Try

            ' This mirrors the right-click logic of ListView3_MouseUp, except the node is found by
            ' name through GetNode rather than by list index.
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                'select the node in filetreeview on right click
                Me.TreeView1.SelectedNode = Me.GetNode(myselecteditem.Text, TreeView1.Nodes)
                Dim str As String = "C:\" & TreeView1.SelectedNode.FullPath
                If str = "" Then
                    Exit Sub
                Else
                    MenuItem22.Enabled = False
                    Dim bmpart As FileInfo
                    Dim albumart As FileInfo
                    bmpart = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.bmp")
                    albumart = New FileInfo("C:\" & Me.TreeView1.SelectedNode.FullPath & "\" & "albumart.jpg")

                    If albumart.Exists Or bmpart.Exists Then
                        MenuItem34.Enabled = True 'enable Delete Album Art context menu option, as a piece of Album Art exists
                        MenuItem33.Enabled = False
                    Else
                        MenuItem34.Enabled = False
                        MenuItem33.Enabled = True 'Disable Delete Album Art because no Album Art file exists
                    End If
                    itempt = New Point(ListView3.SelectedItems.Item(0).GetBounds(0).X, ListView3.SelectedItems.Item(0).GetBounds(0).Y)
                    MenuItem22.Enabled = True
                End If
            Else : 'not a right click
                Me.TreeView1.SelectedNode = Me.GetNode(myselecteditem.Text, TreeView1.Nodes)
            End If

            ' Any exception from here on, or from the right-click setup, is swallowed without a
            ' message.
            selectedfile = "C:\" & TreeView1.SelectedNode.FullPath
            Me.directorysearchorganize(selectedfile)

            MenuItem20_Click(sender, e)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Flips MenuItem35's check and keeps MenuItem41 enabled only while MenuItem35 is unchecked.
    ''' MenuItem32_Click runs before the check changes, so it sees the old state.
    ''' </summary>
    Private Sub MenuItem35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        If MenuItem35.Checked = True Then
            Me.MenuItem32_Click(sender, e)
            MenuItem35.Checked = False
            MenuItem41.Enabled = True
        ElseIf MenuItem35.Checked = False Then
            Me.MenuItem32_Click(sender, e)
            MenuItem35.Checked = True
            MenuItem41.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Recursively adds a tree node and a list item for every folder at any depth below
    ''' directoryvalue. It clears only parentnode's children, not ListView3 or ImageList3.
    ''' nodescount must equal ListView3.Items.Count before the first call, because Items(nodescount)
    ''' is taken as the item just added.
    ''' </summary>
    Public Sub populatealbumview(ByVal directoryvalue As String, ByVal parentnode As TreeNode)
        Dim directories() As String
        parentnode.Nodes.Clear()
        directories = Directory.GetDirectories(directoryvalue)
        Dim dirvalue As String
        If directories.Length <> 0 Then
            For Each dirvalue In directories
                Dim childnode As TreeNode = New TreeNode(dirvalue)
                parentnode.Nodes.Add(childnode)
                ' The text is replaced by the bare folder name after the node is added. FullPath
                ' then joins names, so "C:\" & FullPath matches the folder only when the chain of
                ' node texts mirrors the folders below C:\.
                childnode.Text = Path.GetFileName(dirvalue)
                childnode.ImageIndex = 1
                childnode.SelectedImageIndex = 2
                Dim lv3item As ListViewItem
                lv3item = New ListViewItem()
                Dim album As Image
                Dim bmp As Image
                If File.Exists("C:\" & childnode.FullPath & "\albumart.jpg") Then
                    album = Image.FromStream(New MemoryStream(File.ReadAllBytes("C:\" & childnode.FullPath & "\albumart.jpg")), True)
                    ImageList3.Images.Add(album)
                End If
                If File.Exists("C:\" & childnode.FullPath & "\albumart.bmp") Then
                    bmp = Image.FromStream(New MemoryStream(File.ReadAllBytes("C:\" & childnode.FullPath & "\albumart.bmp")), True)
                    ImageList3.Images.Add(bmp)
                End If

                lv3item.Text = childnode.Text
                ListView3.Items.Add(lv3item)
                If ImageList3.Images.Count > 0 And File.Exists("C:\" & childnode.FullPath & "\albumart.jpg") Then
                    ListView3.Items(Me.nodescount).ImageIndex = ImageList3.Images.Count - 1
                End If

                If ImageList3.Images.Count > 0 And File.Exists("C:\" & childnode.FullPath & "\albumart.bmp") Then
                    ListView3.Items(Me.nodescount).ImageIndex = ImageList3.Images.Count - 1
                End If

                nodescount = nodescount + 1
                populatealbumview(dirvalue, childnode)
            Next
            ' Set after every level that has subfolders. A call on a folder without subfolders
            ' leaves it unchanged.
            donepopulating = True
        End If
    End Sub
    ''' <summary>
    ''' Depth-first, pre-order search: each node is tested before its children, the first match is
    ''' returned, and Nothing is returned when no node matches.
    ''' </summary>
    Private Function GetNode(ByVal text As String, ByVal parentCollection As TreeNodeCollection) As TreeNode
        Dim parentNode As TreeNode

        For Each parentNode In parentCollection
            If parentNode.Text = text Then
                Return parentNode
            End If
            If parentNode.GetNodeCount(False) > 0 Then
                Dim foundNode As TreeNode

                foundNode = GetNode(text, parentNode.Nodes)

                If Not foundNode Is Nothing Then
                    Return foundNode
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks every folder below directoryvalue. For each folder it prints a framed name heading,
    ''' then one line per mp3 such as "song.mp3&lt;TAB&gt;(128 Kbps)". It also adds tree nodes under
    ''' parentnode without clearing them first. The bitrate is whatever Lblbitrate holds after
    ''' readheader runs on the file just put into the shared filename field. Folders with no mp3
    ''' still get a heading.
    ''' </summary>
    Public Sub populateprint(ByVal directoryvalue As String, ByVal parentnode As TreeNode)
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim directories() As String
            directories = Directory.GetDirectories(directoryvalue)
            Dim dirvalue As String
            If directories.Length <> 0 Then
                For Each dirvalue In directories
                    Dim childnode As TreeNode = New TreeNode(dirvalue)
                    parentnode.Nodes.Add(childnode)
                    Dim currentDir As DirectoryInfo
                    Dim currentFile As FileInfo
                    Dim response As FileInfo()
                    currentDir = New DirectoryInfo(dirvalue)
                    ' PrintLine adds its own line break after the value, so each vbCrLf line
                    ' writes two breaks.
                    PrintLine(1, vbCrLf)

                    PrintLine(1, "------------------------- " & currentDir.Name & " -------------------------")

                    PrintLine(1, vbCrLf)
                    response = currentDir.GetFiles("*.mp3")
                    For Each currentFile In response
                        Dim childnode2 As TreeNode = New TreeNode(currentFile.Name)
                        childnode.Nodes.Add(childnode2)
                        childnode2.ImageIndex = 3
                        childnode2.SelectedImageIndex = 3

                        ' Name and size go into listbox1 as two separate entries, so the list
                        ' holds two entries per file.
                        listbox1.Items.Add(currentFile.Name)
                        listbox1.Items.Add(currentFile.Length)
                        filename = currentFile.FullName
                        readheader()
                        PrintLine(1, currentFile.Name + vbTab + "(" & Lblbitrate.Text & " Kbps)")

                    Next currentFile
                    'recursively call the function so that we also get files in subdirectories
                    populateprint(dirvalue, childnode)

                Next
            Else
            End If
            Cursor.Current = Cursors.Default
        Catch
            MsgBox("Error creating file")
            FileClose(1)
        End Try
    End Sub

    ''' <summary>
    ''' Performs the same walk and writes the same output as populateprint. The listing format lives
    ''' in both methods, so a change to it must be made in each.
    ''' </summary>
    Public Sub populateemail(ByVal directoryvalue As String, ByVal parentnode As TreeNode)
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim directories() As String
            directories = Directory.GetDirectories(directoryvalue)
            Dim dirvalue As String
            If directories.Length <> 0 Then
                For Each dirvalue In directories
                    Dim childnode As TreeNode = New TreeNode(dirvalue)
                    parentnode.Nodes.Add(childnode)
                    Dim currentDir As DirectoryInfo
                    Dim currentFile As FileInfo
                    Dim response As FileInfo()
                    currentDir = New DirectoryInfo(dirvalue)
                    PrintLine(1, vbCrLf)

                    PrintLine(1, "------------------------- " & currentDir.Name & " -------------------------")

                    PrintLine(1, vbCrLf)
                    response = currentDir.GetFiles("*.mp3")
                    For Each currentFile In response
                        Dim childnode2 As TreeNode = New TreeNode(currentFile.Name)
                        childnode.Nodes.Add(childnode2)
                        childnode2.ImageIndex = 3
                        childnode2.SelectedImageIndex = 3

                        listbox1.Items.Add(currentFile.Name)
                        listbox1.Items.Add(currentFile.Length)
                        filename = currentFile.FullName
                        readheader()
                        PrintLine(1, currentFile.Name + vbTab + "(" & Lblbitrate.Text & " Kbps)")
                    Next currentFile
                    'recursively call the function so that we also get files in subdirectories
                    populateemail(dirvalue, childnode)
                Next
            End If
            Cursor.Current = Cursors.Default
        Catch
            MsgBox("Error creating file")
            FileClose(1)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Button2 delegates to the MenuItem24 handler with its own sender and arguments.
        MenuItem24_Click(sender, e)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Aborts the drive-search thread. DoEvents then lets pending messages run before the
        ' progress controls are hidden and repainted, and search is cleared.
        DirectorysearchdriveThread.Abort()
        System.Windows.Forms.Application.DoEvents()
        ProgressBar1.Visible = False
        Label2.Visible = False
        Label1.Visible = False
        Me.search = False
        Button3.Visible = False
        ProgressBar1.Refresh()
        Label2.Refresh()
        Label1.Refresh()
    End Sub

    Private Sub MenuItem38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem38.Click
        ' Opens the file in column 4 of the selected ListView2 row with its associated program.
        ' With no row selected, the item lookup throws.
        Process.Start(ListView2.SelectedItems.Item(0).SubItems.Item(4).Text)
    End Sub

    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
    End Sub

    ''' <summary>
    ''' True, once the user is told, when a file other than source already stands at target, so a
    ''' drop must not move or copy onto it. A drop onto the file's own folder is let through.
    ''' </summary>
    Private Function TargetTaken(ByVal source As String, ByVal target As String) As Boolean
        ' Or evaluates both sides. Example: moving C:\A\x.mp3 to C:\B\x.mp3 when the latter exists
        ' shows the message and returns True. When source equals target, it returns False.
        If Not File.Exists(target) Or source = target Then Return False
        MsgBox("A file of this name already exists in this folder.", MsgBoxStyle.Exclamation, "Copy error")
        Return True
    End Function

    ''' <summary>
    ''' Tries up to WaitInSeconds times to open the file for writing with FileShare.None, which
    ''' fails while any other handle is open, read-only ones included. It sleeps one second after
    ''' each failure on the calling thread. With the default of 5, a busy file blocks the UI for
    ''' about five seconds and returns False. A value of 0 makes no attempt and returns False.
    ''' FileMode.Append creates a missing file, so callers here check existence first.
    ''' </summary>
    Private Function HasExclusiveAccess(ByVal Filename As String, Optional ByVal WaitInSeconds As Integer = 5) As Boolean
        Dim hasAccess As Boolean
        Dim i As Integer
        While hasAccess = False And i < WaitInSeconds
            Dim fileStmObj As FileStream
            Try
                fileStmObj = New FileStream(Filename, FileMode.Append, FileAccess.Write, FileShare.None)
                fileStmObj.Close()
                hasAccess = True
                Exit While
            Catch
                hasAccess = False
                i = i + 1
                Threading.Thread.Sleep(1000)
            End Try
        End While
        Return hasAccess
    End Function

    Private Sub TextBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragEnter
        ' Only Explorer file drops are accepted, shown as a move.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    ''' <summary>
    ''' Each dropped path replaces the previous text, so only the last file's full path remains. No
    ''' file is moved.
    ''' </summary>
    Private Sub TextBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragDrop
        Dim droppedfiles() As String
        droppedfiles = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim datafromdrop As String
        Dim readfileinfo As FileInfo
        For Each datafromdrop In droppedfiles
            readfileinfo = New FileInfo(datafromdrop)
            TextBox1.Text = readfileinfo.FullName
        Next
    End Sub

End Class
