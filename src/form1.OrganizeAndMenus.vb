' Runs the main form's two working modes and their menus. Catalog mode shows ListView1 with
' search. Reorganize mode lists one folder's MP3 files in ListView2 so they can be dragged between
' folders. A tree node maps to a disk folder by putting "C:\" before its FullPath, and every tree
' rebuild goes through checkdir and then populatetreeview. Shared fields link the handlers:
' organizemode and albumview choose behaviour, tv1drag and lv3drag tell the drag code where a drop
' landed, filename feeds readheader, and beginnodename is set when a rename starts and read when
' it ends.
Option Explicit On

Imports System.IO

Partial Public Class form1
    Inherits System.Windows.Forms.Form

#Region "Treeview Events"

    ''' <summary>
    ''' MenuItem7 works as a toggle. When it is checked, the form is in reorganize mode and returns
    ''' to catalog mode. When it is unchecked, the form enters reorganize mode. Each branch sets the
    ''' check mark and organizemode itself.
    ''' </summary>
    Private Sub MenuItem7_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles MenuItem7.Click


        ' The list of remembered expanded nodes is cleared on every switch, in both directions.
        expandednodeslist.Items.Clear()

        If MenuItem7.Checked = True Then

            ' Album art mode is turned off through its own click handler before catalog mode takes
            ' over.
            If MenuItem32.Checked = True Then
                'If album art mode is on turn it off
                MenuItem32_Click(sender, e)
                MenuItem32.Enabled = False
            End If

            ' In catalog mode the reorganize-only items (MenuItem27, 28, 32, 41) are disabled, and
            ' MenuItem3 and the search button are enabled again.
            MenuItem32.Enabled = False
            MenuItem27.Enabled = False
            MenuItem28.Enabled = False
            ListView1.View = View.Details
            MenuItem3.Enabled = True
            MenuItem41.Enabled = False
            SearchButton.Enabled = True
            ListView1.Show()
            ListView2.Hide()
            MenuItem7.Checked = False
            organizemode = False

            TreeView1.ShowPlusMinus = True

            ' The tree is rebuilt from disk. The root's text matches the folder name, so a child
            ' node "Rock" has FullPath "MP3 Catalogs\Rock" and maps to "C:\MP3 Catalogs\Rock".
            TreeView1.Nodes.Clear()
            checkdir()        ' make certain directory structure exists
            TreeView1.Nodes.Add("MP3 Catalogs")
            populatetreeview("C:\MP3 Catalogs", TreeView1.Nodes(0))
            TreeView1.SelectedNode = TreeView1.TopNode
            TreeView1.TopNode.Expand()
            TreeView1.Update()
            TreeView1.Refresh()
            StatusBarPanel1.Text = "Catalog Mode"

            ' MenuItem27 was just disabled above, so toolbar button 13 is hidden each time catalog
            ' mode is entered.
            If MenuItem27.Enabled = False Then
                ToolBar1.Buttons(13).Visible = False
            End If
            ' The whole toolbar stays hidden while MenuItem6 is unchecked.
            If MenuItem6.Checked = False Then
                ToolBar1.Hide()
            End If

            GroupBox1.Visible = True
            TabControl1.Visible = True

        ElseIf MenuItem7.Checked = False Then
            'changing to organize mode

            If MenuItem32.Checked = False Then
                ' MenuItem32 is re-enabled only when album art mode is off.
                MenuItem32.Enabled = True
            End If


            ' Toolbar button 13 is shown again only when MenuItem6 is checked.
            If MenuItem6.Checked = True Then
                ToolBar1.Buttons(13).Visible = True
            End If

            GroupBox1.Visible = False
            TabControl1.Visible = False
            MenuItem27.Enabled = True
            MenuItem28.Enabled = True
            StatusBarPanel1.Text = "Reorganize Mode"
            TreeView1.Refresh()
            ListView2.Items.Clear()
            MenuItem3.Enabled = False
            MenuItem41.Enabled = True
            SearchButton.Enabled = False
            ListView2.Show()
            ListView1.Hide()
            MenuItem7.Checked = True
            organizemode = True

            TreeView1.ShowPlusMinus = True
            ' The tree is collapsed back to its top node, and that node's files are listed at once
            ' when its ImageIndex is 1.
            TreeView1.CollapseAll()
            TreeView1.SelectedNode = TreeView1.TopNode
            TreeView1.TopNode.Expand()
            TreeView1.SelectedNode = TreeView1.TopNode

            If TreeView1.SelectedNode.ImageIndex = 1 Then
                Dim currentdirectory As String = "C:\" & TreeView1.SelectedNode.FullPath
                directorysearchorganize(currentdirectory)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Fills ListView2 with one row per *.mp3 file in the folder. The columns are name, bitrate,
    ''' duration, artist and full path. The full path in SubItem 4 is what the drag and double-click
    ''' handlers read. A folder that no longer exists ends the call with ListView2 left empty.
    ''' </summary>
    Public Sub directorysearchorganize(ByVal currentdirectory As String)
        ' get directory listing each time a new directory is selected

        Try

            If "C:\" & TreeView1.SelectedNode.FullPath Is Nothing Then
                Exit Sub
            End If


            ListView2.Items.Clear()


            Dim directory As New DirectoryInfo(currentdirectory)
            ' get file information for each matching file
            Dim FileList As FileInfo() = directory.GetFiles("*.mp3")

            Dim file As FileInfo
            For Each file In FileList

                ' filename is the shared field used by readheader. It must be set before each
                ' readheader call, and the label values are taken right after that call.
                filename = file.FullName()

                Dim items As New ListViewItem
                readheader()
                items.Text = file.Name
                items.SubItems.Add(Lblbitrate.Text)
                items.SubItems.Add(Lblduration.Text)
                items.SubItems.Add(Lblartist.Text)
                items.SubItems.Add(file.FullName)
                items.ImageIndex = 0

                ListView2.Items.Add(items)


            Next

            ListView2.Update()

        Catch ex As DirectoryNotFoundException
        End Try

    End Sub

    Private Sub TreeView1_AfterSelect( _
            ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.TreeViewEventArgs) _
            Handles TreeView1.AfterSelect

        ' The status bar shows the disk folder that the selected node stands for.
        StatusBarPanel2.Text = "C:\" & TreeView1.SelectedNode.FullPath

    End Sub

    ''' <summary>
    ''' Starts dragging ListView2's selected files out to other controls or Explorer.
    ''' copyexplorerfile stays False while the drag runs and is set back to True on both exit paths.
    ''' Afterwards the tree is rebuilt and, when tv1drag or lv3drag was set during the drop, the
    ''' folder listing is refreshed.
    ''' </summary>
    Private Sub ListView2_ItemDrag( _
            ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView2.ItemDrag


        copyexplorerfile = False


        Dim i As Integer
        Dim selectedcount As Integer = ListView2.SelectedItems.Count
        Dim foldername(selectedcount - 1) As String

        For i = 0 To UBound(foldername)
            ' SubItem 4 holds each file's full path, so the FileDrop data is a plain array of
            ' paths.
            foldername(i) = ListView2.SelectedItems(i).SubItems(4).Text
        Next

        Dim DraggedData As New DataObject
        DraggedData.SetData(DataFormats.FileDrop, foldername)
        ' DoDragDrop returns only after the drop has finished. Because of this, the flags read
        ' below already reflect where the files went.
        ListView2.DoDragDrop(DraggedData, DragDropEffects.Copy)


        Dim OneSelectedItem As ListViewItem = ListView2.SelectedItems(0)

        ' Each pass starts a further Move drag carrying the first selected item's path as text,
        ' and sets containsitems.
        For Each OneSelectedItem In ListView2.SelectedItems

            containsitems = True
            ListView2.DoDragDrop(ListView2.SelectedItems(0).SubItems(4).Text, DragDropEffects.Move)

        Next

        ' The tree is rebuilt so it matches the folders on disk after the drop.
        TreeView1.Nodes.Clear()
        TreeView1.Nodes.Add("MP3 Catalogs")
        populatetreeview("C:\MP3 Catalogs", TreeView1.Nodes(0))
        TreeView1.TopNode.Expand()

        ' donepopulating is used once and then reset. In tree mode it reselects the parent of the
        ' node that GetNode finds for child.Text.
        If donepopulating = True Then
            If albumview = False And tv1drag = True Then
                TreeView1.SelectedNode = GetNode(child.Text, TreeView1.Nodes).Parent
                TreeView1.SelectedNode.Expand()
            End If
            donepopulating = False
        End If

        ' Any exception in here, such as no ListView3 item at lv3x, lv3y, returns at once with
        ' the drag flags reset and the listing not refreshed.
        Try


            If albumview = False AndAlso tv1drag = True Then

                TreeView1.SelectedNode = GetNode(TreeView1.SelectedNode.Text, TreeView1.Nodes)
                'IF ALBUM ART MODE IS TRUE THEN SELECT NODE VIA LV 3 ITEM NAME
            End If

            ' In album view, the target node is found by the text of the ListView3 item under
            ' lv3x, lv3y.
            If albumview = True Then
                TreeView1.SelectedNode = GetNode(ListView3.GetItemAt(lv3x, lv3y).Text, TreeView1.Nodes)
                selnodeindex = ListView3.GetItemAt(lv3x, lv3y).Index ' get the index of lv in which the drag ocured and use this to reselect this item after the drag has ocured and the listview3 has been populated with the correct item in it
            End If

        Catch
            tv1drag = False
            lv3drag = False
            copyexplorerfile = True
            Exit Sub
        End Try


        ' The file list is reloaded only when the drop went to the tree or to ListView3.
        If Me.tv1drag = True Or lv3drag = True Then

            directorysearchorganize("C:\" & TreeView1.SelectedNode.FullPath)

        End If

        ' The order comes from whatever sorting ListView2 is set up with.
        ListView2.Sort()

        ' Rebuild treeview and refresh tree listview and select node so it populates
        ' with the files you've dragged into it

        tv1drag = False
        lv3drag = False
        copyexplorerfile = True

    End Sub

    ''' <summary>
    ''' In organize mode, double-clicking the top node expands it. Every other double-click leaves
    ''' the tree unchanged.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick


        If organizemode = True Then
            If TreeView1.SelectedNode Is TreeView1.TopNode Then
                TreeView1.TopNode.Expand()
                Exit Sub
            ElseIf TreeView1.SelectedNode Is Nothing Then
                Exit Sub
            End If
        End If

    End Sub

    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver



    End Sub

    ''' <summary>
    ''' e.Cancel is never set, so each expansion goes ahead.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand

        'Stop expand if double click is on root node or the file list 

        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If

    End Sub

#End Region

#Region "Delete files"


    ''' <summary>
    ''' Sends the given paths to the recycle bin through the shell without asking first:
    ''' FOF_ALLOWUNDO recycles the files and FOF_NOCONFIRMATION skips the prompt. It returns
    ''' SHFileOperation's result, where 0 means success and callers treat anything else as failure.
    ''' </summary>
    Public Function SafeDelete(ByVal ParamArray files() As String) As Integer

        Dim op As SHFILEOPSTRUCT

        op.hWnd = 0
        op.wFunc = FO_DELETE

        ' pFrom must be a list ended by two nulls. For example, "a.mp3" and "b.mp3" become
        ' "a.mp3", null, "b.mp3", null, null.
        op.pFrom = String.Join(vbNullChar, files) & vbNullChar & vbNullChar
        op.fFlags = FOF_ALLOWUNDO Or FOF_NOCONFIRMATION

        Return SHFileOperation(op)

    End Function


#End Region

#Region "MenuItems"

    ''' <summary>
    ''' End stops the whole application at once, and no form closing events run.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        End
    End Sub


    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click

        Dim frmMain As New about_form()
        frmMain.ShowDialog()

    End Sub

    ''' <summary>
    ''' Recycles the files selected in ListView1 after an OK/Cancel prompt. The full path is read
    ''' from column 2.
    ''' </summary>
    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        Try


            ' With nothing selected this line throws, and the empty Catch below then ends the
            ' handler quietly.
            Dim OneSelectedItem As ListViewItem = ListView1.SelectedItems(0)
            Dim question As New MsgBoxResult
            question = MsgBox("Are you sure you want to send these files to the recycle bin?", MsgBoxStyle.OkCancel, "Warning:File Delete")

            If question = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            ' Each pass recycles and removes the first selected item, whose column 2 holds the
            ' full path. A file the shell could not recycle stays listed and ends the passes. Any
            ' error from here on is swallowed by the empty Catch.
            For Each OneSelectedItem In ListView1.SelectedItems

                If SafeDelete(ListView1.SelectedItems(0).SubItems(2).Text) <> 0 Then Exit For
                ListView1.Items.RemoveAt(ListView1.SelectedItems(0).Index)
                ListView1.Refresh()
                ListView1.Update()
            Next

        Catch
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Only a right button release opens ContextMenu2, placed at the cursor position inside
    ''' ListView1.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp

        If e.Button = MouseButtons.Right Then
            Dim thePoint As New Point(e.X, e.Y)
            'Note: e.X and e.Y represent the location of the cursor
            ContextMenu2.Show(Me.ListView1, thePoint)

        End If
    End Sub

    ''' <summary>
    ''' Writes the catalog listing through populateemail into mp3list.txt while file number 1 is
    ''' open. It then reads the text back into printtext and writes it out again with PrintLine,
    ''' which adds a final line break. After that it refreshes the tree and opens the email form
    ''' without waiting for it.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click

        ' OpenMode.Output replaces any earlier mp3list.txt.
        FileOpen(1, "c:\MP3 Catalogs\mp3list.txt", OpenMode.Output)
        populateemail("C:\MP3 Catalogs", TreeView1.TopNode)
        FileClose(1)

        Dim sr As New StreamReader("c:\MP3 Catalogs\mp3list.txt")
        printtext.Text = sr.ReadToEnd
        sr.Close()

        FileOpen(1, "c:\MP3 Catalogs\mp3list.txt", OpenMode.Output)
        PrintLine(1, printtext.Text)
        FileClose(1)

        ' The tree refresh is borrowed from MenuItem20's click handler.
        MenuItem20_Click(sender, e)

        Dim fm As Email_Form
        fm = New Email_Form
        fm.Show()


    End Sub


    ''' <summary>
    ''' Builds the same listing file through populateprint, then opens mp3list.txt in the program
    ''' that Windows links to .txt files.
    ''' </summary>
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click

        FileOpen(1, "c:\MP3 Catalogs\mp3list.txt", OpenMode.Output)
        populateprint("C:\MP3 Catalogs", TreeView1.TopNode)
        FileClose(1)

        Dim sr As New StreamReader("c:\MP3 Catalogs\mp3list.txt")
        printtext.Text = sr.ReadToEnd
        sr.Close()

        FileOpen(1, "c:\MP3 Catalogs\mp3list.txt", OpenMode.Output)
        PrintLine(1, printtext.Text)
        FileClose(1)

        MenuItem20_Click(sender, e)


        Process.Start("c:\MP3 Catalogs\mp3list.txt")

    End Sub

    ''' <summary>
    ''' Rebuilds printtext from mp3list.txt with its lines lower-cased and sorted. Each line must
    ''' end in CR LF, because the count of CR characters sizes the array. Any error, including text
    ''' longer than a Short can index, shows "Error opening file".
    ''' </summary>
    Sub setsortedtext()

        Try

            Dim sr As New StreamReader("c:\MP3 Catalogs\mp3list.txt")
            printtext.Text = sr.ReadToEnd
            sr.Close()

            Dim currentchar As String   ' current character being inspected
            Dim stringarraycount As String
            Dim Y As Short                      'character count
            Dim linenumber As Short      'number of newlines  
            Dim countposition As Short
            Dim directory() As String
            Dim Z As String



            linenumber = 0      'reset number of lines to zero
            Y = printtext.Text.Length ' get the total number of characters
            For countposition = 0 To Y - 1 ' go through every character in the textbox
                currentchar = printtext.Text.Substring(countposition, 1) ' and assign to currentchar
                ' Adding 1 to countposition skips the LF that follows each CR.
                If currentchar = Chr(13) Then ' count the number of newline characters
                    linenumber = linenumber + 1 'increment the line number for every carriage return
                    countposition += 1
                End If
            Next

            ' Lines are kept in indexes 1 to linenumber; index 0 is left unused, which matches
            ' shellsort.
            ReDim directory(linenumber)
            ' The index is held as a string and converted to a number at each use.
            stringarraycount = "1"
            Z = ""
            For countposition = 0 To Y - 1
                currentchar = printtext.Text.Substring(countposition, 1)
                currentchar = currentchar.ToLower()

                If currentchar = Chr(13) Then
                    stringarraycount = CDbl(stringarraycount) + 1
                    countposition += 1
                    Z = ""
                Else
                    Z &= currentchar

                    ' The array slot is rewritten with each new character, so it ends up holding
                    ' the complete line.
                    directory(CInt(stringarraycount)) = Z

                End If


            Next


            ' Example: "B", CR LF, "a", CR LF gives linenumber 2 with slots "b" and "a". After
            ' sorting, the text becomes "a", CR LF, "b", CR LF.
            shellsort(directory, linenumber)

            printtext.Text = ""
            stringarraycount = "1"
            For countposition = 1 To linenumber
                printtext.Text &= directory(CInt(stringarraycount)) & ControlChars.CrLf
                stringarraycount = CDbl(stringarraycount) + 1

            Next

            ' Selecting at position 1 with length 0 only moves the caret, so no text is
            ' highlighted.
            printtext.Select(1, 0)

        Catch
            MsgBox("Error opening file")
        Finally


        End Try
    End Sub

    ''' <summary>
    ''' A shell sort over indexes 1 to numofelements, working in place on the caller's array. The
    ''' gap halves each round: for 10 elements the gaps are 5, 2 and then 1. The inner loop walks
    ''' back by the gap and swaps until the pair is in order. With 0 or 1 elements nothing changes.
    ''' </summary>
    Public Sub shellsort(ByRef sort() As String, ByVal numofelements As Short)
        Dim unsort, start, comparex As Short
        Dim temp As String


        unsort = numofelements \ 2
        While unsort > 0
            For start = unsort To numofelements - 1
                ' comparex + unsort never goes past numofelements, because start is at most
                ' numofelements - 1.
                For comparex = start - unsort + 1 To 1 Step -unsort
                    If sort(comparex) <= sort(comparex + unsort) Then Exit For
                    temp = sort(comparex)
                    sort(comparex) = sort(comparex + unsort)
                    sort(comparex + unsort) = temp
                Next
            Next
            unsort = unsort \ 2
        End While
    End Sub


    ''' <summary>
    ''' MenuItem18 does exactly what MenuItem17 does.
    ''' </summary>
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click

        MenuItem17_Click(sender, e)


    End Sub

    ''' <summary>
    ''' Rebuilds the tree from C:\MP3 Catalogs and expands its root. Both organizemode branches set
    ''' ShowPlusMinus to True, so the mode makes no difference here.
    ''' </summary>
    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click

        '...refresh treeview


        If organizemode = True Then
            TreeView1.ShowPlusMinus = True
        End If
        If organizemode = False Then
            TreeView1.ShowPlusMinus = True
        End If

        TreeView1.Nodes.Clear()
        checkdir()        ' make certain directory structure exists
        TreeView1.Nodes.Add("MP3 Catalogs")
        populatetreeview("C:\MP3 Catalogs", TreeView1.TopNode)
        ' Windows selects the first node when a shown tree next takes focus; a hidden one (album
        ' view) keeps no usable selection.
        If TreeView1.Visible Then TreeView1.SelectedNode = TreeView1.TopNode
        TreeView1.TopNode.Expand()

        TreeView1.Update()
        TreeView1.Refresh()


    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click

        ' Opens the help file in whatever program is linked to .HLP files.
        Process.Start("c:\program Files\Example Vendor\MP3 CatalogMaker-Pro\PDFHELP.HLP")

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim tempstring As String
        ' Column 2 holds the full path in ListView1, while ListView2 keeps it in SubItem 4.
        tempstring = ListView1.SelectedItems(0).SubItems(2).Text
        Process.Start(tempstring)
    End Sub


    Private Sub ListView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick

        Dim tempstring As String
        tempstring = ListView2.SelectedItems(0).SubItems(4).Text
        Process.Start(tempstring)


    End Sub

    ''' <summary>
    ''' Starts an in-place rename of the selected node. beginnodename keeps the old disk path for
    ''' TreeView1_AfterLabelEdit to use. Album art mode and the root folder are refused with a
    ''' message.
    ''' </summary>
    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click


        If albumview = True Then
            MsgBox("Please rename directories from  tree-mode rather than album art-mode", , "Rename unsupported")
            Exit Sub
        End If

        If TreeView1.SelectedNode Is Nothing Then
            Exit Sub
        End If

        beginnodename = ""
        beginnodename = "C:\" & TreeView1.SelectedNode.FullPath

        If beginnodename = "C:\MP3 Catalogs" Then
            MsgBox("You cannot rename the root node", , "Root Error")
            Exit Sub
        End If

        ' LabelEdit is turned on only for this edit; the after-edit handler turns it off again.
        TreeView1.LabelEdit = True
        ListView3.LabelEdit = True
        TreeView1.SelectedNode.BeginEdit()
        If albumview = True Then
            ListView3.SelectedItems(0).BeginEdit()
        End If

        Exit Sub

    End Sub


    ''' <summary>
    ''' Checks the new label and renames the folder or file on disk. Most refusals cancel the edit
    ''' and leave LabelEdit on. A direct child of the root is renamed to C:\MP3 Catalogs\ plus the
    ''' label. Deeper nodes are renamed within their parent's folder.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit

        ' e.Label is Nothing when the edit ends without a change, which leaves just the root
        ' folder plus a backslash here; the edit then ends with nothing renamed.
        afternodename = "C:\MP3 Catalogs\" & e.Label
        If afternodename = "MP3 Catalogs" Or afternodename = "C:\MP3 Catalogs\" Then
            e.CancelEdit = True
            TreeView1.LabelEdit = False
            ListView3.LabelEdit = False
            Exit Sub
        End If

        If afternodename = "" Then
            e.CancelEdit = True
            Exit Sub
        End If

        ' Remove(0, 15) drops "C:\MP3 Catalogs" and keeps the backslash and the label, so "x.mp3"
        ' becomes "\x.mp3". This is then joined under the parent node's folder.
        If System.IO.File.Exists("C:" & "\" & TreeView1.SelectedNode.Parent.FullPath & "\" & (afternodename.Remove(0, 15))) Then
            MsgBox("File exists. Choose a unique name for this file.")
            e.CancelEdit = True
            Exit Sub
        End If

        ' The folder check looks for the new name directly under C:\MP3 Catalogs.
        If System.IO.Directory.Exists(afternodename) Then
            MsgBox("Directory exists. Choose a unique name for this directory.")
            e.CancelEdit = True
            Exit Sub
        End If

        ' A node whose parent is not the root, and whose ImageIndex is neither 1 nor 2, must end
        ' in exactly ".mp3" or ".MP3".
        If afternodename.EndsWith(".mp3") = False And afternodename.EndsWith(".MP3") = False And TreeView1.SelectedNode.Parent.Text.StartsWith("MP3 Catalogs") = False And (Not (TreeView1.SelectedNode.ImageIndex = 1 Or TreeView1.SelectedNode.ImageIndex = 2)) Then

            MsgBox("You must include the file extension .mp3 in the name", , "Rename error")
            e.CancelEdit = True
            Exit Sub
        End If

        If TreeView1.SelectedNode.Parent.Text.StartsWith("MP3 Catalogs") = True And afternodename.StartsWith("C:\MP3 Catalogs\") = False Then

            ' After a top-level rename the whole tree is rebuilt so that node paths match the disk
            ' again.
            Rename(beginnodename, afternodename)
            TreeView1.ShowPlusMinus = True
            TreeView1.Nodes.Clear()
            checkdir()        ' make certain directory structure exists
            TreeView1.Nodes.Add("MP3 Catalogs")
            populatetreeview("C:\MP3 Catalogs", TreeView1.Nodes(0))
            TreeView1.TopNode.Expand()
            TreeView1.Update()
            TreeView1.Refresh()

        ElseIf TreeView1.SelectedNode.Parent.Text.StartsWith("MP3 Catalogs") = True And afternodename.StartsWith("C:\MP3 Catalogs\") = True Then

            Rename(beginnodename, afternodename)


        Else

            ' The Rename function moves the item named by beginnodename to its new name inside the
            ' same parent folder.
            Rename(beginnodename, "C:" & "\" & TreeView1.SelectedNode.Parent.FullPath & "\" & (afternodename.Remove(0, 15)))

        End If


        TreeView1.LabelEdit = False
        ListView3.LabelEdit = False
        '...REPOPULATES TREE AND ITEM ART PANE

        If albumview = True Then
            ' The album art view is rebuilt by running its menu handler twice in a row.
            MenuItem32_Click(sender, e)
            MenuItem32_Click(sender, e)
        End If


    End Sub

    ''' <summary>
    ''' Toggles the tag panel using MenuItem24's check mark. Opening it grows TagPanel over the
    ''' bottom of ListView1 and shrinks both file lists by the panel's height. Closing it gives that
    ''' height back and may show the album art panel for the ListView3 selection.
    ''' </summary>
    Private Sub MenuItem24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem24.Click


        Dim thumbinfo As IO.FileInfo
        Dim thumbinfob As IO.FileInfo
        Dim counter As Integer


        Me.SizeGripStyle = SizeGripStyle.Hide

        If MenuItem24.Checked = False Then

            ' In album view the art panel is hidden first, and its height is given back to the
            ' lists.
            If albumview = True Then
                If Panel2.Visible = True Then

                    ListView1.Height = ListView1.Height + Panel2.Height
                    ListView2.Height = ListView2.Height + Panel2.Height

                    Panel2.Hide()
                    Panel2.Visible = False
                End If
            End If

            MenuItem24.Checked = True
            TagPanel.Height = 1
            TagPanel.Show()

            ' The panel grows in steps of 4: 1, 5, and so on up to 189. Each step moves its top so
            ' the panel's bottom stays on ListView1's bottom edge, and the lists then shrink by
            ' the final 189.
            For counter = 1 To 190 Step 4
                TagPanel.Height = counter

                TagPanel.Top = (ListView1.Location.Y + ListView1.Height) - counter
                TagPanel.Refresh()
            Next

            ListView1.Height = ListView1.Height - TagPanel.Height
            ListView2.Height = ListView2.Height - TagPanel.Height

            Exit Sub
        End If


        If MenuItem24.Checked = True Then

            MenuItem24.Checked = False

            TagPanel.Hide()
            ' The lists get back exactly the height that was taken when the panel opened.
            ListView1.Height = ListView1.Height + TagPanel.Height
            ListView2.Height = ListView2.Height + TagPanel.Height
            '...ALBUM ART

            '..if albumview is true and Panel2.visible is false check to see if album art thumbnail
            '...exists and if it does then set panel2.visible to true and resize Listview3

            If ListView3.SelectedItems.Count > 0 Then
                ' The node behind the selected album item is found, and its folder is checked for
                ' albumart.bmp and albumart.jpg.
                TreeView1.SelectedNode = GetNode(ListView3.SelectedItems(0).Text, TreeView1.Nodes)
                thumbinfo = New IO.FileInfo("C:" & "\" & TreeView1.SelectedNode.FullPath & "\albumart.bmp")
                thumbinfob = New IO.FileInfo("C:" & "\" & TreeView1.SelectedNode.FullPath & "\albumart.jpg")

                If Panel2.Visible = False And (thumbinfo.Exists = True Or thumbinfob.Exists = True) Then
                    Panel2.Visible = True
                    Panel2.Show()


                    ListView1.Height = ListView1.Height - Panel2.Height
                    ListView2.Height = ListView2.Height - Panel2.Height

                    PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

                    If thumbinfo.Exists = True Then
                        ' The image is made from the file's bytes, so the album art file is not
                        ' kept open and locked while it is shown.
                        PictureBox1.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(thumbinfo.FullName())))
                    End If

                    ' When both images exist, the .jpg wins because it is loaded second.
                    If thumbinfob.Exists = True Then
                        PictureBox1.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(thumbinfob.FullName())))
                    End If

                    ' The tag fields come from the first track in ListView2; with none they are
                    ' blank.
                    If ListView2.Items.Count > 0 Then filename = ListView2.Items(0).SubItems(4).Text Else filename = ""
                    readheader()
                    mediapanelalbum.Text = TextAlbum.Text
                    mediapanelartist.Text = TextArtist.Text
                    mediapanelyear.Text = TextYear.Text


                End If
            End If
        End If


    End Sub


#End Region

End Class
