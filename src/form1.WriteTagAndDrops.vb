' Writes ID3v1 tag fields from the form's text boxes and genre combo box into the last 128 bytes
' of the file named by the form-level filename, either as a whole tag or one field at a time for
' batch edits. It also handles the list, tree, menu and resize events that drive those writes.
' Selection handlers set filename from a list row's path column and call readheader. Each write
' method that gets past its filename and length checks opens the file into the shared fileinput
' and binaryinput fields, seeks to a fixed offset from the end, and closes the stream after
' writing. Drag handlers move or copy files into a tree folder under C:\ and add a matching child
' node, and the album-view menu switches between the tree and ListView3.
Imports System.IO
Imports System
Imports Scripting
Imports System.CodeDom
Imports System.Web
Imports System.Resources
Imports System.Linq
Imports System.Xml.Linq
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft
Imports System.Collections.Generic
Imports System.EventArgs
Imports System.Drawing.Imaging
Imports System.Math
Imports System.DirectoryServices

Imports System.Data.DataSet
Imports System.Data.DataView
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data

Imports System.ObsoleteAttribute
Imports System.Runtime.CompilerServices
Imports System.Management

Partial Public Class form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' If the file already ends in an ID3v1 block, every field is overwritten in place; otherwise,
    ''' after the user confirms, a new 128-byte block is appended. Each text field becomes one byte
    ''' per character through Asc. Longer text is cut to the field width and shorter text is padded
    ''' with spaces, so an empty title becomes 30 spaces.
    ''' </summary>
    Sub writeheader() 'write the entire tag to the file
        Dim i As Integer
        Dim outputtitle As String
        Dim outputartist As String
        Dim outputyear As String
        Dim outputcomments As String
        Dim outputalbum As String
        Dim outputgenre As String
        Dim atitle(30) As Byte
        Dim aartist(30) As Byte
        Dim aalbum(30) As Byte
        Dim ayear(4) As Byte
        Dim acomments(30) As Byte
        Dim agenre(1) As Byte
        Dim acleanbytes(31) As Byte

        i = 0
        ' filename stays empty until a list selection sets it, and in that case nothing is opened.
        If filename = "" Then
            Exit Sub
        End If
        ' Files shorter than 129 bytes are skipped, so the seek to length minus 128 below always
        ' lands inside the file.
        If FileLen(filename) < 129 Then
            Exit Sub
        End If
        ' fileinput and binaryinput are form fields shared with the other write methods, and each
        ' method replaces them with a new stream on the current path.
        fileinput = New FileStream(filename, FileMode.Open, FileAccess.ReadWrite)
        binaryinput = New BinaryReader(FileInput)
        ' The ID3v1 block is the last 128 bytes, so for a 5,000-byte file the marker is read from
        ' offset 4,872.
        FileInput.Position = FileLen(filename) - 128
        CurrentTag.Tag = binaryinput.ReadChars(3)
        ' Anything other than the three characters "TAG" means there is no ID3v1 block to
        ' overwrite.
        If CurrentTag.Tag <> "TAG" Then
            Dim result As Microsoft.VisualBasic.MsgBoxResult
            result = MsgBox("No Reliable ID3V1 Tag data was found for this file.Possible reasons include:" & vbNewLine & "1: Corrupt File" & vbNewLine & "2: A Different Tag Version Exists For this File (i.e. ID3V2)" & vbNewLine & "To Ignore this warning and write the tag data, click OK. To abort writing this tag data select Cancel", MsgBoxStyle.OkCancel, "ID3V1 Tag Error")

            If result = MsgBoxResult.Cancel Then
                FileInput.Close()
                Exit Sub
            End If
            If result = MsgBoxResult.Ok Then
                ' Seeking to the current length appends, so the existing data is kept and the new
                ' block becomes the file's last 128 bytes.
                FileInput.Position = FileLen(filename)
                Dim bytarray(3) As Byte
                Dim b As Integer
                Dim Str As String
                Str = "TAG"
                b = 0
                ' bytarray has four slots, but only the three marker bytes are written.
                Do Until b > 2
                    bytarray(b) = Asc(Str(b))
                    b = b + 1
                Loop
                FileInput.Write(bytarray, 0, 3) 'writes the TAG identifier

                ' Appended fields follow the tag order: title, artist, album and then year, each
                ' padded and cut to its fixed width.
                outputtitle = TextTitle.Text.PadRight(30)
                i = 0
                Do Until i > 29
                    atitle(i) = Asc(outputtitle(i))
                    i = i + 1
                Loop
                FileInput.Write(atitle, 0, 30)
                outputartist = TextArtist.Text.PadRight(30)
                i = 0
                Do
                    aartist(i) = Asc(outputartist(i))
                    i = i + 1
                Loop While i <= 29
                FileInput.Write(aartist, 0, 30)

                outputalbum = TextAlbum.Text.PadRight(30)
                i = 0
                Do
                    aalbum(i) = (Asc(outputalbum.Chars(i)))
                    i = i + 1
                Loop Until i > 29
                FileInput.Write(aalbum, 0, 30)
                outputyear = TextYear.Text.PadRight(4)
                i = 0
                Do
                    ayear(i) = Asc(outputyear.Chars(i))
                    i = i + 1
                Loop Until i > 3
                FileInput.Write(ayear, 0, 4)

                ' These 31 bytes cover the 30-byte comment and the 1-byte genre, and both are
                ' filled with spaces (byte 32). The comment box and combo box are therefore not
                ' stored in this branch, and the block totals 3+30+30+30+4+31 = 128 bytes.
                outputgenre = ""
                outputgenre = outputgenre + outputgenre.PadRight(31)
                i = 0
                Do
                    acleanbytes(i) = Asc(outputgenre(i))
                    i = i + 1
                Loop Until i > 30
                FileInput.Write(acleanbytes, 0, 31)

                FileInput.Close()

                Exit Sub
            End If
        End If
        ' The existing tag is rewritten in place. "TAG" fills length-128 to length-126, so the
        ' title starts at length-125, which is offset 4,875 in a 5,000-byte file.
        FileInput.Position = FileLen(filename) - 125
        outputtitle = TextTitle.Text.PadRight(30)
        i = 0
        Do
            atitle(i) = Asc(outputtitle(i))
            i = i + 1
        Loop Until i > 29
        FileInput.Write(atitle, 0, 30)

        ' The artist follows the 30-byte title: -125 + 30 = -95.
        FileInput.Position = FileLen(filename) - 95
        outputartist = TextArtist.Text.PadRight(30)
        i = 0
        Do
            aartist(i) = Asc(outputartist(i))
            i = i + 1
        Loop While i <= 29
        FileInput.Write(aartist, 0, 30)

        ' The album follows the artist: -95 + 30 = -65.
        FileInput.Position = FileLen(filename) - 65
        outputalbum = TextAlbum.Text.PadRight(30)
        i = 0
        Do
            aalbum(i) = (Asc(outputalbum.Chars(i)))
            i = i + 1
        Loop Until i > 29
        FileInput.Write(aalbum, 0, 30)

        ' The year follows the album at -65 + 30 = -35 and is only 4 bytes, so a two-character
        ' entry gets two trailing spaces.
        FileInput.Position = FileLen(filename) - 35
        outputyear = TextYear.Text.PadRight(4)
        i = 0
        Do
            ayear(i) = Asc(outputyear.Chars(i))
            i = i + 1
        Loop Until i > 3
        FileInput.Write(ayear, 0, 4)

        ' The comment takes the 30 bytes from length-31 to length-2, leaving only the final byte
        ' for the genre.
        FileInput.Position = FileLen(filename) - 31
        outputcomments = TextComments.Text.PadRight(30)
        i = 0
        Do
            acomments(i) = Asc(outputcomments.Chars(i))
            i = i + 1
        Loop Until i > 29
        FileInput.Write(acomments, 0, 30)

        FileInput.Position = FileLen(filename) - 1
        ' The stored genre number is the combo box position, so the item order decides which
        ' number each genre gets. With no genre selected 255, ID3v1's "none", is stored.
        outputgenre = CStr(ComboBox1.SelectedIndex)
        If ComboBox1.SelectedIndex = -1 Then outputgenre = "255"
        agenre(0) = CByte(outputgenre)
        FileInput.Write(agenre, 0, 1)

        FileInput.Close()
        binaryinput.Close()
    End Sub
    Private Sub ButtonWriteTag_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonWriteTag.Click
        ' Writes every field shown on the form, unlike Button1's batch path, which writes only the
        ' checked fields.
        writeheader()
    End Sub
    ''' <summary>
    ''' Rewrites only the final byte of the file, using the same index-to-byte mapping as
    ''' writeheader. It does not check for the "TAG" marker, so it writes that byte whether or not a
    ''' tag is present.
    ''' </summary>
    Sub writegenre() 'specific write method for writing a genre
        Dim i As Integer
        Dim output As String
        Dim agenre(1) As Byte
        i = 0
        If filename = "" Then
            Exit Sub
        End If
        If FileLen(filename) < 129 Then
            Exit Sub
        End If

        fileinput = New FileStream(filename, FileMode.Open, FileAccess.ReadWrite)
        binaryinput = New BinaryReader(fileinput)

        fileinput.Position = FileLen(filename) - 1
        output = CStr(ComboBox1.SelectedIndex)
        If ComboBox1.SelectedIndex = -1 Then output = "255"
        agenre(0) = CByte(output)
        fileinput.Write(agenre, 0, 1)
        fileinput.Close()
        binaryinput.Close()
    End Sub
    ''' <summary>
    ''' Writes the artist into the 30 bytes starting 95 bytes before the end, the same slot
    ''' writeheader uses. Like the other single-field writers, it skips the marker check.
    ''' </summary>
    Sub writeArtist()
        Dim i As Integer
        Dim output As String
        Dim outputartist(30) As Byte
        i = 0
        If filename = "" Then
            Exit Sub
        End If
        If FileLen(filename) < 129 Then
            Exit Sub
        End If

        fileinput = New FileStream(filename, FileMode.Open, FileAccess.ReadWrite)
        binaryinput = New BinaryReader(fileinput)


        fileinput.Position = FileLen(filename) - 95
        output = TextArtist.Text.PadRight(30)

        i = 0
        Do
            outputartist(i) = Asc(output(i))
            i = i + 1
        Loop While i <= 29
        fileinput.Write(outputartist, 0, 30)
        fileinput.Close()
        binaryinput.Close()
    End Sub
    ''' <summary>
    ''' Writes the album into the 30 bytes starting 65 bytes before the end, padded or cut exactly
    ''' as in writeheader.
    ''' </summary>
    Sub writeAlbum()
        Dim i As Integer
        Dim output As String
        Dim outputalbum(30) As Byte
        i = 0
        If filename = "" Then
            Exit Sub
        End If
        If FileLen(filename) < 129 Then
            Exit Sub
        End If

        fileinput = New FileStream(filename, FileMode.Open, FileAccess.ReadWrite)
        binaryinput = New BinaryReader(fileinput)


        fileinput.Position = FileLen(filename) - 65
        output = TextAlbum.Text.PadRight(30)

        i = 0
        Do
            outputalbum(i) = Asc(output(i))
            i = i + 1
        Loop While i <= 29

        fileinput.Write(outputalbum, 0, 30)
        fileinput.Close()
        binaryinput.Close()
    End Sub
    ''' <summary>
    ''' Writes the 4-byte year starting 35 bytes before the end, with the same padding and cutting
    ''' as writeheader.
    ''' </summary>
    Sub writeyear()
        Dim i As Integer
        Dim output As String
        Dim outputyear(4) As Byte

        i = 0
        If filename = "" Then
            Exit Sub
        End If
        If FileLen(filename) < 129 Then
            Exit Sub
        End If

        fileinput = New FileStream(filename, FileMode.Open, FileAccess.ReadWrite)
        binaryinput = New BinaryReader(fileinput)

        fileinput.Position = FileLen(filename) - 35
        output = TextYear.Text.PadRight(4)
        i = 0
        Do
            outputyear(i) = Asc(output.Chars(i))
            i = i + 1
        Loop Until i > 3
        fileinput.Write(outputyear, 0, 4)
        fileinput.Close()
        binaryinput.Close()

    End Sub
    ''' <summary>
    ''' Focusing the title box enables whole-tag writing even before a file is chosen; writeheader
    ''' then exits on the empty filename.
    ''' </summary>
    Private Sub TextTitle_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextTitle.Enter 'puts the write button accessible
        ButtonWriteTag.Enabled = True
    End Sub
    ''' <summary>
    ''' ListView2 rows keep the full path in SubItems(4). The loop leaves filename at the last
    ''' selected row, which is read for the tooltip. filename is then reset to the first selected
    ''' row and read again, so the form ends up showing the first selection.
    ''' </summary>
    Private Sub ListView2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        Dim litem As ListViewItem
        For Each litem In ListView2.SelectedItems
            filename = litem.SubItems(4).Text
        Next
        readheader()
        ' The tooltip is built from the text boxes, labels and combo box as they stand after
        ' readheader has run for that path.
        ToolTip1.SetToolTip(ListView2, "Title: " + TextTitle.Text + vbNewLine + "Artist: " + TextArtist.Text + vbNewLine + "Album: " + TextAlbum.Text _
                     + vbNewLine + "Bitrate: " + Lblbitrate.Text + " kbps" + vbNewLine + "Duration: " + Lblduration.Text + vbNewLine + "Comments: " _
                     + TextComments.Text + vbNewLine + "Genre: " + ComboBox1.Text)
        ' The batch button needs at least two selected rows; a single file is written through
        ' ButtonWriteTag instead.
        If ListView2.SelectedItems.Count < 2 Then Button1.Enabled = False

        If ListView2.SelectedItems.Count >= 2 Then Button1.Enabled = True

        ListView2.HideSelection = False
        TreeView1.HideSelection = True

        If ListView2.SelectedItems.Count = 0 Then Exit Sub


        ButtonWriteTag.Enabled = True

        filename = ListView2.SelectedItems.Item(0).SubItems(4).Text
        readheader()

    End Sub

    ''' <summary>
    ''' Details view checks item 29 together with 27, so the two menu pairs stay mirrored.
    ''' </summary>
    Private Sub MenuItem27_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        MenuItem27.Checked = True
        MenuItem28.Checked = False
        MenuItem29.Checked = True
        MenuItem30.Checked = False
        ListView1.View = View.Details
        ListView2.View = View.Details
    End Sub

    Private Sub MenuItem28_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        MenuItem27.Checked = False
        MenuItem28.Checked = True
        MenuItem29.Checked = False
        MenuItem30.Checked = True
        ListView1.View = View.LargeIcon
        ListView2.View = View.LargeIcon
    End Sub

    ''' <summary>
    ''' An already-checked item does nothing. Otherwise the Details handler does the work, and it
    ''' already sets both pairs.
    ''' </summary>
    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        If Me.MenuItem29.Checked = True Then
            Exit Sub
        End If
        MenuItem27_Click_1(sender, e)
        MenuItem29.Checked = True
        MenuItem30.Checked = False
    End Sub

    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click

        If Me.MenuItem30.Checked = True Then
            Exit Sub
        End If
        MenuItem28_Click_1(sender, e)
        MenuItem29.Checked = False
        MenuItem30.Checked = True
    End Sub

    Private Sub ContextMenu3_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu3.Popup
    End Sub

    ''' <summary>
    ''' After confirmation, the selected ListView2 files are deleted through SafeDelete. Any
    ''' exception ends the handler without a message and skips the folder rescan below.
    ''' </summary>
    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click
        Dim litem As ListViewItem
        Dim treenode As String
        Dim dresult As Microsoft.VisualBasic.MsgBoxResult

        Try
            If ListView2.SelectedItems.Count < 1 Then
                MsgBox("Please select an item to delete", MsgBoxStyle.OkOnly, "Selection Error")
                Exit Sub
            End If

            litem = ListView2.SelectedItems.Item(0)

            dresult = MsgBox("Are you sure you want to send these files to the recycle bin?", MsgBoxStyle.OkCancel, "Warning:File Delete")
            If dresult = MsgBoxResult.Cancel Then Exit Sub
            For Each litem In ListView2.SelectedItems
                ' Each pass recycles the first selected item's path from column 4 and removes
                ' that row, so the selection shrinks by one each time. A file the shell could not
                ' recycle stays listed and ends the passes.
                If SafeDelete(New String(0) {ListView2.SelectedItems.Item(0).SubItems(4).Text}) <> 0 Then Exit For
                ListView2.Items.RemoveAt(ListView2.SelectedItems.Item(0).Index)
            Next
        Catch
            Exit Sub
        Finally
        End Try

        ' The folder is rescanned only when the tree's selected node is a folder (image 1). Its
        ' disk path is "C:\" plus the node's FullPath, for example "C:\MP3 Catalogs\Rock".
        If TreeView1.SelectedNode.ImageIndex = 1 Then
            treenode = "C:\" + TreeView1.SelectedNode.FullPath
            directorysearchorganize(treenode)
            MenuItem20_Click(sender, e)
            Me.TreeView1.Update()
            Me.TreeView1.Refresh()
            Me.ListView2.Refresh()
            Me.ListView2.Update()
        End If

    End Sub

    Private Sub ListView2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView2.MouseUp

        ' Any mouse-up, before the right-button test, moves the tree selection to the parent of
        ' the node GetNode returns for the first selected row's text.
        If ListView2.SelectedItems.Count <> 0 Then TreeView1.SelectedNode = GetNode(ListView2.SelectedItems(0).Text, TreeView1.Nodes).Parent
        If ListView2.Items.Count = 0 Then Exit Sub
        ' The context menu opens only for the right button on a non-empty list, at the cursor
        ' position within ListView2.
        If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub

        Dim thePoint As New Point(e.X, e.Y)
        ContextMenu3.Show(ListView2, thePoint)
    End Sub

    ''' <summary>
    ''' For each selected row, only the checked fields are written, each in its own open-write-close
    ''' cycle, so three checked boxes open a file three times. organizemode picks the list:
    ''' ListView1 keeps the path in column 2 and ListView2 in column 4. Title and comment are never
    ''' part of a batch.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim alistitem As ListViewItem
        Dim plistitem As ListViewItem

        If organizemode = False Then
            If ListView1.SelectedItems.Count <> 0 Then alistitem = ListView1.SelectedItems.Item(0)

            If ListView1.SelectedItems.Count <> 0 Then

                ButtonWriteTag.Enabled = True
            End If
            For Each alistitem In ListView1.SelectedItems
                filename = alistitem.SubItems(2).Text
                If ArtistBox.Checked = True Then
                    writeArtist()
                End If
                If GenreBox.Checked = True Then
                    writegenre()
                End If

                If AlbumBox.Checked = True Then

                    writeAlbum()
                End If
                If YearBox.Checked = True Then
                    writeyear()

                End If

            Next
        End If

        If organizemode = True Then
            If ListView2.SelectedItems.Count <> 0 Then plistitem = ListView2.SelectedItems(0)

            If ListView2.SelectedItems.Count <> 0 Then


                ButtonWriteTag.Enabled = True
                Button1.Enabled = True
            End If
            For Each plistitem In ListView2.SelectedItems
                filename = plistitem.SubItems(4).Text

                If ArtistBox.Checked = True Then
                    writeArtist()
                End If
                If GenreBox.Checked = True Then
                    writegenre()
                End If

                If AlbumBox.Checked = True Then

                    writeAlbum()
                End If
                If YearBox.Checked = True Then
                    writeyear()

                End If

            Next
        End If
        ' Clearing the boxes fires their CheckedChanged handlers. Those handlers only enable on a
        ' check, so Button1 stays disabled until a box is checked again.
        ArtistBox.Checked = False
        GenreBox.Checked = False
        AlbumBox.Checked = False
        YearBox.Checked = False
        Button1.Enabled = False
    End Sub
    ''' <summary>
    ''' Applies the same rules as SelectedIndexChanged, so a click on an already-selected row, which
    ''' raises no selection change, still reloads its tag.
    ''' </summary>
    Private Sub ListView2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.Click
        If ListView2.SelectedItems.Count < 2 Then Button1.Enabled = False
        If ListView2.SelectedItems.Count >= 2 Then Button1.Enabled = True

        ListView2.HideSelection = False
        TreeView1.HideSelection = True

        If ListView2.SelectedItems.Count = 0 Then Exit Sub


        ButtonWriteTag.Enabled = True

        filename = ListView2.SelectedItems.Item(0).SubItems(4).Text
        readheader()
    End Sub
    ''' <summary>
    ''' Handles a file dragged from ListView1 onto the tree, passed as sender. The path arrives as
    ''' text, and the screen drop point is converted to tree coordinates to find the target node.
    ''' </summary>
    Sub copyfilelview1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim tree As TreeView = sender
        Dim child As TreeNode
        Dim droppedfile As System.IO.FileInfo
        Dim filepath As String
        Dim Point As Point = tree.PointToClient(New Point(e.X, e.Y))
        ' Only a text drag names a file to take; a file drop moves nothing here.
        If Not e.Data.GetDataPresent(DataFormats.Text) Then Exit Sub
        filepath = e.Data.GetData(DataFormats.Text).ToString
        droppedfile = New System.IO.FileInfo(filepath)
        treeview1.SelectedNode = CType(sender, TreeView).GetNodeAt(Point)
        If treeview1.SelectedNode Is Nothing Then Exit Sub
        ' Image index 1 marks folder nodes; a drop on a file node is refused with a message.
        If treeview1.SelectedNode.ImageIndex <> 1 Then
            MsgBox("Action not allowed. You must drag files to a folder.", MsgBoxStyle.Exclamation, "Copy error")
            treeview1.Refresh()
            listview1.Refresh()
            Exit Sub
        End If
        ' When getcdromstate returns True the file is copied and the source stays; otherwise
        ' it is moved. A file of that name already in the target folder stops the drop.
        If TargetTaken(filepath, "C:" + "\" + treeview1.SelectedNode.FullPath + "\" + droppedfile.Name) Then Exit Sub
        If getcdromstate() = True Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            System.IO.File.Copy(filepath, "C:" + "\" + treeview1.SelectedNode.FullPath + "\" + droppedfile.Name)
            Windows.Forms.Cursor.Current = Cursors.Default
        Else : System.IO.File.Move(filepath, "C:" + "\" + treeview1.SelectedNode.FullPath + "\" + droppedfile.Name)
        End If
        ' The first selected ListView1 row is taken to be the dragged file and removed. A file
        ' node (image 3) with the file's name is added under the target folder.
        listview1.Items.RemoveAt(listview1.SelectedItems.Item(0).Index)
        child = New TreeNode(droppedfile.Name)
        child.ImageIndex = 3
        child.SelectedImageIndex = 3
        treeview1.SelectedNode.Nodes.Add(child)
        treeview1.Update()
        listview1.Update()
        listview1.Refresh()
        ' After MenuItem20_Click, the selection is set to the parent of the node GetNode finds for
        ' the file's name, and that node is expanded.
        MenuItem20_Click(sender, e)
        treeview1.SelectedNode = GetNode(child.Text, treeview1.Nodes).Parent
        treeview1.SelectedNode.Expand()

    End Sub

    ''' <summary>
    ''' Handles a drag from ListView2 onto the tree; this path only moves files and never copies
    ''' them. The dropped path is echoed in TextBox1, and tv1drag is cleared when the drop is
    ''' refused.
    ''' </summary>
    Sub copyfilelview2(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim tree As TreeView = sender
        Dim filepath As String
        Dim Point As Point = tree.PointToClient(New Point(e.X, e.Y))
        filepath = e.Data.GetData(DataFormats.Text).ToString
        TextBox1.Text = filepath
        Dim droppedfile As System.IO.FileInfo
        droppedfile = New System.IO.FileInfo(filepath)
        If CType(sender, TreeView).GetNodeAt(Point) Is Nothing Then tv1drag = False : Exit Sub
        ' The target is looked up again by its text through GetNode. selnodeindex records the
        ' folder's own index, or the parent's index when a file node was hit.
        treeview1.SelectedNode = GetNode(CType(sender, TreeView).GetNodeAt(Point).Text, treeview1.Nodes)
        treeview1.SelectedNode.EnsureVisible()
        If treeview1.SelectedNode.ImageIndex = 1 Then
            selnodeindex = treeview1.SelectedNode.Index
        Else
            selnodeindex = treeview1.SelectedNode.Parent.Index
        End If

        ' The move goes ahead only when the first selected ListView2 row carries the dropped
        ' file's name; any other drop exits without a message.
        If treeview1.SelectedNode.ImageIndex <> 1 Then
            MsgBox("Action not allowed. You must drag files to a folder.", MsgBoxStyle.Exclamation, "Copy error")
            treeview1.Refresh()
            listview2.Refresh()
            tv1drag = False
            Exit Sub

        Else : If listview2.SelectedItems.Item(0).Text = droppedfile.Name Then

                ' Another file of this name in the target folder stops the drop.
                If TargetTaken(filepath, "C:" + "\" + treeview1.SelectedNode.FullPath + "\" + droppedfile.Name) Then tv1drag = False : Exit Sub
                System.IO.File.Move(filepath, "C:" + "\" + treeview1.SelectedNode.FullPath + "\" + droppedfile.Name)

                ' When a file is dropped on its own folder, source and target paths are equal, so
                ' the list row and tree are left as they are.
                If filepath = "C:" + "\" + treeview1.SelectedNode.FullPath + "\" + droppedfile.Name Then Exit Sub
                listview2.Items.RemoveAt(listview2.SelectedItems.Item(0).Index)
                child = New TreeNode(droppedfile.Name)
                child.ImageIndex = 3
                child.SelectedImageIndex = 3
                treeview1.SelectedNode.Nodes.Add(child)
                treeview1.HideSelection = False
                treeview1.Update()
                listview2.Update()
                listview2.Refresh()

            Else : Exit Sub
            End If


        End If

    End Sub

    ''' <summary>
    ''' expandednodeslist records expanded folders, and the root node is never recorded. Entries
    ''' are taken from the node that was expanded or collapsed.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand


        ' Expanding the root is not recorded, and the stored node is the one GetNode returns for
        ' the expanded node's text.
        If e.Node Is treeview1.Nodes(0) Then Exit Sub
        If e.Node Is Nothing Then Exit Sub
        expandednode = GetNode(e.Node.Text, treeview1.Nodes)
        expandednodeslist.Items.Add(expandednode)
    End Sub

    ''' <summary>
    ''' Collapsing removes the node found by the same name lookup that AfterExpand used to add it.
    ''' </summary>
    Private Sub TreeView1_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCollapse
        If e.Node Is treeview1.Nodes(0) Then Exit Sub

        If e.Node Is Nothing Then Exit Sub
        expandednode = GetNode(e.Node.Text, treeview1.Nodes)
        expandednodeslist.Items.Remove(expandednode)
    End Sub

    Private Sub TreeView1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DragLeave

    End Sub

    ''' <summary>
    ''' The layout is sized against a 920 by 567 form. Each width shrinks by 920 minus the current
    ''' width, so at width 820 ListView1 is 500, ListView2 505 and Panel2 504.
    ''' </summary>
    Private Sub form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        If Panel2.Visible = True Then

        End If
        ' These tests run in order, so a width of exactly 920 or a ListView1 height of exactly 304
        ' re-enables MenuItem24 after an earlier check disabled it.
        If ListView1.Height < 304 Then

            MenuItem24.Enabled = False

        End If
        If Me.Width = 920 Then

            MenuItem24.Enabled = True

        End If
        If ListView1.Height = 304 Then

            MenuItem24.Enabled = True

        End If

        Me.AutoScroll = False

        If intWidth > 0 Then
            Dim intPanel2Ratio As Double = 0.65
            ListView1.Width = 600 - (920 - Me.Width)
            ListView2.Width = 605 - (920 - Me.Width)
            Panel2.Width = 604 - (920 - Me.Width)

            ' Below 367 the tree is as wide as the form, since 367 - (367 - W) = W. Above 367 it
            ' is fixed at 307, and at exactly 367 it keeps its width.
            If Me.Width < 367 Then
                TreeView1.Width = 367 - (367 - Me.Width)

            End If
            Me.Update()
            Me.Refresh()
        End If
        If Me.Width > 367 Then TreeView1.Width = 307
        Me.Update()
        Me.Refresh()


        If intheight > 0 Then
            ' While the tag panel is visible, no list heights are set here; MenuItem24_Click runs
            ' and the menu item is disabled.
            If Me.TagPanel.Visible Then
                MenuItem24_Click(sender, e)
                MenuItem24.Enabled = False
            Else
                If Me.Panel2.Visible = True Then

                    ' With Panel2 shown, the panel absorbs the height change. At height 467,
                    ' Panel2 is 104, ListView2 is 457-104-100 = 253 and ListView1 is 304-104-100 =
                    ' 100, the same list heights as at 567.
                    Panel2.Height = 204 - (567 - Me.Height)
                    ListView2.Height = 457 - Me.Panel2.Height - (567 - Me.Height)
                    ListView1.Height = 304 - Me.Panel2.Height - (567 - Me.Height)

                Else : ListView2.Height = 457 - (567 - Me.Height)
                    ListView3.Height = 456 - (567 - Me.Height)
                    ListView1.Height = 304 - (567 - Me.Height)
                End If
            End If

            ' Without Panel2, the lists shrink one-for-one with the form, and the tree follows the
            ' same rule: at height 467 it is 359.
            TreeView1.Height = 459 - (567 - Me.Height)
            Me.Update()
        End If
    End Sub

    ''' <summary>
    ''' The four check boxes only ever enable Button1; unchecking one leaves Button1 as it is.
    ''' </summary>
    Private Sub ArtistBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArtistBox.CheckedChanged

        If ArtistBox.Checked = True Then
            Button1.Enabled = True
        End If
    End Sub

    Private Sub AlbumBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlbumBox.CheckedChanged

        If AlbumBox.Checked = True Then
            Button1.Enabled = True
        End If
    End Sub

    Private Sub YearBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YearBox.CheckedChanged

        If YearBox.Checked = True Then
            Button1.Enabled = True
        End If
    End Sub

    Private Sub GenreBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenreBox.CheckedChanged

        If GenreBox.Checked = True Then
            Button1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Toggles album view. Turning it on hides the tree, shows ListView3, gives ListView2
    ''' ListView3's colours, and rebuilds the view from "C:\MP3 Catalogs" starting at
    ''' TreeView1.TopNode after the image list and items are cleared.
    ''' </summary>
    Private Sub MenuItem32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem32.Click
        Dim tempcolor As Color
        Dim tempcolor2 As Color
        If MenuItem32.Checked = False Then


            MenuItem20_Click(sender, e)

            albumview = True
            TreeView1.Visible = False
            ListView3.Visible = True
            tempcolor = ListView3.BackColor
            tempcolor2 = ListView3.ForeColor
            ListView2.BackColor = tempcolor
            ListView2.ForeColor = tempcolor2
            MenuItem32.Checked = True
            MenuItem35.Checked = True
            nodescount = 0
            ImageList3.Images.Clear()
            ListView3.Items.Clear()
            populatealbumview("C:\MP3 Catalogs", TreeView1.TopNode)

        Else
            ' Leaving album view restores the tree and ListView2's white-on-black colours. If
            ' Panel2 is open, its height is returned to both lists before it is hidden.
            If MenuItem32.Checked = True Then
                albumview = False
                TreeView1.Visible = True
                ListView3.Visible = False
                ListView2.BackColor = Color.White
                ListView2.ForeColor = Color.Black
                ListView2.Refresh()

                MenuItem32.Checked = False
                MenuItem35.Checked = False
                If Panel2.Visible = True Then
                    ListView1.Height = ListView1.Height + Panel2.Height
                    ListView2.Height = ListView2.Height + Panel2.Height
                    Panel2.Hide()
                    Panel2.Visible = False

                End If
            End If

        End If

    End Sub
End Class
