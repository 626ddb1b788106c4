' Keeps a folder tree of MP3 catalogs under C:\MP3 Catalogs and searches a chosen drive for MP3
' files. On load the catalog root is created if needed and walked recursively into TreeView1, and
' each catalogued file's name and length go into a hidden list box. A search lists the drive's top
' folder on the UI thread and starts a worker thread that walks every subfolder, passing each
' folder's files back through Invoke to be shown in ListView1. Found files whose name and length
' both appear in the hidden list are coloured red. Menu, toolbar, mouse and drag handlers add and
' delete catalog folders, load tags and route drops to copy routines chosen by organizemode and
' copyexplorerfile.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Web.Mail
Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataFormats
Imports System.Windows.Forms.DataObject


Partial Public Class form1
    Inherits System.Windows.Forms.Form
    Dim headerbyte As Integer = 0
    Dim startloopat As Integer = 0
    Private bDirError As Boolean = False
    ''' <summary>
    ''' Position where a mouse button was pressed in TreeView1. MouseUp and Click use it with
    ''' GetNodeAt, so they act on the node under the press point.
    ''' </summary>
    Dim pt As Point = New Point
    Dim clkstate As Integer = 0
    ''' <summary>
    ''' Chooses which copy routine TreeView1_DragDrop calls. It also decides whether pressing on the
    ''' root node expands it.
    ''' </summary>
    Dim organizemode As Boolean = False
    Dim containsitems As Boolean = False
    ''' <summary>
    ''' Never placed on the form. For each MP3 found under the catalog root, populatetreeview adds
    ''' the file name and then its length as two separate items. Searches look up a found file's
    ''' name and length here to decide whether to colour it red.
    ''' </summary>
    Dim listbox1 As ListBox = New ListBox()
    Dim printtext As TextBox = New TextBox
    Private donepopulating As Boolean = False
    ''' <summary>
    ''' When True, MenuItem2_Click and MenuItem4_Click take their target node from ListView3's
    ''' selection and refresh the album views instead of only calling MenuItem20_Click.
    ''' </summary>
    Private albumview As Boolean = False
    Private itempt As Point = New Point
    Private tv1drag As Boolean = False
    Private lv3drag As Boolean = False
    Private nodescount As Integer = 0
    Private search As Boolean = True
    Private copyexplorerfile As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()

    End Sub

    ' Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

    End Sub
    ''' <summary>
    ''' Order matters here. checkdir must create the root before populatetreeview reads it. Node 0
    ''' is named "MP3 Catalogs", so "C:\" plus a node's FullPath maps the node back to its folder.
    ''' For example, node Rock under the root gives "C:\MP3 Catalogs\Rock".
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        expandednodeslist.Items.Add("*.mp3")
        expandednodeslist.Items.Add("*.gif")
        intWidth = Me.Width
        intheight = Me.Height
        checkdir()
        TreeView1.Nodes.Add("MP3 Catalogs")
        populatetreeview("C:\MP3 Catalogs", TreeView1.Nodes(0))
        TreeView1.SelectedNode = TreeView1.TopNode
        TreeView1.TopNode.Expand()
        MenuItem27.Checked = True
        MenuItem29.Checked = True
        MenuItem27.Enabled = False
        MenuItem28.Enabled = False
        TagPanel.Show()
        TagPanel.Hide()
        StatusBarPanel1.Text = "Catalog Mode"
    End Sub
    ''' <summary>
    ''' Creates the catalog root when it is missing. Windows ignores the case of the drive letter,
    ''' so "c:" and "C:" name the same folder.
    ''' </summary>
    Private Sub checkdir()
        Dim Dir As New System.IO.DirectoryInfo("c:\MP3 Catalogs")
        'project folder path
        If Dir.Exists Then
        Else
            'create path
            MkDir("C:\MP3 Catalogs")

        End If
    End Sub
    ''' <summary>
    ''' Depth first: each subfolder becomes a node, its MP3 files are added under it as file nodes,
    ''' and then the subfolder itself is walked. Inside one folder node, file nodes therefore come
    ''' before subfolder nodes. Folder nodes use image 1, or 2 when selected; file nodes use image
    ''' 3.
    ''' </summary>
    Public Sub populatetreeview(ByVal directoryvalue As String, ByVal parentnode As TreeNode)
        Try
            Dim array1() As String = Directory.GetDirectories(directoryvalue)
            ' A folder with no subfolders adds nothing here. donepopulating is left untouched at
            ' this level.
            If array1.Length = 0 Then
            Else
                For Each folder As String In array1
                    ' The node is first created with the full path as its text. It is renamed to
                    ' the bare folder name once it has been added, so FullPath builds from short
                    ' names.
                    Dim childnode As New TreeNode(folder)
                    parentnode.Nodes.Add(childnode)
                    childnode.Text = Path.GetFileName(folder)
                    childnode.ImageIndex = 1
                    childnode.SelectedImageIndex = 2
                    Dim cdir As New DirectoryInfo(folder)
                    Dim Mp3FilesPerPath As FileInfo() = cdir.GetFiles("*.mp3")
                    For Each file As FileInfo In Mp3FilesPerPath
                        Dim cfilenode As New TreeNode(file.Name)
                        childnode.Nodes.Add(cfilenode)
                        cfilenode.ImageIndex = 3
                        cfilenode.SelectedImageIndex = 3
                        listbox1.Items.Add(file.Name)
                        listbox1.Items.Add(file.Length)
                    Next
                    populatetreeview(folder, childnode)
                Next
                donepopulating = True
            End If
        Catch ex As UnauthorizedAccessException
            parentnode.Nodes.Add("Access denied")
            donepopulating = True
        Catch ex1 As DirectoryNotFoundException
            donepopulating = True
        End Try
    End Sub
    ''' <summary>
    ''' Lists only this one folder's MP3 files, with no subfolders and no red marking. Columns are
    ''' name, folder and full path, and other handlers read the full path as SubItems(2).
    ''' </summary>
    Sub directorysearch(ByVal currentdirectory As String)
        Dim dirobject As New DirectoryInfo(currentdirectory)
        Dim Mp3Files1 As FileInfo() = dirobject.GetFiles("*.mp3")
        For Each file As FileInfo In Mp3Files1
            Dim litem As ListViewItem
            litem = New ListViewItem
            litem.Text = file.Name
            litem.SubItems.Add(file.DirectoryName)
            litem.SubItems.Add(file.FullName)
            ListView1.Items.Add(litem)
        Next
    End Sub
    ''' <summary>
    ''' Starts a drive search. The chosen drive's own top-level files are listed here, and
    ''' searchthread on a worker thread covers every subfolder. directorysearchdrive only reads
    ''' files inside subfolders, so without the listing here the top folder's files would not
    ''' appear.
    ''' </summary>
    Private Sub MenuItem3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim litem As ListViewItem
        Dim pbar As ProgressBar
        Try
            search = True
            Refresh()
            MenuModule1.driveselect()
            Button3.Visible = True
            Label2.Text = ""
            GroupBox1.Text = "Search Info"
            GroupBox1.Refresh()
            Label1.Refresh()
            TreeView1.Refresh()
            GroupBox1.Enabled = True
            ListView1.Visible = True
            ListView1.Items.Clear()
            ProgressBar1.Visible = True
            Label2.Visible = True
            Label1.Visible = True
            ' An empty result ends the search before any thread starts, although the search
            ' controls have already been shown.
            currentdirectory = MenuModule1.chosendrive()
            If currentdirectory = "" Then
                Exit Sub
            End If
            Dim dirobject As New DirectoryInfo(currentdirectory)
            ' searchthread reads currentdirectory, so it has to be set before the thread starts.
            Me.DirectorysearchdriveThread = New Thread(New ThreadStart(AddressOf Me.searchthread))
            DirectorysearchdriveThread.Priority = ThreadPriority.Highest
            DirectorysearchdriveThread.Start()
            If bDirError = False Then
                Dim Mp3Files1 As FileInfo() = dirobject.GetFiles("*.mp3")
                For Each file As FileInfo In Mp3Files1
                    litem = New ListViewItem
                    litem.Text = file.Name
                    litem.SubItems.Add(file.DirectoryName)
                    litem.SubItems.Add(file.FullName)
                    ' Red means both the name and the length were found in listbox1.
                    If listbox1.Items.Contains(file.Name) And listbox1.Items.Contains(file.Length) Then
                        litem.ForeColor = Drawing.Color.Red
                    Else
                        litem.ForeColor = Drawing.Color.Black
                    End If
                    ListView1.Items.Add(litem)
                    Label2.Text = file.DirectoryName
                Next
                ' The bar moves one step per listed folder and drops back to 0 on reaching 100. It
                ' shows activity, not a share of work done. Example: the 100th step sets it to 0.
                pbar = ProgressBar1
                pbar.Value = pbar.Value + 1
                If ProgressBar1.Value = 100 Then
                    ProgressBar1.Value = 0
                End If
                Label1.Text = "Found " & ListView1.Items.Count & " files"
                Label1.Refresh()
                Label1.Update()
                Label2.Refresh()
                Label2.Update()
            End If
            Exit Sub
        Catch ex As Exception
            direrror()
        End Try
    End Sub
    ''' <summary>
    ''' Walks subfolders depth first. It reads each folder's MP3 list on the worker thread, and
    ''' Invoke blocks until the UI thread has listed them. The recursion then goes into that
    ''' subfolder.
    ''' </summary>
    Sub directorysearchdrive(ByVal dirobject As DirectoryInfo)
        Dim dirobject2 As DirectoryInfo
        Dim dirobjects As DirectoryInfo()
        Try
            dirobjects = dirobject.GetDirectories
            For Each dirobject2 In dirobjects
                ' The catalog root is recognised only by this exact full path. Skipping it also
                ' keeps the walk out of all its subfolders, because the recursion below is inside
                ' this If.
                If dirobject2.FullName <> "C:\MP3 Catalogs" Then
                    Dim Mp3Files1 As FileInfo() = dirobject2.GetFiles("*.mp3")
                    ' Controls belong to the UI thread, so this folder's results are listed there.
                    Me.Invoke(New listfoundfilesdelegate(AddressOf listfoundfiles), New Object() {Mp3Files1})
                    directorysearchdrive(dirobject2)
                End If

            Next
        Catch ex As Exception When TypeOf ex Is System.IO.IOException Or TypeOf ex Is UnauthorizedAccessException
            ' On OK the same folder is scanned again from the start. On Cancel the error flag is
            ' set and this level returns. A folder the user may not read is such an error too.
            Dim diderror1 As MsgBoxResult
            diderror1 = MsgBox("Directory error. Please be certain the drive you have chosen contains the appropriate media", Microsoft.VisualBasic.MsgBoxStyle.OkCancel, "Directory Error")
            If diderror1 = Microsoft.VisualBasic.MsgBoxResult.Ok Then
                directorysearchdrive(dirobject)
            Else
                direrror()
                Exit Sub
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Matches listfoundfiles, so Invoke can pass one folder's file array to the UI thread as a
    ''' single argument.
    ''' </summary>
    Delegate Sub listfoundfilesdelegate(ByVal Mp3Files1 As FileInfo())
    ' Lists one folder's MP3 files for directorysearchdrive, on the UI thread.
    Sub listfoundfiles(ByVal Mp3Files1 As FileInfo())
        Dim litem As ListViewItem
        Dim pbar As ProgressBar
        For Each file As FileInfo In Mp3Files1
            litem = New ListViewItem
            litem.Text = file.Name
            litem.SubItems.Add(file.DirectoryName)
            litem.SubItems.Add(file.FullName)
            ' The same red test as in MenuItem3_Click_1, so both the top folder and subfolders are
            ' marked the same way.
            If listbox1.Items.Contains(file.Name) And listbox1.Items.Contains(file.Length) Then
                litem.ForeColor = Color.Red
            Else
                litem.ForeColor = Color.Black
            End If
            ListView1.Items.Add(litem)
            ' When the search starts inside the catalog root, directorysearchdrive's root
            ' check never matches its subfolders. Their files are removed again right after
            ' being added.
            If file.DirectoryName.StartsWith("C:\MP3 Catalogs") Then
                ListView1.Items.Remove(litem)
            End If
            ' Label2 ends up showing the folder of the last file listed.
            Label2.Text = file.DirectoryName
        Next
        ' These are made visible again on every call, because searchfinished hides them when a
        ' search ends.
        Label2.Visible = True
        ProgressBar1.Visible = True
        pbar = ProgressBar1
        pbar.Value = pbar.Value + 1
        If ProgressBar1.Value = 100 Then
            ProgressBar1.Value = 0
        End If
        ProgressBar1.Update()
        Label1.Text = "Found " & ListView1.Items.Count & " files"
        Label1.Refresh()
        Label1.Update()
        Label2.Refresh()
        Label2.Update()
    End Sub

    ''' <summary>
    ''' Only MenuItem3_Click_1 reads the flag, before its top-folder listing. The worker's recursion
    ''' does not check it.
    ''' </summary>
    Sub direrror()
        bDirError = True
    End Sub
    ''' <summary>
    ''' Puts the full paths (column 2) of all selected items into a FileDrop array and starts a copy
    ''' drag. An Explorer-style drop target can then accept the files.
    ''' </summary>
    Private Sub ListView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag

        Dim c As Integer
        Dim saData(ListView1.SelectedItems.Count - 1) As String
        For c = 0 To UBound(saData)

            saData(c) = ListView1.SelectedItems(c).SubItems(2).Text

        Next
        Dim oData As New DataObject
        oData.SetData(DataFormats.FileDrop, saData)
        ListView1.DoDragDrop(oData, DragDropEffects.Copy)


        Dim lvi As ListViewItem = ListView1.SelectedItems(0)
        For Each lvi In ListView1.SelectedItems
            ListView1.DoDragDrop(ListView1.SelectedItems(0).SubItems(2).Text, DragDropEffects.Move)
        Next lvi
    End Sub
    ''' <summary>
    ''' Text drags, which carry a single path, get Move. File lists from Explorer or ListView1 get
    ''' Copy. Any other format leaves the effect at None, and the drop is refused.
    ''' </summary>
    Private Sub TreeView1_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Move
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Outside organize mode every drop goes to copyfilelview1. In organize mode, copyexplorerfile
    ''' chooses between copyexplorerfilesub and the text-only path to copyfilelview2.
    ''' </summary>
    Private Sub TreeView1_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        If organizemode = False Then
            copyfilelview1(sender, e)
        End If
        If organizemode = True And copyexplorerfile = True Then
            Dim filename1 As String = ""
            filename1 = (e.Data.GetData(DataFormats.FileDrop)).ToString
            Dim file As FileInfo
            file = New FileInfo(filename1)
            copyexplorerfilesub(sender, e)
        End If
        If organizemode = True And copyexplorerfile = False Then
            ' In this branch a drop with no text format is ignored.
            If Not e.Data.GetDataPresent(DataFormats.Text) Then Exit Sub
            Dim filename1 As String = ""
            filename1 = (e.Data.GetData(DataFormats.Text)).ToString
            Dim file As FileInfo
            file = New FileInfo(filename1)
            tv1drag = True
            copyfilelview2(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Creates a catalog folder under the target node. For example, target "MP3 Catalogs\Rock" and
    ''' name "Live" give "C:\MP3 Catalogs\Rock\Live". In album view with nothing selected in
    ''' ListView3, the root is the target.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        MenuModule1.setcatalogname()
        Dim dirobject1 As DirectoryInfo
        If albumview = True Then
            If ListView3.SelectedItems.Count = 0 Then
                TreeView1.SelectedNode = TreeView1.TopNode
            Else
                TreeView1.SelectedNode = GetNode(ListView3.SelectedItems(0).Text, TreeView1.Nodes)
            End If
            dirobject1 = New DirectoryInfo("C:\" + TreeView1.SelectedNode.FullPath + "\" & MenuModule1.getcatalogname())
        Else
            dirobject1 = New DirectoryInfo("C:\" + TreeView1.SelectedNode.FullPath + "\" & MenuModule1.getcatalogname())

        End If
        ' An empty name ends here before any folder is made.
        If MenuModule1.getcatalogname() = "" Then
            Exit Sub
        End If
        If dirobject1.Exists Then
            MsgBox("Catalog exists! Please Choose a unique name for this catalog", MsgBoxStyle.Exclamation, "Directory Error")
            ' A taken name shows the message and asks again through a nested call. When that call
            ' returns, this call still goes on to the refresh steps below.
            MenuItem2_Click(sender, e)
        Else


            MkDir("C:\" + TreeView1.SelectedNode.FullPath + "\" & MenuModule1.getcatalogname())
            'TreeNode    

            Dim childnode As New TreeNode(MenuModule1.getcatalogname())
            ' The new node uses image 1 for both states, while populatetreeview gives folders
            ' image 2 when selected. The folder checks elsewhere accept either value.
            TreeView1.SelectedNode.Nodes.Add(childnode)
            childnode.ImageIndex = 1
            childnode.SelectedImageIndex = 1
            TreeView1.Update()
        End If
        If albumview = True Then
            MenuItem7_Click(sender, e)
            MenuItem7_Click(sender, e)
            MenuItem32_Click(sender, e)

        End If
        MenuItem20_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Deletes the selected catalog folder or file after the user confirms. The root is refused by
    ''' its path. The views are refreshed afterwards even when the delete fails.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim filename As String
        Try
            If albumview = True Then
                TreeView1.SelectedNode = GetNode(ListView3.SelectedItems(0).Text, TreeView1.Nodes)
            End If
            filename = ""
            filename = "C:\" + TreeView1.SelectedNode.FullPath
            If filename = "C:\MP3 Catalogs" Then
                MsgBox("You cannot delete the root node", MsgBoxStyle.OKOnly, "Root Error")
                Exit Sub
            End If
            If TreeView1.SelectedNode Is Nothing Then
                Exit Sub
            End If
            Dim diderror1 As MsgBoxResult
            diderror1 = MsgBox("Are you sure you want to send " & filename & " to the recycle bin?", Microsoft.VisualBasic.MsgBoxStyle.OkCancel, "Warning:File Delete")
            If diderror1 = Microsoft.VisualBasic.MsgBoxResult.Cancel Then
                Exit Sub
            End If
            ' Folders directly under the root go through Directory.Delete, which throws for a
            ' non-empty folder. The user is told and the node stays. Deeper items are passed to
            ' SafeDelete.
            If TreeView1.SelectedNode.Parent.Text.StartsWith("MP3 Catalogs") Then
                Directory.Delete(filename)
                TreeView1.SelectedNode.Remove()
                TreeView1.Refresh()
                TreeView1.Update()
            Else
                Dim filelist(0) As String
                ' SafeDelete receives a one-item list holding the node's full path on disk.
                filelist(0) = "C:\" + TreeView1.SelectedNode.FullPath
                SafeDelete(filelist)
                TreeView1.SelectedNode.Remove()
                TreeView1.Refresh()
                TreeView1.Update()
            End If
        Catch ex As IOException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Delete Error")
        Catch ex As Exception
        Finally
        End Try
        If albumview = True Then
            MenuItem32_Click(sender, e)
            MenuItem32_Click(sender, e)
        Else
            MenuItem20_Click(sender, e)
        End If
    End Sub

    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        With e
            pt.Y = .Y
            pt.X = .X
        End With
        ' In organize mode, pressing while the root is selected expands it.
        If organizemode = True Then
            If TreeView1.SelectedNode Is TreeView1.Nodes(0) Then
                TreeView1.TopNode.Expand()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A right click selects the node under the press point and sets up the context menu before
    ''' showing it. If there is no node there, FullPath throws and the empty Catch ends the handler
    ''' without a menu.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim filename As String
        Dim selectedfilename As String
        Dim infotest As FileInfo
        Dim infotest2 As FileInfo
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                TreeView1.SelectedNode = CType(sender, TreeView).GetNodeAt(pt)
                selectedfilename = "C:\" + TreeView1.SelectedNode.FullPath
                If selectedfilename = "" Then
                    Exit Sub
                End If
                infotest = New FileInfo("C:\" + TreeView1.SelectedNode.FullPath + "\" + "albumart.jpg")
                infotest2 = New FileInfo("C:\" + TreeView1.SelectedNode.FullPath + "\" + "albumart.bmp")
                ' When album art exists as a JPG or BMP, MenuItem34 is offered and MenuItem33 is
                ' not. Otherwise it is the other way round.
                If infotest.Exists = True Or infotest2.Exists = True Then
                    MenuItem34.Enabled = True
                    MenuItem33.Enabled = False
                    MenuItem4.Enabled = True
                    MenuItem22.Enabled = True
                Else
                    MenuItem34.Enabled = False
                    MenuItem33.Enabled = True
                    MenuItem4.Enabled = True
                    MenuItem22.Enabled = True
                End If
                ' On the root, MenuItem33, MenuItem4 and MenuItem22 are all turned off, whatever
                ' the art check set.
                If TreeView1.SelectedNode Is TreeView1.Nodes(0) Then
                    MenuItem33.Enabled = False
                    MenuItem4.Enabled = False
                    MenuItem22.Enabled = False
                End If
                ContextMenu1.Show(TreeView1, pt)
            End If
            If e.Button = Windows.Forms.MouseButtons.Middle Then
                ' A middle click runs directorysearchorganize only on folder nodes, which use
                ' image 1. File nodes and the root are ignored.
                If TreeView1.SelectedNode.ImageIndex = 1 Then
                    filename = "C:\" + TreeView1.SelectedNode.FullPath
                    directorysearchorganize(filename)
                Else

                    Exit Sub
                End If
            End If
            Exit Sub
        Catch ex As Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Worker-thread entry point. Invoke waits until searchfinished has run on the UI thread.
    ''' </summary>
    Sub searchthread()
        Dim dirobject As New DirectoryInfo(currentdirectory)
        directorysearchdrive(dirobject)
        Me.Invoke(New MethodInvoker(AddressOf searchfinished))
        DirectorysearchdriveThread.Abort()

    End Sub
    ' Shows the end of a search, on the UI thread.
    Sub searchfinished()
        GroupBox1.Text = "Search Results for " & currentdirectory
        GroupBox1.Refresh()
        GroupBox1.Enabled = False
        ProgressBar1.Visible = False
        Label2.Visible = False
        Button3.Visible = False
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Only the first three toolbar buttons are handled here. Every other index does nothing.
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0
                MenuItem3_Click_1(sender, e)
                Exit Sub
            Case 1
                MenuItem2_Click(sender, e)
                Exit Sub
            Case 2
                MenuItem7_Click(sender, e)
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Hides or shows the toolbar and moves the controls below it by the toolbar's height. The two
    ''' branches undo each other exactly. For example, with a height of 28, hiding raises TreeView1
    ''' by 28 and makes it 28 taller.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        If MenuItem6.Checked = True Then
            ToolBar1.Hide()
            MenuItem6.Checked = False
            TreeView1.Height = TreeView1.Height + ToolBar1.Height
            ListView1.Height = ListView1.Height + ToolBar1.Height
            ListView2.Height = ListView2.Height + ToolBar1.Height
            TreeView1.Top = TreeView1.Top - ToolBar1.Height
            ListView1.Top = ListView1.Top - ToolBar1.Height
            ListView2.Top = ListView2.Top - ToolBar1.Height
            TabControl1.Top = TabControl1.Top - ToolBar1.Height
            GroupBox1.Top = GroupBox1.Top - ToolBar1.Height
            ' Needed because the first branch has just cleared Checked. Without this exit the
            ' second If would match and show the toolbar again.
            Exit Sub
        End If
        If MenuItem6.Checked = False Then
            ToolBar1.Show()
            MenuItem6.Checked = True
            TreeView1.Height = TreeView1.Height - ToolBar1.Height
            ListView1.Height = ListView1.Height - ToolBar1.Height
            ListView2.Height = ListView2.Height - ToolBar1.Height
            TreeView1.Top = TreeView1.Top + ToolBar1.Height
            ListView1.Top = ListView1.Top + ToolBar1.Height
            ListView2.Top = ListView2.Top + ToolBar1.Height
            TabControl1.Top = TabControl1.Top + ToolBar1.Height
            GroupBox1.Top = GroupBox1.Top + ToolBar1.Height
            ' Button 13 returns only while MenuItem27 is enabled. OnLoad starts it disabled.
            If MenuItem27.Enabled = True Then
                ToolBar1.Buttons(13).Visible = True
            End If
            Exit Sub
        End If
    End Sub

    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage2.Click

    End Sub

    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click
        If TextTitle.Text <> "" Then
            ButtonWriteTag.Enabled = True
        End If
        ' Button1 needs at least two selected items. A true CD-ROM state below turns both buttons
        ' off regardless.
        If ListView1.SelectedItems.Count < 2 Then
            Button1.Enabled = False
        End If
        If ListView1.SelectedItems.Count >= 2 Then
            Button1.Enabled = True
        End If
        If MenuModule1.getcdromstate() = True Then
            ButtonWriteTag.Enabled = False
            Button1.Enabled = False
        End If
        ComboBox1.Refresh()

        TreeView1.HideSelection = True
        ListView1.HideSelection = False
        ' The first selected item's full path goes into filename before readheader loads its tag.
        If ListView1.SelectedItems.Count <> 0 Then
            filename = ListView1.SelectedItems(0).SubItems(2).Text
            readheader()
        End If

    End Sub

    ''' <summary>
    ''' Reads a tag only for file nodes. The node under the press point is selected, and the root
    ''' and folder nodes (selected image 1 or 2) end the handler before readheader.
    ''' </summary>
    Private Sub TreeView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeView1.Click
        ListView2.HideSelection = True
        ListView1.HideSelection = True
        TreeView1.HideSelection = False
        ComboBox1.Refresh()

        TreeView1.SelectedNode = TreeView1.GetNodeAt(pt)
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        If TreeView1.SelectedNode Is TreeView1.Nodes(0) Then
            Exit Sub
        End If


        filename = "C:\" + TreeView1.SelectedNode.FullPath
        If filename.StartsWith("MP3 Catalogs") Then
            Exit Sub
        End If
        If TreeView1.SelectedNode.SelectedImageIndex = 1 Or TreeView1.SelectedNode.SelectedImageIndex = 2 Then
            Exit Sub
        End If


        readheader()
        If TextTitle.Text <> "" Then
            ButtonWriteTag.Enabled = True
        End If
    End Sub
End Class
